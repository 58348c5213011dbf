' Builds lists for a MISI export from the recurrent-education, professional and basic-education
' databases, with teacher details from DALIDENT. DaListaTurmasExportarMISI_Recorrente runs one
' grouped SQL query for the school year. It then folds the flat rows into one DTO per class, each
' holding per-discipline teacher entries, and skips classes that have no enrolment lines.
' DaListaDocentesSemNumeroContribuinte_MISI uses its flags to pick one database and lists teachers
' whose taxpayer number is missing, "0", longer than nine characters or rejected by ValidaNIF. The
' EFA variant returns an empty list.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports DAL = InovarRecorrenteDAL.DAL
Imports DALProf = BriteRix.DAL

Namespace GLOBAL_
Partial Public Class ExportacaoMISIService

    ''' <summary>
    ''' Returns one DTOTurmaMISI per recurrent class of AnoLectivo with ExportarMISI set. The query
    ''' yields one row per class, discipline and teacher, so the loops below use filter lists to
    ''' visit each class, discipline and teacher only once.
    ''' </summary>
    Public Function DaListaTurmasExportarMISI_Recorrente(ByVal CodigoEscola As String, ByVal AnoLectivo As Integer) As List(Of DTOTurmaMISI)

        Dim LTMISI As New List(Of DTOTurmaMISI)
        ' Holds class IDs already handled, because every class appears on several query rows.
        Dim FilterTurmas As New List(Of Integer)
        Dim utilServ As New UtilService

        '*********** PEDAGOGICO
        Dim listaProfessores = ((New DALIDENT.ProfessorCollection).Load()).GetList

        Dim strSql As String = ""

        ' Joins each class through its curricular offers and shifts to the discipline. Teachers
        ' and workload come from left outer joins, so a shift without a teacher still gives a row
        ' with a null IDProfessor. Tempos is the sum of the teacher's workload rows.
        strSql = DAL.DB.Select(DAL.Turma.Columns.Pk_Turma & " AS IDTurma", _
                    DAL.Turma.Columns.Designacao & " AS NomeTurma", _
                    DAL.Turma.Columns.Fk_Ano & " AS IDAno", _
                    DAL.Tables.MatrizCurricular & "." & DAL.MatrizCurricular.Columns.Fk_Disciplina & " AS IDDisciplina", _
            DAL.Disciplina.Columns.Cod_Misi & " AS CodigoMISI", DAL.Disciplina.Columns.ParametroDisciplinaMISI & " AS ParametroMISI", DAL.Turma.Columns.Fk_ProfessorDirectorTurma & " AS IDDT", _
                     DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " AS IDProfessor", "SUM(" & DAL.Tables.ProfessorCargaHorarium & "." & DAL.ProfessorCargaHorarium.Columns.CargaHoraria & ") AS Tempos") _
                    .From(DAL.Turma.Schema).InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
                    .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .LeftOuterJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                         .InnerJoin(DAL.MatrizCurricular.Pk_MatrizCurricularColumn, DAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                         .InnerJoin(DAL.Disciplina.Pk_DisciplinaColumn, DAL.MatrizCurricular.Fk_DisciplinaColumn) _
                    .LeftOuterJoin(DAL.ProfessorCargaHorarium.Fk_OfertaTurnoColumn, DAL.ProfessorTurno.Fk_OfertaTurnoColumn).BuildSqlStatement
        ' Adds a second condition to the ON clause of the last join, which BuildSqlStatement
        ' leaves at the end of the string. Workload rows must match the same teacher as well as
        ' the same shift. Without it, every teacher's Tempos would include the other teachers'
        ' workload on that shift.
        strSql &= " AND " & DAL.Tables.ProfessorTurno & "." & DAL.ProfessorTurno.Columns.Fk_Professor & " = " & DAL.Tables.ProfessorCargaHorarium & "." & DAL.ProfessorCargaHorarium.Columns.Fk_Professor & " "

        strSql &= "WHERE (" & DAL.Tables.Turma & "." & DAL.Turma.Columns.AnoLectivo & " = @AnoLectivo)" &
            " AND (" & DAL.Tables.Turma & "." & DAL.Turma.Columns.ExportarMISI & " <> 0)"

        ' Groups by every non-aggregated column, so SUM gives one total per class, discipline and
        ' teacher.
        strSql &= "GROUP BY " & DAL.Turma.Columns.Pk_Turma & ", " & DAL.Turma.Columns.Designacao & ", " & DAL.Turma.Columns.Fk_Ano & ", " & DAL.Tables.MatrizCurricular & "." & DAL.MatrizCurricular.Columns.Fk_Disciplina & ", " & DAL.Disciplina.Columns.Cod_Misi & _
            ", " & DAL.Disciplina.Columns.ParametroDisciplinaMISI & ", " & DAL.Turma.Columns.Fk_ProfessorDirectorTurma & ", " & DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName

        ' Runs the assembled SQL on the recurrent provider's default connection, with AnoLectivo
        ' bound as a parameter rather than concatenated.
        Dim dataTurmas As DataTable = SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderInovarRecorrente").DefaultConnectionString, strSql, SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Configuration loaded by Fk_Escola = 1. Its NumMinutosUmTempo is passed unchanged into
        ' every discipline entry.
        Dim DalCFG As New DAL.Configuracao(DAL.Configuracao.Columns.Fk_Escola, 1)

        For Each t As DataRow In dataTurmas.Rows

            ' Stays "0" when the class has no director or the director is not in listaProfessores.
            Dim Num_Contribuinte As String = "0"
            Dim nome_DT As String = ""
            Dim siglaTurma As String = ""

            ' First test if there is no insertion of the same klass
            If Not FilterTurmas.Contains(t("IDTurma")) Then

                ' A class with no enrolment line is left out. Continue For also skips the
                ' FilterTurmas.Add below, so each later row of that class repeats this database
                ' check.
                If Not VerificaTurmaRecorrenteTemAlunosMatriculados(t("IDTurma")) Then
                    Continue For
                End If
                siglaTurma = ConstroiCodigoTurmaParaMISI(AnoLectivo, t("IDTurma"), False, False, True)

                ' Only year IDs 14, 15 and 16 get a prefixed name. For example, IDAno 15 with
                ' NomeTurma "B" gives "11(2) - B". Any other year leaves nome_DT empty.
                Select Case CInt(t("IDAno"))
                    Case 14
                        nome_DT = "10(1) - " & CStr(t("NomeTurma"))
                    Case 15
                        nome_DT = "11(2) - " & CStr(t("NomeTurma"))
                    Case 16
                        nome_DT = "12(3) - " & CStr(t("NomeTurma"))
                End Select

                ' A DBNull director column reads as 0, and 0 skips the lookup.
                Dim IDProfDT As Integer = 0
                If Not t("IDDT") Is DBNull.Value Then
                    IDProfDT = CInt(t("IDDT"))
                End If
                If IDProfDT <> 0 Then
                    Dim profDT = listaProfessores.Find(Function(x) x.Pk_Professor = IDProfDT)
                    If Not profDT Is Nothing Then
                        Num_Contribuinte = profDT.NumeroContribuinte
                    End If
                End If

                Dim filterDisciplinas As New List(Of Integer)
                Dim DTODisciplinas As New List(Of DTODisciplinaProfessorTurmaMISI)
                ' Walks every row of this class in the already-loaded DataTable. filterDisciplinas
                ' makes each discipline produce its teacher entries once.
                For Each d As DataRow In dataTurmas.Select("IDTurma = " & CInt(t("IDTurma")) & "")

                    If Not filterDisciplinas.Contains(d("IDDisciplina")) Then
                        Dim filterDocentes As New List(Of Integer)

                        ' Rows for this class and discipline, one per teacher. A null teacher
                        ' reads as 0 through Try, so a discipline with no teacher still adds one
                        ' entry with ID 0 and number "0".
                        For Each prof As DataRow In dataTurmas.Select("IDTurma = " & CInt(t("IDTurma")) & " AND IDDisciplina = " & CInt(d("IDDisciplina")))
                            If Not filterDocentes.Contains(prof.[Try]("IDProfessor", 0)) Then

                                Dim num_contribuinte_prof As String = "0"

                                Dim prof_IDProfessor = prof.[Try]("IDProfessor", 0)

                                Dim Prof_isExternoEscola As Boolean = False

                                ' Teacher 0 keeps the defaults: number "0" and not external.
                                If prof_IDProfessor <> 0 Then
                                    Dim prof_own As DALIDENT.Professor

                                    prof_own = listaProfessores.Find(Function(x) x.Pk_Professor = prof_IDProfessor)
                                    If Not prof_own Is Nothing Then
                                        num_contribuinte_prof = prof_own.NumeroContribuinte
                                        ' The external flag is only taken when the nullable column
                                        ' has a value; otherwise it stays False.
                                        If prof_own.ProfessorExternoEscolaHasValue Then
                                            Prof_isExternoEscola = prof_own.ProfessorExternoEscola
                                        End If
                                    End If
                                End If

                                Dim CargaHoraria As Double = 0
                                Dim ParemetroMISI As String = ""

                                ' Tempos is DBNull when the left join found no workload row, and
                                ' the workload is then 0.
                                If Not prof("Tempos") Is DBNull.Value Then
                                    CargaHoraria = CDbl(prof("Tempos"))
                                End If
                                If Not prof("ParametroMISI") Is DBNull.Value Then
                                    ParemetroMISI = CStr(prof("ParametroMISI"))
                                End If


                                ' Carries discipline, MISI code and parameter, the teacher's ID
                                ' and number, summed workload, the external flag and the minutes
                                ' per time unit.
                                DTODisciplinas.Add(New DTODisciplinaProfessorTurmaMISI(prof("IDDisciplina"), prof("CodigoMISI"), ParemetroMISI, prof_IDProfessor, num_contribuinte_prof, CargaHoraria, Prof_isExternoEscola, DalCFG.NumMinutosUmTempo))

                            End If

                            ' Added after the check, so a repeated add of the same ID is harmless
                            ' and only the first row counts.
                            filterDocentes.Add(prof.[Try]("IDProfessor", 0))
                        Next

                    End If

                    filterDisciplinas.Add(d("IDDisciplina"))
                Next

                ' Built only once per class, after all of its disciplines have been collected.
                LTMISI.Add(New DTOTurmaMISI(t("IDTurma"), siglaTurma, 1, CodigoEscola, Num_Contribuinte, t("IDAno"), nome_DT, "", DTODisciplinas))

            End If
            ' Marks the class handled so its remaining rows are skipped by the check above.
            FilterTurmas.Add(t("IDTurma"))
        Next

        Return LTMISI
    End Function

    ''' <summary>
    ''' True when some enrolment line exists in the professional database for any shift of any offer
    ''' of the class. The inner joins only return rows that have an enrolment line, so an empty
    ''' table means none.
    ''' </summary>
    Private Function VerificaTurmaProfissionalTemAlunosMatriculados(ByVal IDTurma As Integer) As Boolean
        Dim datasetLinha As DataSet = DALProf.DB.Select(DALProf.LinhaMatricula.Columns.Pk_LinhaMatricula) _
        .From(DALProf.OfertaCurricular.Schema) _
        .InnerJoin(DALProf.OfertaTurno.Fk_OfertaCurricularColumn, DALProf.OfertaCurricular.Pk_OfertaCurricularColumn) _
        .InnerJoin(DALProf.LinhaMatricula.Fk_OfertaTurnoColumn, DALProf.OfertaTurno.Pk_OfertaTurnoColumn) _
        .Where(DALProf.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        If datasetLinha.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            ' A first value of DBNull is also treated as no enrolment.
            If datasetLinha.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same check as the professional version, against the recurrent database. Used to drop classes
    ''' with no enrolled students from the export.
    ''' </summary>
    Private Function VerificaTurmaRecorrenteTemAlunosMatriculados(ByVal IDTurma As Integer) As Boolean
        Dim datasetLinha As DataSet = DAL.DB.Select(DAL.LinhaMatricula.Columns.Pk_LinhaMatricula) _
        .From(DAL.OfertaCurricular.Schema) _
        .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
        .InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
        .Where(DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        If datasetLinha.Tables(0).Rows.Count = 0 Then
            Return False
        Else
            If datasetLinha.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns a new empty list whatever LIDS holds.
    ''' </summary>
    Public Function DaListaTurmasExportarMISI_EFA(ByVal LIDS As Dictionary(Of Integer, Integer)) As List(Of DTOTurmaMISI)
        Dim utilServ As New UtilService

        Dim LTMISI As New List(Of DTOTurmaMISI)
        Dim FilterTurmas As New List(Of Integer)

        Return LTMISI

    End Function

    ''' <summary>
    ''' Lists teachers with an invalid taxpayer number for the school year. ProgramaProf takes
    ''' precedence over ProgramaRecor. When neither is set, basic-education classes of the school's
    ''' group are read instead. Inactive teachers get a suffix on their name.
    ''' </summary>
    Public Function DaListaDocentesSemNumeroContribuinte_MISI(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, ByVal ProgramaProf As Boolean _
                                                              , ByVal ProgramaRecor As Boolean) As List(Of DTOProfessores)

        Dim listadocentes As New List(Of DTOProfessores)
        Dim dataSet As New DataSet

        If ProgramaProf Then
            ' Groups by teacher, year and the shift's active flag. A teacher active in one shift
            ' and inactive in another therefore gives two rows and may be listed twice, once with
            ' the inactive suffix.
            dataSet = DALProf.DB.Select(
                      New SubSonic.Aggregate(DALProf.ProfessorTurno.Fk_ProfessorColumn, "IDProfessor", SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DALProf.Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DALProf.ProfessorTurno.ActivoColumn, "Ativo", SubSonic.AggregateFunction.GroupBy)
                      ).From(DALProf.Turma.Schema) _
            .InnerJoin(DALProf.OfertaCurricular.Fk_TurmaColumn, DALProf.Turma.Pk_TurmaColumn) _
            .InnerJoin(DALProf.OfertaTurno.Fk_OfertaCurricularColumn, DALProf.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DALProf.ProfessorTurno.Fk_OfertaTurnoColumn, DALProf.OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(DALProf.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

            For Each row As DataRow In dataSet.Tables(0).Rows

                Dim IDProf As Integer = row.[Try]("IDProfessor", 0)
                Dim ProfDalident As New DALIDENT.Professor(IDProf)
                ' Teachers not found in DALIDENT are skipped without being listed.
                If ProfDalident.IsNew Then

                Else
                    Dim isAtivo As Boolean = row.[Try](Of Boolean)("Ativo", False)
                    Dim numInvalido As Boolean = False
                    ' A number counts as invalid when it is Nothing, "", "0", longer than nine
                    ' characters, or fails ValidaNIF. The length test runs first, and OrElse keeps
                    ' ValidaNIF from seeing those values.
                    If ProfDalident.NumeroContribuinte Is Nothing Then
                        numInvalido = True
                    Else
                        If ProfDalident.NumeroContribuinte = "" Or ProfDalident.NumeroContribuinte = "0" Then
                            numInvalido = True
                        Else
                            If ProfDalident.NumeroContribuinte.Length > 9 OrElse Not UtilService.ValidaNIF(ProfDalident.NumeroContribuinte) Then
                                numInvalido = True
                            End If
                        End If
                    End If

                    ' Replaces a missing name with "" on the loaded object so the concatenation
                    ' below always has text; it is not saved here.
                    If ProfDalident.Nome Is Nothing Then
                        ProfDalident.Nome = ""
                    End If

                    If numInvalido Then
                        ' Tagged "ENSINO PROFISSIONAL"; the remaining constructor arguments are
                        ' fixed values.
                        listadocentes.Add(New DTOProfessores(ProfDalident.Nome & If(isAtivo, "", " (docente inativo na(s) turma(s))"), "ENSINO PROFISSIONAL", "", "", 0, IDProf, "", "0", False, 0, False, 0, ""))
                    End If
                End If

            Next

        ElseIf ProgramaRecor Then

            ' Same grouped query as the professional branch, run on the recurrent database, with
            ' the teacher column qualified by its table name.
            dataSet = DAL.DB.Select(
                      New SubSonic.Aggregate(DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName, "IDProfessor", SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DAL.Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DAL.ProfessorTurno.ActivoColumn, "Ativo", SubSonic.AggregateFunction.GroupBy)
                      ).From(DAL.Turma.Schema) _
                      .InnerJoin(DAL.OfertaCurricular.Fk_TurmaColumn, DAL.Turma.Pk_TurmaColumn) _
            .InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DAL.ProfessorTurno.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

            For Each row As DataRow In dataSet.Tables(0).Rows

                Dim IDProf As Integer = row.[Try]("IDProfessor", 0)
                Dim ProfDalident As New DALIDENT.Professor(IDProf)
                If ProfDalident.IsNew Then

                Else
                    Dim isAtivo As Boolean = row.[Try](Of Boolean)("Ativo", False)
                    Dim numInvalido As Boolean = False
                    If ProfDalident.NumeroContribuinte Is DBNull.Value Then
                        numInvalido = True
                    Else
                        ' In VB a Nothing string compares equal to "", so a missing number is also
                        ' flagged by this test.
                        If ProfDalident.NumeroContribuinte = "" Or ProfDalident.NumeroContribuinte = "0" Then
                            numInvalido = True
                        Else
                            If ProfDalident.NumeroContribuinte.Length > 9 OrElse Not UtilService.ValidaNIF(ProfDalident.NumeroContribuinte) Then
                                numInvalido = True
                            End If
                        End If
                    End If

                    If ProfDalident.Nome Is Nothing Then
                        ProfDalident.Nome = ""
                    End If

                    If numInvalido Then
                        ' Same entry as the professional branch, tagged "ENSINO RECORRENTE".
                        listadocentes.Add(New DTOProfessores(ProfDalident.Nome & If(isAtivo, "", " (docente inativo na(s) turma(s))"), "ENSINO RECORRENTE", "", "", 0, IDProf, "", "0", False, 0, False, 0, ""))
                    End If
                End If

            Next
        Else


            '****************** PARA AS EFAS OU EB
            Dim LongListaEscolasId As New List(Of Integer)
            ' Loaded once so the loop below looks teachers up in memory instead of loading each
            ' one.
            Dim listaProfessores = ((New DALIDENT.ProfessorCollection).Load()).GetList

            '*********** PEDAGOGICO
            LongListaEscolasId.Add(-1)

            ' The list already holds -1, so the IN clause below is never empty when the school has
            ' no group entries. The group's school keys are added after it.
            Dim escolasDataSet As DataSet = DALIDENT.DB.Select() _
                .From(DALIDENT.EscolasAgrupamento.Schema) _
                .Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
            For Each row As DataRow In escolasDataSet.Tables(0).Rows
                LongListaEscolasId.Add(row("PK_EscolaAgrupamento"))
            Next


            ' Also groups by school. A teacher working in two schools of the group gives two rows
            ' and can be listed twice.
            dataSet = DALENSINOBASICO.DB.Select(
                      New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.Fk_ProfessorColumn, "IDProfessor", SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DALENSINOBASICO.Turma.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy) _
                      , New SubSonic.Aggregate(DALENSINOBASICO.OfertaProfessor.ActivoColumn, "Ativo", SubSonic.AggregateFunction.GroupBy)
                      ).From(DALENSINOBASICO.Turma.Schema) _
            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).[In](LongListaEscolasId) _
            .[And](DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet


            For Each row As DataRow In dataSet.Tables(0).Rows
                Dim IDProfessorOferta As Integer = CInt(row("IDProfessor"))
                Dim matrOferta As String = ""
                Dim Nome As String = ""
                Dim isAtivo As Boolean = row.[Try](Of Boolean)("Ativo", False)

                ' Rows with teacher 0 are ignored. A teacher missing from listaProfessores keeps
                ' an empty number and name, so they are listed with an empty name.
                If IDProfessorOferta <> 0 Then
                    Dim Professor = listaProfessores.Find(Function(x) x.Pk_Professor = IDProfessorOferta)
                    If Not Professor Is Nothing Then
                        matrOferta = Professor.NumeroContribuinte
                        Nome = Professor.Nome
                    End If
                    ' Both branches add the same entry. The first catches blank or "0" numbers,
                    ' the second catches numbers that are too long or fail ValidaNIF.
                    If Trim(matrOferta) = "" Or matrOferta = "0" Then
                        listadocentes.Add(New DTOProfessores(Nome & If(isAtivo, "", " (docente inativo na(s) turma(s))"), "ENSINO BÁSICO", "", "", 0, IDProfessorOferta, "", "0", False, 0, False, 0, ""))
                    ElseIf matrOferta.Length > 9 OrElse Not UtilService.ValidaNIF(matrOferta) Then
                        listadocentes.Add(New DTOProfessores(Nome & If(isAtivo, "", " (docente inativo na(s) turma(s))"), "ENSINO BÁSICO", "", "", 0, IDProfessorOferta, "", "0", False, 0, False, 0, ""))
                    End If
                End If
            Next
        End If


        ' Entries appear in query order, and the same teacher may appear more than once, as
        ' described above.
        Return listadocentes

    End Function

End Class
End Namespace
