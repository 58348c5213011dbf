' Computes attendance data from class summaries and absence records. It produces a per-module
' attendance percentage for each requested enrolment-module line, and, for a given lesson summary,
' which enrolment lines are EF or NF or no longer enrolled. Each method first works out its scope:
' a date range and set of offer shifts, or a set of distribution-module keys. It then runs SQL
' built from SubSonic schema column names through ServicoUtil.GetDataSet on the SubSonicProvider
' default connection. The attendance method also combines lookups from CursoService,
' ModuloService, TurmaService, EstatutoAlunoService, ServicoMatricula and this class's
' DaListaFaltasAlunoDisciplinaDiscriminado. The two summary methods gather distribution modules
' the same way, including joint-class summaries.
Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Data
Imports System.Collections.DictionaryBase
Imports System.Security.Cryptography
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports System.Web.Script.Serialization
Imports System.Linq

Namespace DAL
Partial Public Class FaltasService

#Region "Métodos do Mapa Assiduidade"


    ''' <summary>
    ''' Devolve um DataSet com o resumo das faltas e percentagem de assiduidade de um aluno em um Modulo numa determinada Turma 
    ''' </summary>
    ''' <param name="IDEscola"></param>
    ''' <param name="FKTurma"></param>
    ''' <param name="FKDisciplina"></param>
    ''' <param name="FKModulo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAssiduidadeMatriculaModulos(ByVal IDEscola As Integer, ByVal FKTurma As Integer, ByVal FKDisciplina As Integer, ByVal FKOfertaTurno As Integer, ByVal FKModulo As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal ListaPKLMatricModulo As List(Of Integer), Optional FKComponenteFormacao As Integer = 0, Optional FKMatriz As Integer = 0) As List(Of DTOAssiduidadeMatriculaModulo)

        ' Builds one DTO per key in ListaPKLMatricModulo, in list order. Absences, lateness and
        ' justified absences inside the offering's whole date span are counted, and recovered ones
        ' are subtracted. The remainder is then set against the number of summaries given and the
        ' module's teaching load, giving a whole-number percentage from 0 to 100.
        Dim oUtil As New UtilService

        '' Servicos 
        Dim ServicoCurso As New CursoService
        Dim servicoEstatuto As New EstatutoAlunoService
        Dim ServicoModulo As New ModuloService
        Dim ServicoTurma As New TurmaService
        ' Reused for both the start-date and the end-date query.
        Dim ds As New DataSet

        Dim LstMM As New List(Of DTOAssiduidadeMatriculaModulo)

        ''Get Turma
        Dim oTurma As Turma = New Turma(FKTurma)

        ''Get AnoLectivo minDataInicio E maxDataFim
        Dim oAnoLectivo As AnoLectivo

        Dim strSQL As String = ""

        oAnoLectivo = New AnoLectivo(AnoLectivo.Columns.Ano, oTurma.AnoLectivo)

        ' Both bounds default to today, so if neither query finds a date the range is the current
        ' day only.
        Dim dataInicio As New Date
        dataInicio = Date.Now.Date
        Dim dataFim As New Date
        dataFim = Date.Now.Date

        ' Zero means not supplied; the component and matrix are then derived from the offer shift
        ' and feed the load, absence and recovery lookups below.
        If FKComponenteFormacao = 0 Then
            FKComponenteFormacao = ServicoCurso.DaIDComponenteFormacaoPelaOfertaTurno(FKOfertaTurno)
        End If

        If FKMatriz = 0 Then
            FKMatriz = ServicoCurso.DaIDMatrizCurricularPelaOfertaTurno(FKOfertaTurno)
        End If

        Dim LstTurmas As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(FKTurma, IDEscola)
        ' Index 0 is passed to the DTO as the received load and index 1 becomes TL, the divisor of
        ' the percentage, so the list must hold at least two entries.
        Dim CargaHorariaModulo As List(Of Double) = ServicoModulo.GetCargaHorariaModulo(FKTurma, FKModulo, FKDisciplina, FKComponenteFormacao)

        ' Earliest first-period start over every school year that has a class of the same course
        ' offering, so the range covers the whole offering, not just this class's year. The HAVING
        ' clause removes the aggregate row when no date exists, leaving the loop below with
        ' nothing to read.
        strSQL = "SELECT MIN(" & AnoLectivo.Columns.P1DataInicio & ") AS Valor "
        strSQL &= "FROM " & Tables.AnoLectivo & " INNER JOIN M_Turma ON " & Tables.AnoLectivo & "." & AnoLectivo.Columns.Ano & " = " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " "
        strSQL &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & oTurma.NumeroOfertaCurso & ") "
        strSQL &= "HAVING (NOT (MIN(" & AnoLectivo.Columns.P1DataInicio & ") IS NULL)) "

        ' Only a non-null value replaces the default start date.
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)
        For Each row As DataRow In ds.Tables(0).Rows
            If row("Valor") IsNot DBNull.Value Then
                dataInicio = UtilService.CDateMinha(row("Valor"))
            End If
        Next

        ' Latest third-period end over the same school years, read the same way.
        strSQL = "SELECT MAX(" & AnoLectivo.Columns.P3DataFim & ") AS Valor "
        strSQL &= "FROM " & Tables.AnoLectivo & " INNER JOIN M_Turma ON " & Tables.AnoLectivo & "." & AnoLectivo.Columns.Ano & " = " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " "
        strSQL &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & oTurma.NumeroOfertaCurso & ") "
        strSQL &= "HAVING (NOT (MIN(" & AnoLectivo.Columns.P3DataFim & ") IS NULL)) "

        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        For Each row As DataRow In ds.Tables(0).Rows
            If row("Valor") IsNot DBNull.Value Then
                dataFim = UtilService.CDateMinha(row("Valor"))
            End If
        Next

        ' An inverted range cannot contain any summary or absence, so an empty list is returned at
        ' once.
        If dataInicio > dataFim Then
            Return LstMM
        End If

        ' IN list of offer-shift keys for this discipline and component across the offering; it
        ' limits which summaries are counted.
        Dim inClause As String = UtilService.BuildIN(ServicoMatricula.getPKsOfertaTurno3AnosDisciplina(FKDisciplina, FKComponenteFormacao, oTurma.NumeroOfertaCurso), "")
        ' One row per summary with its distribution, offer shift and curricular module. The GROUP
        ' BY keeps each summary once, and these rows are later counted per module and offer shift.
        strSQL = "SELECT " & ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " "
        strSQL &= "FROM " & Tables.ProfessorSumario & " INNER JOIN " & Tables.Turma & " ON " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " "
        strSQL &= "INNER JOIN " & Tables.DistribuicaoModulo & " ON " & ProfessorSumario.Fk_DistribuicaoModuloColumn.QualifiedName & " = " & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " "
        ' The dates are written as text and parsed with style 105 (day-month-year). They are
        ' formatted explicitly as dd-MM-yyyy, independent of the current culture.
        strSQL &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & oTurma.NumeroOfertaCurso & ") AND (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & FKDisciplina & ") AND (" & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & inClause & ") AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & dataInicio.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "',105) AND CONVERT(DATETIME,'" & dataFim.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "',105)) "
        strSQL &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " "

        Dim ds2 As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        ' Student and module details for each requested line, reached through the enrolment line
        ' and enrolment. Lines whose enrolment situation is 5 are excluded, so those keys find no
        ' row in the loop and keep their default values.
        Dim ds_LMM As DataSet = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.Columns.Pk_DistribuicaoModulo, ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.CodigoColumn.QualifiedName, ModuloCurricular.DesignacaoColumn.QualifiedName).From(LinhaMatriculaModulo.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).In(ListaPKLMatricModulo).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet

        ' Distinct enrolment keys from those rows; -1 is added when there are none so the absence
        ' lookup never receives an empty list.
        Dim LstAlunos As List(Of Integer) = ds_LMM.Tables(0).Distinct("FK_Matricula").ToList()

        If LstAlunos.Count = 0 Then
            LstAlunos.Add(-1)
        End If

        'Carrega todas as faltas dos alunos
        Dim LstFAD As List(Of DTOFaltasAlunoDisciplinaDiscriminado) = DaListaFaltasAlunoDisciplinaDiscriminado(IDEscola, FKTurma, LstAlunos, FKDisciplina, dataInicio, dataFim, False, FKComponenteFormacao, OrdemNaturalModulos)

        ''carrega inicialmente todos os sumários que já levaram a medida pedagogica...
        Dim LstMCRSF As List(Of DTOMedidasCorretRecupSumariosFaltas) = servicoEstatuto.GetFaltasSumariosRecuperou(oTurma.NumeroOfertaCurso, FKMatriz)

        ''---------------------------------------------------

        Dim HTOfertaT As Dictionary(Of Integer, List(Of Integer)) = ServicoMatricula.getPKOfertaTurno(ListaPKLMatricModulo, FKTurma, FKMatriz, FKModulo)
        ''---------------------------------------------------

        For i As Integer = 0 To ListaPKLMatricModulo.Count - 1

            ' Defaults used when a key has no row in ds_LMM: student and module 0, empty code and
            ' designation.
            Dim pkAluno As Integer = 0
            Dim PKModuloCurricular As Integer = 0
            Dim CodigoModulo As String = ""
            Dim PKDistribuicaoModulo As Integer = 0
            Dim DesignacaoModulo As String = ""

            ' Only the first matching row is read, since the filter is on the line-module primary
            ' key.
            For Each row As DataRow In ds_LMM.Tables(0).Select("Pk_LinhaMatriculaModulo = " & ListaPKLMatricModulo(i) & "")
                pkAluno = oUtil.TryGetValue(row("FK_Aluno"), 0)
                CodigoModulo = oUtil.TryGetValue(row("Codigo"), "")
                PKModuloCurricular = oUtil.TryGetValue(row("PK_ModuloCurricular"), 0)
                DesignacaoModulo = oUtil.TryGetValue(row("Designacao"), "")
                PKDistribuicaoModulo = oUtil.TryGetValue(row("PK_DistribuicaoModulo"), 0)
                Exit For
            Next

            Dim FaltasRecuperadas As Integer = 0
            Dim FaltasJustificadasRecuperadas As Integer = 0
            Dim FaltasOriginal As Integer = 0  ''Falta
            Dim FaltaJustificada As Integer = 0
            Dim AtrasoTurmaMatricula As Integer = 0

            ' Absences come from the list preloaded for the whole date range and are matched by
            ' student and curricular module.
            For Each FaltaAluno As DTOFaltasAlunoDisciplinaDiscriminado In LstFAD.Where(Function(fad) fad.FK_Aluno = pkAluno AndAlso fad.FK_ModuloCurricular = PKModuloCurricular)
                Dim PKLinhaMatriculaFalta As Integer = FaltaAluno.PK_LinhaMatriculaFalta
                Dim TipoFalta As Integer = FaltaAluno.FK_TipoFalta
                Dim TempoLectivo As Integer = CInt(FaltaAluno.Tempo_Lectivo)

                ' Type 1 is a plain absence, 3 lateness and 4 a justified absence; any other type
                ' adds nothing.
                Select Case FaltaAluno.FK_TipoFalta
                    Case 1
                        FaltasOriginal += 1
                    Case 3
                        AtrasoTurmaMatricula += 1
                    Case 4
                        FaltaJustificada += 1
                End Select

                ' A recovery measure matches on absence line, type, lesson time and module code.
                ' Each match subtracts one, and only types 1 and 4 can be reduced, so lateness
                ' always counts in full.
                For Each MedidaRecup As DTOMedidasCorretRecupSumariosFaltas In LstMCRSF.Where(Function(mcr) mcr.PK_LinhaMatriculaFalta = PKLinhaMatriculaFalta AndAlso mcr.FK_TipoFalta = TipoFalta AndAlso mcr.Tempo_Lectivo = TempoLectivo AndAlso mcr.CodigoModulo = CodigoModulo)
                    Select Case TipoFalta
                        Case 1
                            FaltasRecuperadas += 1
                        Case 4
                            FaltasJustificadasRecuperadas += 1
                    End Select
                Next
            Next

            ' Example: 3 absences, 1 justified absence, 1 lateness and 1 recovered absence give
            ' Total = 3 + 1 + 1 - 1 = 4.
            Dim Total As Integer = FaltasOriginal + FaltaJustificada + AtrasoTurmaMatricula - FaltasRecuperadas - FaltasJustificadasRecuperadas
            ' Stays at 100 when TL is zero, because the calculation below is skipped.
            Dim assiduidade As Double = 100
            Dim TL As Integer = CargaHorariaModulo(1)

            ' Offer shift 0 is always included, so summaries with offer shift 0 count for every
            ' line alongside the shifts mapped to this line.
            Dim listaOF As List(Of Integer) = (New Integer() {0}).ToList() ''mantem as ofertas


            ' A line with no entry in HTOfertaT counts only summaries with offer shift 0.
            If HTOfertaT.ContainsKey(ListaPKLMatricModulo(i)) Then
                listaOF.AddRange(HTOfertaT.Item(ListaPKLMatricModulo(i)))
            End If




            Dim dtSumario As DataTable = ds2.Tables(0)


            ' Number of summaries given for this module in those offer shifts; absences are
            ' subtracted from this count.
            Dim Sumarios As Integer = dtSumario.Select("FK_ModuloCurricular = " & PKModuloCurricular & " AND FK_OfertaTurno IN " & UtilService.BuildIN(listaOF, "") & "").Length

            ''--------------------
            ''A contabilidade dos sumarios é importante para alunos que só fazem disciplina EX: aluno matriculado em biologia, aluno unico a fazer biologia

            If TL <> 0 Then
                ' Example: Sumarios 20, Total 4, TL 25 gives Floor(1600 / 25) = 64. Sumarios 30,
                ' Total 0, TL 25 gives 120, which is clamped to 100 below.
                assiduidade = Math.Floor(((Sumarios - Total) * 100) / TL)

                ' More absences than summaries yields a negative value, held at 0.
                If assiduidade < 0 Then
                    assiduidade = 0
                End If

                If assiduidade > 100 Then
                    assiduidade = 100
                End If
            End If

            ''pkAluno, PKLMM, PKMudulo, Codigo, Designacao, TLRecebido, TL, TT, Assiduidade, AssiduidadeDetail
            LstMM.Add(New DTOAssiduidadeMatriculaModulo(pkAluno, ListaPKLMatricModulo(i), PKModuloCurricular, CodigoModulo, DesignacaoModulo, CargaHorariaModulo(0), TL, Total, assiduidade, assiduidade & "%"))
        Next

        Return LstMM

    End Function

    ''' <summary>
    ''' Devolve listagem das linhas de matricula modulo e o estado (EF,NF...).
    ''' </summary>
    ''' <param name="IDSumario"></param>
    ''' <param name="AulasConjuntas"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLinhaMatriculasModulos_EF_NF(IDSumario As Integer, AulasConjuntas As Boolean) As List(Of String)
        ' Returns text items "PKLinhaMatricula#EF" or "PKLinhaMatricula#NF" for enrolment lines
        ' whose module situation is 4 or 5 in the summary's distribution modules. An EF line is
        ' listed only when its situation date is before the summary day; NF lines are listed
        ' whatever their date.
        Dim LstEF_NF As New List(Of String)
        Dim LstPkDistribuicaoModulos As New List(Of Integer)

        Dim SQL As String

        Dim ProfSumario As New ProfessorSumario(IDSumario)
        If ProfSumario.Fk_DistribuicaoModuloHasValue Then LstPkDistribuicaoModulos.Add(ProfSumario.Fk_DistribuicaoModulo)

        Dim dRowMatriculaModulo, dDatas As DataSet
        Dim PkLinhaMatricula As Integer
        Dim Item As DataRow
        Dim DataDia As Date = ProfSumario.DataSumario.Date
        Dim situacao As String

        ' For joint classes every summary sharing the SumarioAulasConjuntas value adds its
        ' distribution module, including the current summary again; repeated keys in the IN list
        ' do not change the result. A null key is read as 0.
        If AulasConjuntas Then
            dDatas = DB.Select(ProfessorSumario.Columns.Fk_DistribuicaoModulo).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(ProfSumario.SumarioAulasConjuntas).ExecuteDataSet

            For Each Item In dDatas.Tables(0).Rows
                LstPkDistribuicaoModulos.Add(Item.Try("Fk_DistribuicaoModulo", 0))
            Next
        End If

        ' Only the SELECT ... FROM text comes from the query builder; the WHERE clause is appended
        ' as raw SQL right after it.
        SQL = DB.Select(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, LinhaMatriculaModulo.Columns.DataSituacaoModulo) _
       .From(LinhaMatriculaModulo.Schema).BuildSqlStatement

        ''Verificar Situação de aluno EF=DTSituação<a DTSumário de NF (NF para disciplinas com sumários norteados)
        SQL &= "WHERE (" & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " IN " & UtilService.BuildIN(LstPkDistribuicaoModulos, "") & ")" & _
        " AND (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5)) "

        dRowMatriculaModulo = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        ' A line with modules in several of the collected distributions can appear more than once.
        For Each ItemRow As DataRow In dRowMatriculaModulo.Tables(0).Rows
            PkLinhaMatricula = ItemRow.Try("FK_LinhaMatricula", 0)
            situacao = ""

            Select Case ItemRow.Try("Fk_SituacaoModulo", 0)
                Case 4 ''Efectivo
                    ' A missing situation date reads as 1900-01-01 and so counts as before the
                    ' summary day. An EF date on or after that day skips the line entirely, with
                    ' no item added.
                    If (ItemRow.Try(Of Date)("DataSituacaoModulo", New Date(1900, 1, 1)).Date < DataDia.Date) Then situacao = "EF" Else Continue For
                    Exit Select
                Case 5 'Não frequentou
                    situacao = "NF"
                    Exit Select
            End Select

            LstEF_NF.Add(PkLinhaMatricula & "#" & situacao)
        Next

        Return LstEF_NF
    End Function

    ''' <summary>
    ''' Devolve lista de Linhas de matricula que ja NÃO estão matriculadas no sumario corrente.
    ''' </summary>
    Public Function GetLinhaMatriculasSituacaoNaoMatriculado(ByVal IDSumario As Integer, ByVal AulasConjuntas As Boolean) As List(Of Integer)

        ' Collects distribution-module keys exactly as GetLinhaMatriculasModulos_EF_NF does. It
        ' then returns the enrolment lines in those modules whose enrolment situation is anything
        ' but 1 and whose situation date meets the UtilService.SQLDateLess condition against the
        ' summary day.
        Dim LstLM As New List(Of Integer)
        Dim LstPkDistribuicaoModulos As New List(Of Integer)

        Dim SQL As String
        Dim ProfSumario As New ProfessorSumario(IDSumario)
        If ProfSumario.Fk_DistribuicaoModuloHasValue Then LstPkDistribuicaoModulos.Add(ProfSumario.Fk_DistribuicaoModulo)

        Dim dRowMatriculaModulo, dDatas As DataSet
        Dim Item As DataRow
        Dim DataDia As Date = ProfSumario.DataSumario.Date
        If AulasConjuntas Then
            dDatas = DB.Select(ProfessorSumario.Columns.Fk_DistribuicaoModulo).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(ProfSumario.SumarioAulasConjuntas).ExecuteDataSet

            For Each Item In dDatas.Tables(0).Rows
                LstPkDistribuicaoModulos.Add(Item.Try("Fk_DistribuicaoModulo", 0))
            Next
        End If

        ' Joins to the enrolment line because the situation and its date are stored there; a line
        ' appears once per matching module row, so keys can repeat.
        SQL = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula) _
        .From(LinhaMatriculaModulo.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).BuildSqlStatement

        ''Verificar Situação de aluno NAO MATRICULADO
        SQL &= "WHERE (" & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " IN " & UtilService.BuildIN(LstPkDistribuicaoModulos, "") & ")" & _
        " AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 1) AND (" & UtilService.SQLDateLess(LinhaMatricula.Columns.DataSituacao, DataDia.Date) & ") "

        dRowMatriculaModulo = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

        For Each ItemRow As DataRow In dRowMatriculaModulo.Tables(0).Rows
            ' A null key is read as 0.
            LstLM.Add(ItemRow.Try("PK_LinhaMatricula", 0))
        Next

        Return LstLM
    End Function


#End Region

End Class
End Namespace
