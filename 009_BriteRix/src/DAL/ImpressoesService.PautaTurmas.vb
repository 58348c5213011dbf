' Builds a per-student table of module grades and absence counts for a set of classes over a date
' range, with optional trailing registration values. Four queries run first: absence time records,
' enrolment situations, module grades in the period, and the distinct modules per discipline.
' Their results are held in DataSets that the per-student loop filters in memory with
' DataTable.Select. The column layout comes from the module list before any row is added. Cells
' are then filled by position in ListaNotas order. Surplus trailing columns are dropped at the
' end, and rows are sorted by name or by number.
Imports System.Web
Imports System.Web.Mail
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Security.Cryptography
Imports System.Web.HttpContext
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class ImpressoesService

#Region "RelatorioAproveitamentoCurricular_15"
    ''' <summary>
    ''' ListaDisciplinas entries are '#'-separated, with field 0 the discipline id and field 2 the
    ''' training component id. ListaNotas entries use field 0 for the discipline, 2 for the module,
    ''' 4 for the note type ("Nt" means a grade, anything else an absence count), 5 for the
    ''' component and 6 for the school year. A missing or non-numeric field throws when converted.
    ''' </summary>
    Public Function ImprimirPautaAvaliacaoPeriodica_014f(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), ByVal DataInicioPeriodo As DateTime, ByVal DataFimPeriodo As DateTime, ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, ByVal ImpNumeroProcesso As Boolean, ByVal LTipoFaltas As List(Of Integer), ByVal IncluirNotasPEquivalencia As Boolean, ByVal MostraAverbamento As Boolean, ByVal IDTurmaPrincipal As Integer) As DataTable
        Dim ServicoMISI As New MISIService
        Dim dtFinal As New DataTable

        Dim IDDisciplina, IDComponenteFormacao As Integer

        ' Each IN list starts with a value no real id takes, so an empty input list still gives
        ' valid SQL. For example, ListaT {12, 15} becomes "(0 , 12, 15)" and an empty ListaT
        ' becomes "(0 )".
        Dim ListaTurmas As String = "(0 "
        Dim ListaTipoFaltas As String = "(-1 "
        Dim ListaDisc As String = "(-1"
        Dim intX As Integer = 0
        Dim vet() As String

        ' Counts the columns created so far, starting at the two fixed columns. The first
        ' generated column is therefore Campo3.
        Dim intC As Integer = 2

        For intX = 0 To ListaT.Count - 1
            ListaTurmas &= ", " & ListaT(intX)
        Next
        ListaTurmas &= ")"

        For intX = 0 To LTipoFaltas.Count - 1
            ListaTipoFaltas &= ", " & LTipoFaltas(intX)
        Next
        ListaTipoFaltas &= ")"

        ' Only the discipline id (field 0) goes into the SQL list. CInt makes sure each value is
        ' numeric before it is concatenated.
        For intX = 0 To ListaDisciplinas.Count - 1
            vet = Split(ListaDisciplinas(intX), "#")
            ListaDisc &= ", " & CInt(vet(0))
        Next
        ListaDisc &= ")"

        ' Pairs of registration id and value, matched later by PK_ID against each student's
        ' registration to fill the last column.
        Dim ListaValoresAverbamento As List(Of DTOGenericoPK_Valor) = ServicoUtil.GetListaValoresAverbamento(0)

        dtFinal.Columns.Add("NumProcesso", GetType(Integer))
        dtFinal.Columns.Add("Nome", GetType(String))
        dtFinal.AcceptChanges()
        intC = 2

        ' Subquery of absence-line ids for the listed classes and absence types, dated inside the
        ' period. GROUP BY collapses the duplicates that the join to the per-time records
        ' produces.
        Dim SQLLMF As String = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
         .From(LinhaMatriculaFaltum.Schema) _
         .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
         .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
         .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .BuildSqlStatement()

        SQLLMF &= "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " IN " & ListaTurmas & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & ListaTipoFaltas & ") AND (" & UtilService.SQLIsBetween(LinhaMatriculaFaltum.Columns.DataFalta, DataInicioPeriodo, DataFimPeriodo) & ") "

        SQLLMF &= "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & " "


        ' One row per absence time record, tagged with student, enrolment, discipline and
        ' component. The per-student count of these rows becomes the absence cells.
        Dim SQLTTF As String = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
         .From(LinhaMatriculaFaltum.Schema) _
         .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
         .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
         .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
         .BuildSqlStatement()

        ' The type filter is repeated because a line chosen by the subquery can also hold time
        ' records of types not in the list. Only the listed types are kept.
        SQLTTF &= "WHERE (" & TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta & " IN (" & SQLLMF & ")) AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & ListaTipoFaltas & ")  "

        SQLTTF &= "GROUP BY " & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ", " & Matricula.Columns.Fk_Aluno & ", " & LinhaMatricula.Columns.Fk_Matricula & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "

        Dim DSFaltas As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLTTF)


        ' Enrolment lines of the classes whose situation is not 1, carrying the situation
        ' abbreviation, situation date and year. They let a situation abbreviation take the place
        ' of a grade.
        Dim sqlM As DataSet = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.DataSituacao, SituacaoMatricula.Columns.Abreviatura, DistribuicaoCurricular.AnoColumn.QualifiedName) _
         .From(OfertaCurricular.Schema) _
         .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
         .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
         .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
         .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaT) _
         .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(1) _
         .ExecuteDataSet()

        Dim sql As String = ""

        If OrdemNaturalNosModulos Then
            sql = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
             .From(OfertaCurricular.Schema) _
             .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
             .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
             .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
             .BuildSqlStatement()

            sql &= "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & ListaTurmas & ") AND "
            ' A module row is kept if it has a grade above 9 dated in the period, or if its module
            ' situation is 4 or 5 whatever its date. Equivalence grades are excluded unless
            ' IncluirNotasPEquivalencia is set.
            sql &= " (((" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo.Date, DataFimPeriodo.Date) & ") AND (" & LinhaMatriculaModulo.Columns.Nota & " > 9)) OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "
            If Not (IncluirNotasPEquivalencia) Then
                sql = sql & "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0 ) "
            End If
            ' Newest grade first, so when a student has several rows for one module, the first one
            ' matched later is the most recent.
            sql = sql & "ORDER BY " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & " DESC"
        Else
            sql = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
             .From(OfertaCurricular.Schema) _
             .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
             .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
             .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
             .BuildSqlStatement()

            sql &= "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & ListaTurmas & ") AND "
            sql &= " (((" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo.Date, DataFimPeriodo.Date) & ") AND (" & LinhaMatriculaModulo.Columns.Nota & " > 9)) OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "
            If Not (IncluirNotasPEquivalencia) Then
                sql = sql & "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0 ) "
            End If
            sql = sql & "ORDER BY " & Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & " DESC"
        End If

        Dim dsBase As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        Dim LMaptarParaRemover As New List(Of DataRow)

        ' Rows whose workload is below 1 are dropped. This matches the "> 0" workload filter in
        ' the module query, so every remaining grade belongs to a module that gets a column.
        For Each dr As DataRow In dsBase.Tables(0).Select("CargaHoraria < 1")
            LMaptarParaRemover.Add(dr)
        Next
        For i As Integer = 0 To LMaptarParaRemover.Count - 1
            dsBase.Tables(0).Rows.Remove(LMaptarParaRemover(i))
        Next
        dsBase.AcceptChanges()
        Dim dsModulos As New DataSet

        ' Distinct modules that have a grade in the period, per selected discipline and component.
        ' Ordem is in the GROUP BY so the ORDER BY can use it, and that order sets the
        ' left-to-right order of the grade columns.
        Dim sqlDM As String = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
         .From(OfertaCurricular.Schema) _
         .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
         .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
         .BuildSqlStatement()

        sqlDM &= "WHERE (" & UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo, DataFimPeriodo) & ") AND (" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & ListaDisc & ") AND " & "(" & OfertaCurricular.Columns.Fk_Turma & " IN " & ListaTurmas & ") AND " & "(" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) "
        If Not (IncluirNotasPEquivalencia) Then
            sqlDM = sqlDM & "AND (ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "
        End If
        sqlDM = sqlDM & "GROUP BY " & ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " ," & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & " "
        sqlDM = sqlDM & "ORDER BY " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & " "
        dsModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlDM)

        ' Each discipline gets one column per module found for its discipline and component, plus
        ' one more column after them. For example, two disciplines with 3 and 2 modules give
        ' Campo3 to Campo5, Campo6, Campo7 and Campo8, then Campo9, which is 7 generated columns
        ' and 9 in all.
        For a As Integer = 0 To ListaDisciplinas.Count - 1
            vet = Split(ListaDisciplinas(a), "#")
            IDDisciplina = vet(0)
            IDComponenteFormacao = vet(2)

            For Each dr As DataRow In dsModulos.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & "")

                intC += 1
                dtFinal.Columns.Add("Campo" & intC & "", GetType(String))
                dtFinal.AcceptChanges()

            Next
            intC += 1
            dtFinal.Columns.Add("Campo" & intC & "", GetType(String))
            dtFinal.AcceptChanges()

        Next

        Dim GalmelioMaiorsize As Integer = 0

        ' When the registration column is shown, generated columns beyond the number of ListaNotas
        ' entries are removed from the highest number down. With 7 generated columns and 5 notes,
        ' Campo9 and then Campo8 are removed.
        If MostraAverbamento Then
            If (dtFinal.Columns.Count - 2) > ListaNotas.Count Then
                Dim l As Integer = intC
                For b As Integer = 1 To (dtFinal.Columns.Count - 2) - ListaNotas.Count
                    dtFinal.Columns.Remove("Campo" & l)
                    l -= 1
                    dtFinal.AcceptChanges()
                Next
            End If

            ' Campo1 is added last, so it sits after every grade column even though its name has
            ' the lowest number.
            dtFinal.Columns.Add("Campo1", GetType(String))
            dtFinal.AcceptChanges()
        End If


        ' Students come from the main class only, while grades, absences and situations were read
        ' for every class in ListaT.
        For Each aluno As DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(IDTurmaPrincipal)
            Dim faltas As String = ""

            Dim Lcol As New List(Of String)
            If ImpNumeroProcesso Then
                Lcol.Add(aluno.Processo)
            Else
                Lcol.Add(aluno.NumOrdem)
            End If
            Lcol.Add(aluno.NomeAluno)

            ' Holds this student's module grades across all selected disciplines, so each
            ' requested cell can be looked up by discipline, component and module.
            Dim DTMedias As New DataTable
            DTMedias.Columns.Add("IDDisciplina", GetType(Integer))
            DTMedias.Columns.Add("IDModulo", GetType(Integer))
            DTMedias.Columns.Add("Nota", GetType(Double))
            DTMedias.Columns.Add("IDComponenteFormacao", GetType(Integer))
            DTMedias.AcceptChanges()

            For indexD As Integer = 0 To ListaDisciplinas.Count - 1
                Dim vetDisci() As String = Split(ListaDisciplinas(indexD), "#")

                For Each dr As DataRow In dsBase.Tables(0).Select("FK_Disciplina = " & CInt(vetDisci(0)) & " AND FK_ComponenteFormacao = " & CInt(vetDisci(2)) & " AND FK_Aluno = " & aluno.FK_Aluno & "")
                    Dim vNota As Double = dr.Try("Nota", 0.0)
                    Dim SituacaoModulo As Integer = dr.Try("FK_SituacaoModulo", 0)
                    ' A failed module becomes -99 and an annulled one -999. These values turn into
                    ' "EF" and "NF" when the cell text is built.
                    If SituacaoModulo = Type_SituacaoModulo.Reprovado Then
                        vNota = -99
                    End If
                    If SituacaoModulo = Type_SituacaoModulo.Anulada Then
                        vNota = -999
                    End If

                    DTMedias.Rows.Add(vetDisci(0), dr("Fk_ModuloCurricular"), vNota, CInt(vetDisci(2)))
                Next
                DTMedias.AcceptChanges()
            Next

            For index As Integer = 0 To ListaNotas.Count - 1
                ' Each ListaNotas entry yields exactly one cell, so a row has 2 fixed cells plus
                ' one per entry, before the optional registration cell.
                Dim vetAgreg() As String = Split(ListaNotas(index), "#")
                Dim IDDisciplina2 As Integer = vetAgreg(0)
                Dim IDModulo2 As Integer = vetAgreg(2)
                Dim TipoNota As String = vetAgreg(4)
                Dim IDComponenteFormacao2 As Integer = vetAgreg(5)
                Dim AnoLetivoNota As Integer = vetAgreg(6)

                Dim NotaFinal As String = "--"

                If TipoNota = "Nt" Then
                    Dim mencao As Boolean = False

                    For Each drM In DTMedias.Select("IDDisciplina = " & IDDisciplina2 & " AND IDComponenteFormacao = " & IDComponenteFormacao2 & " AND IDModulo = " & IDModulo2 & "")

                        ' Nota is a Double turned to text, so -99 becomes "-99" and 14 becomes
                        ' "14". Only the first matching row is used.
                        NotaFinal = drM.Try("Nota", "--")
                        If NotaFinal = "-99" Then
                            NotaFinal = "EF"
                        End If
                        If NotaFinal = "-999" Then
                            NotaFinal = "NF"
                        End If
                        mencao = True
                        Exit For
                    Next

                    ' Only the first enrolment line for this year, student, discipline and
                    ' component is examined. Every path through the loop body ends with Exit For.
                    For Each drM In sqlM.Tables(0).Select("Ano = " & AnoLetivoNota & " AND FK_Aluno = " & aluno.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina2 & " AND FK_ComponenteFormacao = " & IDComponenteFormacao2 & "")

                        ' Situation 1 or lower leaves the cell as already computed.
                        If CInt(drM("Fk_SituacaoMatricula")) <= 1 Then Exit For
                        ' Without a grade, the situation abbreviation fills an empty cell. With a
                        ' grade row, it replaces the cell only if the cell is still "--" and the
                        ' situation date falls on or after the period start.
                        If mencao = False Then
                            If NotaFinal = "--" Then
                                NotaFinal = drM("Abreviatura")
                                ' faltas keeps the last abbreviation written for this student,
                                ' other than "NF", across all notes. It decides the registration
                                ' column below.
                                faltas = If(NotaFinal = "NF", "", NotaFinal)
                            End If
                        Else
                            If UtilService.CDateMinha(drM("DataSituacao")).Date >= DataInicioPeriodo.Date Then
                                If NotaFinal = "--" Then
                                    NotaFinal = drM("Abreviatura")
                                    faltas = If(NotaFinal = "NF", "", NotaFinal)
                                End If
                            End If
                        End If
                        Exit For
                    Next

                Else
                    ' Counts this student's absence time records for the discipline and component.
                    ' The count is not split by module, so every absence cell of the same
                    ' discipline shows the same total.
                    NotaFinal = CStr(DSFaltas.Tables(0).Select("FK_Aluno = " & aluno.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina2 & " AND FK_ComponenteFormacao = " & IDComponenteFormacao2 & "").Length)

                    If NotaFinal = "0" Then
                        NotaFinal = "--"
                    End If
                End If
                Lcol.Add(NotaFinal)
            Next

            If MostraAverbamento Then
                Dim TodasDisciplinas As Boolean = True

                ' An "EF" abbreviation is written only if the student is excluded for absences in
                ' every discipline. Otherwise the registration value is used.
                If faltas = "EF" Then
                    TodasDisciplinas = ServicoMISI.VerificaAlunoExcluidoFaltasTodasDisciplinas(aluno.IDMatricula)
                End If
                If Not (faltas = "") And TodasDisciplinas Then
                    Lcol.Add(faltas)
                Else

                    Dim mediaAverbada As String = ""
                    Dim Averbamento = ServicoMatricula.GetAverbamentoMatricula(aluno.IDMatricula)
                    ' Looks up the value whose id equals the enrolment's registration id. No match
                    ' leaves the cell empty.
                    Dim ListaIDs As List(Of DTOGenericoPK_Valor) = (From i In ListaValoresAverbamento Where i.PK_ID = Averbamento).ToList
                    If Not (ListaIDs Is Nothing) AndAlso ListaIDs.Count <> 0 Then
                        mediaAverbada = ListaIDs(0).Valor_Registo
                    End If
                    Lcol.Add(mediaAverbada)
                End If
                GalmelioMaiorsize += 1
            End If


            ' Tracks the widest row, which sets how many columns survive the final trim.
            If Lcol.Count > GalmelioMaiorsize Then
                GalmelioMaiorsize = Lcol.Count
            End If

            ' Values map to columns by position. An array longer than the column count makes
            ' Rows.Add throw, and a shorter one leaves the trailing cells null.
            dtFinal.Rows.Add(Lcol.ToArray)
            dtFinal.AcceptChanges()
        Next

        ' Removes columns from the right until the count equals the widest row. With 11 columns
        ' and a widest row of 9, indexes 10 and 9 are removed.
        If Not (GalmelioMaiorsize = dtFinal.Columns.Count) Then
            Dim comp As Integer = dtFinal.Columns.Count
            For nin As Integer = comp - 1 To GalmelioMaiorsize Step -1
                dtFinal.Columns.RemoveAt(nin)
                dtFinal.AcceptChanges()
            Next
        End If

        ' The row count is converted to Boolean, so an empty table is returned without sorting.
        If dtFinal.Rows.Count Then
            Dim view As DataView = dtFinal.DefaultView
            If OrdemPautaAlfabetica Then
                view.Sort = "Nome"
            Else
                ' NumProcesso is an Integer column, so this sort is numeric whether it holds
                ' process numbers or order numbers.
                view.Sort = "NumProcesso"
            End If
            dtFinal = New DataTable
            ' ToTable copies the rows in the view's sort order, which replaces the unsorted table.
            dtFinal = view.ToTable
        End If

        Return dtFinal
    End Function
#End Region

End Class
End Namespace
