' Builds the class lists for the MISI export: one path for basic/secondary classes and one for
' professional classes, each returning one DTOTurmaMISI per class with its school code, class
' director and a list of discipline/teacher entries. The secondary path takes a dictionary from
' class ID to allowed curriculum matrix IDs. It runs a grouped hours query, drops rows for
' matrices not allowed, then loads class headers for year IDs 14–16 and builds entries per teacher
' and matrix. The professional path runs one query on the professional connection and builds each
' class once, from its first row. Both resolve teachers by NumeroContribuinte from a professor
' list that is loaded once per call.
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports ProfDAL = BriteRix.DAL

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

#Region "Turmas"

#Region "Turmas Básico/Secundário"

    ''' <summary>
    ''' Keys are class IDs and values are the matrix IDs allowed for each class. A class is returned
    ''' only if its header row matches AnoLectivo and a year ID in 14–16, so other dictionary keys
    ''' are dropped. With an empty dictionary, both IN filters still get a non-empty list.
    ''' </summary>
    Public Function DaListaTurmasExportarMISI_Secundario(ByVal AnoLectivo As Integer, ByVal ListaTurmasMatrizSecundarioExportar As Dictionary(Of Integer, List(Of Integer))) As List(Of DALDTOs.DTOTurmaMISI)
        Dim ListaTurmasExportarMISI As New List(Of DTOTurmaMISI)
        Dim MyServiceT As New TurmaService
        Dim MyService As New UtilService
        ' These are the same year IDs that the professional method labels as 10, 11 and 12 in
        ' class names.
        Dim ListaAnosComposicao As New List(Of Integer)
        ListaAnosComposicao.Add(14)
        ListaAnosComposicao.Add(15)
        ListaAnosComposicao.Add(16)
        ' The full professor list is loaded once and searched by PK_Professor, both for class
        ' directors and for subject teachers.
        Dim ListaDiretoresTurma = (New InovarDal.DALIDENT.ProfessorCollection).Load.GetList
        Dim ListaTurmasJaAdicionadas As New List(Of Integer)
        ' Starting the list with -1 keeps the SQL IN clause valid when there are no keys. For
        ' example, keys 5 and 8 give "(-1, 5, 8)" once the bracket is closed below.
        Dim StrTurmas As String = "(-1"

        For Each TurmaID In ListaTurmasMatrizSecundarioExportar.Keys
            If Not ListaTurmasJaAdicionadas.Contains(TurmaID) Then ListaTurmasJaAdicionadas.Add(TurmaID)
            StrTurmas += ", " & TurmaID
        Next
        ' Gives the builder's In() filter a non-empty list when the dictionary has no keys.
        If ListaTurmasJaAdicionadas.Count = 0 Then ListaTurmasJaAdicionadas.Add(0)

        StrTurmas = StrTurmas & ")"

        ' Loads every DisciplinaTurmaMISI row flagged for export, for all classes and years. These
        ' rows are later filtered in memory by FK_Turma and FK_MatrizCurricular to get each
        ' entry's MISI code and parameter.
        Dim DisciplinaTurmasTemposCoDocencia = DB.Select().From(DisciplinaTurmaMISI.Schema).Where(DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0).ExecuteDataSet

        ' Only the SELECT and JOIN part comes from the builder. The text that follows relies on
        ' the statement ending with the left outer join's ON condition, so that the appended " AND
        ' ..." extends that join before WHERE and GROUP BY are added. Tempos is the sum of
        ' CargaHoraria per class, discipline, teacher, school, name and matrix.
        Dim ListaDisciplinasTempos As String = DB.Select(Turma.Columns.Pk_Turma + " AS IDTurma", Disciplina.Columns.Pk_Disciplina + " AS IDDisciplina", Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor + " AS IDProfessor", Turma.Columns.Fk_Escola + " AS IDEscola", Turma.Columns.Designacao + " AS Designacao", "SUM(" & ProfessorCargaHorarium.Columns.CargaHoraria & ") AS Tempos", MatrizCurricular.Columns.Pk_MatrizCurricular + " AS IDMatriz") _
            .From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).LeftOuterJoin(ProfessorCargaHorarium.Fk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).BuildSqlStatement()
        ' Hours are matched on both the offering turn and the same teacher. When a teacher has no
        ' hours row, the outer join leaves Tempos NULL, and that case is read as 0.0 further down.
        ListaDisciplinasTempos &= " AND " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & " = " & Tables.ProfessorCargaHorarium & "." & ProfessorCargaHorarium.Columns.Fk_Professor & " "
        ' Class IDs are spliced in as integers, while the school year goes in through the
        ' @AnoLectivo parameter. Only active OfertaProfessor rows count.
        ListaDisciplinasTempos &= "WHERE (" & Turma.Columns.Pk_Turma & " In " & StrTurmas & ") AND (" & Tables.Turma & "." & Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Activo & " <> 0) "
        ListaDisciplinasTempos &= "GROUP BY " & Turma.Columns.Pk_Turma & ", " & Disciplina.Columns.Pk_Disciplina & ", " & Tables.OfertaProfessor & "." & OfertaProfessor.Columns.Fk_Professor & ", " & Turma.Columns.Fk_Escola & ", " & Turma.Columns.Designacao & ", " & MatrizCurricular.Columns.Pk_MatrizCurricular

        ' Runs on the basic-education connection. The DataTable it returns is filtered in memory
        ' from here on.
        Dim DaDisciplinasTempos = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, ListaDisciplinasTempos, Parameter("AnoLectivo", AnoLectivo))

        For Each TurmaID In ListaTurmasMatrizSecundarioExportar.Keys
            ' Removes this class's rows whose matrix is not in its allowed list. For example, with
            ' class 5 allowed [101], rows for matrices 101 and 102 leave only 101. Select returns
            ' an array, so rows can be removed from the table while looping over it.
            Dim RemoverRowTurmaPlanoMatrizAnterior = DaDisciplinasTempos.Select("IDTurma = " & TurmaID & "")
            For Each row In RemoverRowTurmaPlanoMatrizAnterior
                If Not ListaTurmasMatrizSecundarioExportar(TurmaID).Contains(CInt(row("IDMatriz"))) Then
                    DaDisciplinasTempos.Rows.Remove(row)
                End If
            Next
            DaDisciplinasTempos.AcceptChanges()
        Next

        ' Every column is a GroupBy aggregate, so each class comes out as one distinct header row.
        ' Sorting by Fk_Ano orders the returned list by year ID.
        Dim DaDadosExportarTurma = DB.Select(New SubSonic.Aggregate(Turma.Pk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "DirectorTurma", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Turma.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Turma.Fk_EscolaColumn, "IDEscola", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Turma.DesignacaoColumn, "Designacao", SubSonic.AggregateFunction.GroupBy), New SubSonic.Aggregate(Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
            .From(Turma.Schema) _
            .Where(Turma.Columns.Pk_Turma).In(ListaTurmasJaAdicionadas) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .And(Turma.Columns.Fk_Ano).In(ListaAnosComposicao) _
            .OrderAsc(Turma.Columns.Fk_Ano) _
            .ExecuteDataSet

        For Each rT As DataRow In DaDadosExportarTurma.Tables(0).Rows
            ' "0" is the exported value when the school or the class director cannot be resolved.
            Dim CodigoEscolaAgrupamentoMISI As String = "0"
            Dim DirectorTurma As String = "0"
            Dim TurmaCodigoMISI As String = ""
            Dim NomeTurma As String = ""
            Dim NomeEscola As String = ""

            Dim AnoTurma As Integer = 0
            If Not rT.Item("IDAno") Is DBNull.Value Then AnoTurma = CInt(rT.Item("IDAno"))

            If Not rT.Item("Designacao") Is DBNull.Value Then NomeTurma = CStr(rT.Item("Designacao"))
            ' The three False flags separate this code from the professional one, which passes
            ' True as the first flag.
            TurmaCodigoMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, CInt(rT.Item("IDTurma")), False, False, False)
            NomeTurma = DaNomeTurmaPeloAno(AnoTurma, NomeTurma, AnoLectivo)
            Dim EscolaID As Integer = CInt(rT.Item("IDEscola"))


            If EscolaID <> 0 Then
                ' The school ID is matched against SIGESAgrupamentoID in the shared
                ' _ListaAgrupamentos list. With no match, the code stays "0" and the school name
                ' stays empty.
                Dim EscolaAgrup = _ListaAgrupamentos.Find(Function(p) p.SIGESAgrupamentoID = EscolaID)
                If EscolaAgrup IsNot Nothing Then
                    CodigoEscolaAgrupamentoMISI = EscolaAgrup.CodigoEscolaMISI
                    NomeEscola = EscolaAgrup.NomeEscola
                End If
            End If

            'PREENCER ID_DT
            Dim ProfessorDiretorTurmaID As Integer = 0
            If Not rT.Item("DirectorTurma") Is DBNull.Value Then
                ProfessorDiretorTurmaID = CInt(rT.Item("DirectorTurma"))
            End If

            If ProfessorDiretorTurmaID <> 0 Then
                Dim ProfessorDT = ListaDiretoresTurma.Find(Function(p) p.PK_Professor = ProfessorDiretorTurmaID)
                If ProfessorDT IsNot Nothing Then
                    ' The class director is exported by the teacher's NumeroContribuinte, not by
                    ' the internal key.
                    DirectorTurma = ProfessorDT.NumeroContribuinte
                End If
            End If


            'PREPARAR AS DISCIPLINAS E O PROFESSOR

            Dim ListaDisciplinaProfessor As List(Of DTODisciplinaProfessorTurmaMISI) = New List(Of DTODisciplinaProfessorTurmaMISI)
            ' Keys have the form "teacher#matrix", for example "7#101", and stop the same teacher
            ' being added twice for one matrix. ListaMatriz makes sure each matrix of the class is
            ' expanded only once, even though several rows share it.
            Dim ListaChavesProfessorMatriz As List(Of String) = New List(Of String)
            Dim ListaMatriz As List(Of Integer) = New List(Of Integer)

            Dim DTR() As DataRow = DaDisciplinasTempos.Select("IDTurma = " & CInt(rT.Item("IDTurma")) & "")
            For Each r As DataRow In DTR
                If Not ListaMatriz.Contains(CInt(r.Item("IDMatriz"))) Then
                    ' Gets every remaining row for this class and matrix, one for each teacher,
                    ' after the earlier matrix filter.
                    Dim DTR5() As DataRow = DaDisciplinasTempos.Select("IDTurma = " & CInt(rT.Item("IDTurma")) & " AND IDMatriz = " & CInt(r.Item("IDMatriz")) & "")
                    For Each r5 As DataRow In DTR5
                        If Not ListaChavesProfessorMatriz.Contains(CStr(r5.Item("IDProfessor")) & "#" & CStr(r.Item("IDMatriz"))) Then
                            Dim ProfessorCodigoImportacao As String = "0"
                            Dim ExternoEscola As Boolean = False
                            ' A NULL teacher gives ID 0 and code "0".
                            Dim IDProfessor As Integer = 0
                            If Not r5.Item("IDProfessor") Is DBNull.Value Then IDProfessor = CInt(r5.Item("IDProfessor"))
                            If IDProfessor <> 0 Then
                                Dim TmpProfessor = ListaDiretoresTurma.Find(Function(p) p.PK_Professor = IDProfessor)
                                If TmpProfessor IsNot Nothing Then
                                    ProfessorCodigoImportacao = TmpProfessor.NumeroContribuinte
                                    If TmpProfessor.ProfessorExternoEscolaHasValue Then ExternoEscola = TmpProfessor.ProfessorExternoEscola
                                End If
                            End If
                            Dim TempoTurma = 0.0
                            Dim CodigoMISI = 0
                            Dim ParametroMISI = ""
                            If Not r5.Item("Tempos") Is DBNull.Value Then TempoTurma = CDbl(r5.Item("Tempos"))
                            ' Looks up the export configuration for this class and matrix. If
                            ' several rows match, the last non-NULL CodigoMISI and parameter win.
                            ' If none match, the defaults of 0 and "" are kept.
                            Dim DTR4() As DataRow = DisciplinaTurmasTemposCoDocencia.Tables(0).Select("FK_Turma = " & CInt(rT.Item("IDTurma")) & " AND FK_MatrizCurricular = " & CInt(r.Item("IDMatriz")) & "")
                            For Each r4 As DataRow In DTR4
                                If Not r4.Item("CodigoMISI") Is DBNull.Value Then CodigoMISI = CInt(r4.Item("CodigoMISI"))
                                If Not r4.Item("ParametroDisciplinaMISI") Is DBNull.Value Then ParametroMISI = CStr(r4.Item("ParametroDisciplinaMISI"))
                            Next
                            ' The final argument is 0 here. The professional path passes the
                            ' minutes per lesson instead.
                            ListaDisciplinaProfessor.Add(New DTODisciplinaProfessorTurmaMISI(CInt(r5.Item("IDDisciplina")), CodigoMISI, ParametroMISI, IDProfessor, ProfessorCodigoImportacao, TempoTurma, ExternoEscola, 0))
                        End If
                        ListaChavesProfessorMatriz.Add(CStr(r5.Item("IDProfessor")) & "#" & CStr(r.Item("IDMatriz")))
                    Next
                End If
                ListaMatriz.Add(CInt(r.Item("IDMatriz")))
            Next


            ListaTurmasExportarMISI.Add(New DTOTurmaMISI(CInt(rT.Item("IDTurma")), TurmaCodigoMISI, CInt(rT.Item("IDEscola")), CodigoEscolaAgrupamentoMISI, DirectorTurma, CInt(rT.Item("IDAno")), NomeTurma, NomeEscola, ListaDisciplinaProfessor))
        Next

        Return ListaTurmasExportarMISI
    End Function

#End Region

#Region "Turmas Profissional"

    ''' <summary>
    ''' Exports only classes flagged ExportarTurmaParaMISI in the given year that have enrolled
    ''' students. CodigoEscolaPorDefeito replaces any missing or "0" school code.
    ''' </summary>
    Public Function DaListaTurmasExportarMISI_Profissional(ByVal CodigoEscolaPorDefeito As String, ByVal AnoLectivo As Integer) As List(Of DALDTOs.DTOTurmaMISI)
        Dim ListaTurmasExportarMISI As New List(Of DTOTurmaMISI)
        Dim ListaTurmasJaAdicionadas As New List(Of Integer)
        Dim MyService As New UtilService

        Dim ListaDiretoresTurma = (New InovarDal.DALIDENT.ProfessorCollection).Load.GetList
        ' This path loads its own school list rather than using the shared _ListaAgrupamentos
        ' field.
        Dim ListaAgrupamentos = (New InovarDal.DALIDENT.EscolasAgrupamentoCollection).Load.GetList

        ' Same builder-then-append pattern as the secondary query. Here the matrix is reached
        ' through DistribuicaoCurricular, and the MISI code and parameter come straight from
        ' Disciplina columns, so there is no separate configuration table. Hours are summed per
        ' class, discipline, teacher and school.
        Dim ListaDisciplinasTempos As String = ProfDAL.DB.Select(ProfDAL.Turma.Columns.Pk_Turma & " AS IDTurma", ProfDAL.Turma.Columns.Designacao & " AS NomeTurma", ProfDAL.Turma.Columns.Fk_Ano & " AS IDAno", ProfDAL.Tables.MatrizCurricular & "." & ProfDAL.MatrizCurricular.Columns.Fk_Disciplina & " AS IDDisciplina", ProfDAL.Disciplina.Columns.Cod_Misi & " AS CodigoMISI", ProfDAL.Disciplina.Columns.ParametroDisciplinaMISI & " AS ParametroMISI", ProfDAL.Turma.Columns.Fk_ProfessorDirectorTurma & " AS IDDT", ProfDAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " AS IDProfessor", ProfDAL.Turma.Columns.Fk_EscolaAgrupamento & " AS IDEscolaAgrup", "SUM(" & ProfDAL.Tables.ProfessorCargaHorarium & "." & ProfDAL.ProfessorCargaHorarium.Columns.CargaHoraria & ") AS Tempos") _
            .From(ProfDAL.Turma.Schema).InnerJoin(ProfDAL.OfertaCurricular.Fk_TurmaColumn, ProfDAL.Turma.Pk_TurmaColumn).InnerJoin(ProfDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProfDAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(ProfDAL.ProfessorTurno.Fk_OfertaTurnoColumn, ProfDAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(ProfDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, ProfDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(ProfDAL.MatrizCurricular.Pk_MatrizCurricularColumn, ProfDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(ProfDAL.Disciplina.Pk_DisciplinaColumn, ProfDAL.MatrizCurricular.Fk_DisciplinaColumn).LeftOuterJoin(ProfDAL.ProfessorCargaHorarium.Fk_OfertaTurnoColumn, ProfDAL.ProfessorTurno.Fk_OfertaTurnoColumn).BuildSqlStatement()
        ' Extends the hours outer join's ON condition so only the same teacher's CargaHoraria is
        ' summed.
        ListaDisciplinasTempos &= " AND " & ProfDAL.Tables.ProfessorTurno & "." & ProfDAL.ProfessorTurno.Columns.Fk_Professor & " = " & ProfDAL.Tables.ProfessorCargaHorarium & "." & ProfDAL.ProfessorCargaHorarium.Columns.Fk_Professor & " "
        ' Only active ProfessorTurno rows and classes flagged for export are included.
        ListaDisciplinasTempos &= "WHERE (" & ProfDAL.Tables.Turma & "." & ProfDAL.Turma.Columns.AnoLectivo & " = @AnoLectivo) AND (" & ProfDAL.Turma.Columns.ExportarTurmaParaMISI & " <> 0) AND (" & ProfDAL.Tables.ProfessorTurno & "." & ProfDAL.ProfessorTurno.Columns.Activo & " <> 0) "
        ListaDisciplinasTempos &= "GROUP BY " & ProfDAL.Turma.Columns.Pk_Turma & ", " & ProfDAL.Turma.Columns.Designacao & ", " & ProfDAL.Turma.Columns.Fk_Ano & ", " & ProfDAL.Tables.MatrizCurricular & "." & ProfDAL.MatrizCurricular.Columns.Fk_Disciplina & ", " & ProfDAL.Disciplina.Columns.Cod_Misi & ", " & ProfDAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " & ProfDAL.Turma.Columns.Fk_ProfessorDirectorTurma & ", " & ProfDAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & ", " & ProfDAL.Turma.Columns.Fk_EscolaAgrupamento

        ' Runs on the professional connection, with the year passed as a parameter.
        Dim DaDisciplinasTempos = Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, ListaDisciplinasTempos, Parameter("AnoLectivo", AnoLectivo))

        ' A - verificar o nr de minutos de um tempo letivo

        Dim objAno = New ProfDAL.AnoLectivo(ProfDAL.AnoLectivo.Columns.Ano, AnoLectivo)
        ' The query returns many rows per class. Only the first row of a class builds its DTO, and
        ' that row gathers all the class's rows through Select. The class ID is marked as done
        ' after every row, except rows skipped by Continue For. Because of that, a class without
        ' students is checked again on each of its rows.
        For Each rT As DataRow In DaDisciplinasTempos.Rows
            Dim DirectorTurma As String = "0"
            Dim TurmaCodigoMISI As String = ""
            Dim NomeEscola As String = CodigoEscolaPorDefeito
            Dim NomeTurma As String = ""

            ' Values are read through Try with 0 as the fallback, so NULL IDs give 0.
            Dim TurmaID As Integer = rT.Try("IDTurma", 0)
            Dim AnoID As Integer = rT.Try("IDAno", 0)

            If Not ListaTurmasJaAdicionadas.Contains(TurmaID) Then

                If Not VerificaTurmaProfissionalTemAlunosMatriculados(TurmaID) Then
                    Continue For
                End If

                Dim EscolaID As Integer = rT.Try("IDEscolaAgrup", 0)

                If EscolaID <> 0 Then
                    Dim EscolaAgrup = ListaAgrupamentos.Find(Function(p) p.SIGESAgrupamentoID = EscolaID)
                    If EscolaAgrup IsNot Nothing Then
                        NomeEscola = EscolaAgrup.CodigoEscolaMISI
                    End If
                End If

                ' Covers both an unmatched school and an empty or "0" CodigoEscolaMISI. Despite
                ' its name, NomeEscola holds the MISI school code here.
                If Trim(NomeEscola) = "" Or NomeEscola = "0" Then NomeEscola = CodigoEscolaPorDefeito

                ' Passing True as the first flag selects the professional form of the class code.
                TurmaCodigoMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, TurmaID, True, False, False)

                ' Maps the year ID to a prefix. For example, year 15 with name "A" gives "11(2) -
                ' A". Any other year leaves NomeTurma empty.
                Select Case AnoID
                    Case 14
                        NomeTurma = "10(1) - " & CStr(rT.Item("NomeTurma"))
                    Case 15
                        NomeTurma = "11(2) - " & CStr(rT.Item("NomeTurma"))
                    Case 16
                        NomeTurma = "12(3) - " & CStr(rT.Item("NomeTurma"))
                End Select
                'PREENCER ID_DT
                Dim ProfessorDiretorTurmaID As Integer = rT.Try("IDDT", 0)

                If ProfessorDiretorTurmaID <> 0 Then
                    Dim ProfessorDT = ListaDiretoresTurma.Find(Function(p) p.PK_Professor = ProfessorDiretorTurmaID)
                    If ProfessorDT IsNot Nothing Then
                        DirectorTurma = ProfessorDT.NumeroContribuinte
                    End If
                End If

                'PREPARAR AS DISCIPLINAS E O PROFESSOR

                Dim ListaDisciplinas = New List(Of Integer)
                Dim ListaDisciplinaProfessor As List(Of DTODisciplinaProfessorTurmaMISI) = New List(Of DTODisciplinaProfessorTurmaMISI)

                ' ListaDisciplinas makes sure each discipline of the class is expanded only once,
                ' even though several teacher rows share it.
                Dim DTR() As DataRow = DaDisciplinasTempos.Select("IDTurma = " & TurmaID & "")
                For Each r As DataRow In DTR
                    Dim DisciplinaId As Integer = r.Try("IDDisciplina", 0)

                    If Not ListaDisciplinas.Contains(DisciplinaId) Then

                        Dim ListaProfessoresDisciplina As New List(Of Integer)
                        Dim DTR2() As DataRow = DaDisciplinasTempos.Select("IDTurma = " & TurmaID & " AND IDDisciplina = " & DisciplinaId & "")
                        For Each r5 As DataRow In DTR2

                            Dim CodigoMisiDisciplina As Integer = r5.Try("CodigoMISI", 0)

                            ' A negative CodigoMISI leaves that discipline row out of the export.
                            ' A zero code, including a NULL read as 0, is kept.
                            If CodigoMisiDisciplina < 0 Then
                            Else
                                Dim IDProfessor = r5.Try("IDProfessor", 0)

                                ' ListaProfessoresDisciplina is reset for each discipline, so the
                                ' same teacher can appear once under each discipline they teach.
                                If Not ListaProfessoresDisciplina.Contains(IDProfessor) Then

                                    Dim ProfessorCodigoImportacao As String = "0"
                                    Dim ExternoEscola As Boolean = False

                                    Dim TempoTurma As Double = 0
                                    Dim ParametroMISI = ""
                                    If IDProfessor <> 0 Then
                                        Dim TmpProfessor = ListaDiretoresTurma.Find(Function(p) p.PK_Professor = IDProfessor)
                                        If TmpProfessor IsNot Nothing Then
                                            ProfessorCodigoImportacao = TmpProfessor.NumeroContribuinte
                                            If TmpProfessor.ProfessorExternoEscolaHasValue Then ExternoEscola = TmpProfessor.ProfessorExternoEscola
                                        End If
                                    End If
                                    TempoTurma = r5.Try(Of Double)("Tempos", 0)
                                    ParametroMISI = r5.Try("ParametroMISI")
                                    ' Each entry carries the year's NumMinutosTempoLetivo,
                                    ' converted with CInt.
                                    ListaDisciplinaProfessor.Add(New DTODisciplinaProfessorTurmaMISI(r5.Try("IDDisciplina", 0), r5.Try("CodigoMISI", 0), ParametroMISI, IDProfessor, ProfessorCodigoImportacao, TempoTurma, ExternoEscola, CInt(objAno.NumMinutosTempoLetivo)))
                                End If
                                ListaProfessoresDisciplina.Add(IDProfessor)
                            End If

                        Next
                    End If
                    ListaDisciplinas.Add(DisciplinaId)
                Next


                ' The school ID is fixed at 1. The resolved MISI code goes in the school-code
                ' position and the school name is left empty.
                ListaTurmasExportarMISI.Add(New DTOTurmaMISI(TurmaID, TurmaCodigoMISI, 1, NomeEscola, DirectorTurma, AnoID, NomeTurma, "", ListaDisciplinaProfessor))

            End If

            ListaTurmasJaAdicionadas.Add(TurmaID)

        Next

        Return ListaTurmasExportarMISI
    End Function

#End Region

#End Region

End Class

End Namespace
