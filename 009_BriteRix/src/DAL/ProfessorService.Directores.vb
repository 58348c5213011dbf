' Reads and writes data for the class-director ("DT"), course-director ("DC") and FCT/PAP
' orientator roles of the partial ProfessorService class. Most queries are built with the SubSonic
' query builder on DB, and two monthly counts use raw SQL against the same provider's connection.
' Summary records are saved one at a time by GravaSumarioDTurmaDCurso and counted per month and
' class by the two DaTotalSumarios functions. The Verifica functions answer only by whether their
' query returns any row. The list and spreadsheet builders combine several queries into DataTables
' and DTOs, and the list builder carries a list of IDs across its passes so no teacher is added
' twice.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient
Imports System.Web
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports BriteRix.DALPROF
Imports BriteRix.DALGESTREC
Imports BriteRix.DALOFICIOS
Imports BriteRix.utils
Imports BriteRix.DALCURSO

Namespace DAL
Partial Public Class ProfessorService

    ''' <summary>
    ''' Saves each DTO as a separate record, with no surrounding transaction, so a failing Save
    ''' leaves the earlier items of the list already stored.
    ''' </summary>
    Public Sub GravaSumarioDTurmaDCurso(ByVal Lista As List(Of DTOSumarioDTurmaDCurso))
        For Each s As DTOSumarioDTurmaDCurso In Lista
            ' The constructor loads the existing record for that key, so Save updates it. If the
            ' key matches no row, the object stays new and Save inserts it.
            Dim Sum As New SumarioDTurmaDCurso(s.PK_SumarioDTurmaDCurso)
            Sum.Fk_Professor = s.FK_Professor
            Sum.TipoSumario = s.TipoSumario
            Sum.AnoLectivo = s.AnoLectivo
            ' Only the date part is kept, so a value with a time of day is stored as midnight of
            ' that day.
            Sum.DataSumario = s.DataSumario.Date
            Sum.Sumario = s.Sumario
            Sum.Fk_Turma = s.FK_Turma
            Sum.Save()
        Next
    End Sub

    ''' <summary>
    ''' True when the teacher is class director of at least one class of that school year. The
    ''' school is reached through OfertaCurricular, so a class with no OfertaCurricular row is never
    ''' found.
    ''' </summary>
    Public Function VerificaProfessorDirectorTurma(ByVal AnoLectivo As Integer, _
                                               ByVal IDProfessor As Integer, ByVal IDEscola As Integer) As Boolean
        Dim ds As New DataSet()
        ds = DB.Select(Turma.Columns.Fk_ProfessorDirectorTurma).From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(IDProfessor) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .ExecuteDataSet()
        ' The selected column is irrelevant, because only the presence of a row decides the
        ' result.
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same test as VerificaProfessorDirectorTurma, but the filter is on the course-director
    ''' column. It still selects the class-director column, which does no harm because only the row
    ''' count is read.
    ''' </summary>
    Public Function VerificaProfessorDirectorCurso(ByVal AnoLectivo As Integer, _
                                                   ByVal IDProfessor As Integer, ByVal IDEscola As Integer) As Boolean
        Dim ds As New DataSet()
        ds = DB.Select(Turma.Columns.Fk_ProfessorDirectorTurma).From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Turma.Columns.Fk_ProfessorDirectorCurso).IsEqualTo(IDProfessor) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
            .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .ExecuteDataSet()
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' True if the teacher has any ProfessorSumario record for that class and discipline whose
    ''' Fk_OfertaTurno is either 0 or the given shift offer.
    ''' </summary>
    Public Function VerificaProfessorTemSumariosTurmaDisciplina(ByVal FKProfessor As Integer, _
                        ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, _
                        ByVal FKOfertaTurno As Integer) As Boolean
        Dim ds As DataSet
        Dim ListaTi As List(Of Integer)
        ListaTi = New List(Of Integer)
        ' Adding 0 makes records saved with Fk_OfertaTurno 0 match whatever FKOfertaTurno is
        ' passed. Passing 0 gives the list {0, 0}, which matches the same rows.
        ListaTi.Add(0)
        ListaTi.Add(FKOfertaTurno)
        ds = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema) _
            .Where(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(FKProfessor) _
            .And(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
            .And(ProfessorSumario.Columns.Fk_OfertaTurno).In(ListaTi) _
            .ExecuteDataSet()
        If ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the latest start date among the teacher's active assignments (Activo = 1) for that
    ''' class and discipline. With no such assignment it returns today's date, time stripped.
    ''' </summary>
    Public Function DaDataInicioProfessorActivo(ByVal IDProfessor As Integer, _
                                                ByVal IDDisciplina As Integer, _
                                                ByVal IDTurma As Integer) As Date
        Dim ds As New DataSet()
        ' The first aggregate is Inicio under the alias DataInicio, so column 0 of each row is the
        ' start date. Grouping by all six columns removes duplicate rows produced by the joins.
        ds = DB.Select(New Aggregate(ProfessorTurno.InicioColumn, "DataInicio", AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.InicioColumn, AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.ActivoColumn, AggregateFunction.GroupBy), _
                       New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                       New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)) _
                      .From(ProfessorTurno.Schema) _
                      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                      .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                      .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                      .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                      .And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                      .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                      .OrderDesc(ProfessorTurno.Columns.Inicio) _
                      .ExecuteDataSet()
        ' The result is ordered by Inicio descending, so row 0 holds the most recent start. For
        ' example, assignments starting on the 1st and the 15th of a month give the 15th.
        If ds.Tables(0).Rows.Count = 0 Then
            Return Date.Now.Date
        Else
            ' The cell goes through CStr and then UtilService.CDateMinha rather than a direct cast
            ' to Date.
            Return UtilService.CDateMinha(CStr(ds.Tables(0).Rows(0)(0)))
        End If
    End Function

    ''' <summary>
    ''' Same joins, filters and fallback as DaDataInicioProfessorActivo, but returns the latest end
    ''' date (Fim) instead of the latest start.
    ''' </summary>
    Public Function DaDataTermoProfessorActivo(ByVal IDProfessor As Integer, _
                                               ByVal IDDisciplina As Integer, _
                                               ByVal IDTurma As Integer) As Date
        Dim ds As New DataSet()
        ' Column 0 here is Fim, aliased DataFim, and the ordering is by Fim descending, so row 0
        ' carries the latest end date.
        ds = DB.Select(New Aggregate(ProfessorTurno.FimColumn, "DataFim", AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.InicioColumn, AggregateFunction.GroupBy), _
                       New Aggregate(ProfessorTurno.ActivoColumn, AggregateFunction.GroupBy), _
                       New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                       New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)) _
                      .From(ProfessorTurno.Schema) _
                      .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                      .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                      .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                      .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                      .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                      .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                      .And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                      .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                      .OrderDesc(ProfessorTurno.Columns.Fim) _
                      .ExecuteDataSet()
        If ds.Tables(0).Rows.Count = 0 Then
            Return Date.Now.Date
        Else
            Return UtilService.CDateMinha(CStr(ds.Tables(0).Rows(0)(0)))
        End If
    End Function

    ''' <summary>
    ''' Builds a twelve-column string table with one row per teacher of the school year. Personal
    ''' details are taken from the Professor record. Address, postal code and the national/foreign
    ''' flag come from the Pessoal table, and only when either flag argument is True.
    ''' </summary>
    Public Function PreencheInformacaoExcelDadosFormadores(ByVal IDEscola As Integer, _
                                ByVal AnoLectivo As Integer, _
                                 ByVal TemGestRec As Boolean, _
                                  ByVal UsaInovarPessoal As Boolean) As DataTable
        ' Column order matters: the Dt.Rows.Add call below fills the columns by position.
        Dim Dt As New DataTable
        Dt.Columns.Add("Tipo", GetType(System.String))
        Dt.Columns.Add("NIF", GetType(System.String))
        Dt.Columns.Add("BI", GetType(System.String))
        Dt.Columns.Add("Denominação", GetType(System.String))
        Dt.Columns.Add("Morada", GetType(System.String))
        Dt.Columns.Add("Código Postal", GetType(System.String))
        Dt.Columns.Add("País", GetType(System.String))
        Dt.Columns.Add("Telefone", GetType(System.String))
        Dt.Columns.Add("Vínculo", GetType(System.String))
        Dt.Columns.Add("Independente", GetType(System.String))
        Dt.Columns.Add("Num CAP", GetType(System.String))
        Dt.Columns.Add("Data Validade CAP", GetType(System.String))
        Dt.AcceptChanges()
        Dim DtProfessores As DataTable
        ' DaListaProfessoresAnoLectivo must return a column named IDProfessor, which is cast to
        ' Integer to load each Professor.
        DtProfessores = DaListaProfessoresAnoLectivo(AnoLectivo, IDEscola)
        For Each drProf As DataRow In DtProfessores.Rows
            Dim Prof As New Professor(CInt(drProf("IDProfessor")))
            Dim Tipo, Morada, CodPostal, Pais As String
            Tipo = "N - Nacional"
            Morada = ""
            CodPostal = ""
            Pais = ""
            ' When both flags are False, every row keeps the defaults set above: national type and
            ' an empty address and postal code.
            If UsaInovarPessoal OrElse TemGestRec Then
                Dim ds As DataSet
                ' Matches staff whose Cf is LIKE the teacher's tax number and whose Docente is
                ' "S". With several matches, only the first by ascending Nome is used.
                ds = DALGESTREC.DB.Select(DALGESTREC.Pessoal.Columns.Numproc, DALGESTREC.Pessoal.Columns.Nome, DALGESTREC.Pessoal.Columns.Cf, _
                                  DALGESTREC.Pessoal.Columns.Email, DALGESTREC.Pessoal.Columns.Telef, DALGESTREC.Pessoal.Columns.Telemovel, _
                                  DALGESTREC.Pessoal.Columns.Morada, DALGESTREC.Pessoal.Columns.Id_CodPostal, DALGESTREC.Pessoal.Columns.Nacionalidade).From(DALGESTREC.Pessoal.Schema) _
                                 .Where(DALGESTREC.Pessoal.Columns.Cf).Like(Prof.NumeroContribuinte) _
                                 .And(DALGESTREC.Pessoal.Columns.Docente).Like("S") _
                                 .OrderAsc(DALGESTREC.Pessoal.Columns.Nome) _
                                 .ExecuteDataSet()
                ' Each field is copied only when it is not DBNull, so a missing value keeps its
                ' empty default instead of failing in CStr or CInt.
                If ds.Tables(0).Rows.Count <> 0 Then
                    If ds.Tables(0).Rows(0)("Morada") IsNot System.DBNull.Value Then
                        Morada = CStr(ds.Tables(0).Rows(0)("Morada"))
                    End If
                    If ds.Tables(0).Rows(0)("ID_CodPostal") IsNot System.DBNull.Value Then
                        Dim CP As New T_Codigos_Postai(CInt(ds.Tables(0).Rows(0)("ID_CodPostal")))
                        ' The postal code is formatted as Codigo, a hyphen, then CP3. For example,
                        ' Codigo 4000 and CP3 123 give "4000-123".
                        CodPostal = CP.Codigo & "-" & CP.CP3
                    End If
                    If ds.Tables(0).Rows(0)("Nacionalidade") IsNot System.DBNull.Value Then
                        ' Any Nacionalidade other than 1 marks the teacher as "E - Estrangeiro". A
                        ' null value keeps "N - Nacional".
                        If CInt(ds.Tables(0).Rows(0)("Nacionalidade")) <> 1 Then
                            Tipo = "E - Estrangeiro"
                        End If
                    End If
                End If
            End If
            ' Pais is passed as an empty string. The Vínculo and Independente columns get the same
            ' fixed text for every teacher, and both CAP columns are left empty.
            Dt.Rows.Add(Tipo, Prof.NumeroContribuinte, Prof.NumID, Prof.Nome, Morada, CodPostal, Pais, _
                        Prof.Telefone, "2 - Interno Permanente", "Não", "", "")
            Dt.AcceptChanges()
        Next
        Return Dt
    End Function

    ''' <summary>
    ''' Lists, sorted by name, the teachers who have role summaries in the school year. The checks
    ''' run in order: DT summaries as class director, then DC summaries as course director, then FCT
    ''' summaries and PAP summaries as orientators. Lista collects the IDs already added, and each
    ''' later pass excludes them.
    ''' </summary>
    Public Function DaListaProfessores_DT_DC_FCT_PAP(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DTOProfessores)
        Dim Ls As New List(Of DTOProfessores)
        Dim Dr As DataView
        Dim DtProf As List(Of Professor)
        Dim Dt As DataTable
        Dim DtQuery As DataTable
        Dim ds As DataSet
        Dim Lista As List(Of Integer)
        Lista = New List(Of Integer)
        Dt = New DataTable
        Dt.Columns.Add("ID", GetType(System.Int32))
        Dt.Columns.Add("Nome", GetType(System.String))
        Dt.AcceptChanges()
        ' Loads every Professor once, so each ID is resolved with an in-memory Find rather than
        ' one query per row.
        DtProf = (New ProfessorCollection).Load.GetList
        ds = New DataSet
        ' The join links Turma and SumarioDTurmaDCurso only by the teacher. A director of any
        ' class of the year with a DT summary anywhere qualifies.
        ds = DB.Select(New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "IDProfessor", AggregateFunction.GroupBy), _
                              New Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy), _
                               New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                             .InnerJoin(SumarioDTurmaDCurso.Fk_ProfessorColumn, Turma.Fk_ProfessorDirectorTurmaColumn) _
                             .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                             .And(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DT") _
                             .ExecuteDataSet()
        DtQuery = ds.Tables(0)
        For Each drp As DataRow In DtQuery.Rows
            ' Try is given 0 as its second argument when reading the IDProfessor alias.
            Dim IDProfessor As Integer = drp.Try("IDProfessor", 0)
            ' Grouping includes Pk_Turma, so a director of two classes comes back in two rows.
            ' This check adds the teacher once.
            If Lista.Contains(IDProfessor) Then Continue For
            Dim Prof As Professor
            Prof = DtProf.Find(Function(t) t.PK_Professor = IDProfessor)
            Dt.Rows.Add(IDProfessor, Prof.Nome)
            Dt.AcceptChanges()
            Lista.Add(IDProfessor)
        Next
        ' The query is kept as a SqlQuery rather than executed at once, so the NotIn clause can be
        ' appended only when Lista has items.
        Dim QueryDC As SqlQuery = DB.Select(New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, "IDProfessor", AggregateFunction.GroupBy), _
                             New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, AggregateFunction.GroupBy), _
                              New Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy), _
                              New Aggregate(SumarioDTurmaDCurso.TipoSumarioColumn, AggregateFunction.GroupBy)) _
                            .From(Turma.Schema) _
                            .InnerJoin(SumarioDTurmaDCurso.Fk_ProfessorColumn, Turma.Fk_ProfessorDirectorCursoColumn) _
                            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(SumarioDTurmaDCurso.Columns.TipoSumario).IsEqualTo("DC")
        ' The exclusion is added only when Lista is non-empty, since NOT IN needs at least one
        ' value. The Contains check in the loop below still skips duplicates across several
        ' classes.
        If Lista.Count <> 0 Then
            QueryDC = QueryDC.And(Turma.Fk_ProfessorDirectorCursoColumn).NotIn(Lista)
        End If
        ds = QueryDC.ExecuteDataSet()
        DtQuery = ds.Tables(0)
        For Each drp As DataRow In DtQuery.Rows
            Dim IDProfessor As Integer = drp.Try("IDProfessor", 0)
            If Lista.Contains(IDProfessor) Then Continue For
            Dim Prof As Professor
            Prof = DtProf.Find(Function(t) t.PK_Professor = IDProfessor)
            Dt.Rows.Add(IDProfessor, Prof.Nome)
            Dt.AcceptChanges()
            Lista.Add(IDProfessor)
        Next
        ' The FCT query excludes IDs already listed. With an empty Lista it uses a list holding
        ' just 0, so the NOT IN clause always has a value. Lista is read here, after the DC pass
        ' has added to it.
        ds = DB.Select(New Aggregate(MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn, "IDProfessor", AggregateFunction.GroupBy), _
                              New Aggregate(MatriculaAlunoFCT.Fk_ProfessorOrientadorColumn, AggregateFunction.GroupBy), _
                              New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), _
                              New Aggregate(SumarioOrientadorAluno.TipoSumarioColumn, AggregateFunction.GroupBy)) _
                             .From(MatriculaAlunoFCT.Schema) _
                             .InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoFCT.Fk_TurmaColumn) _
                             .InnerJoin(SumarioOrientadorAluno.Fk_MatriculaAlunoFCTColumn, MatriculaAlunoFCT.Pk_MatriculaAlunoFCTColumn) _
                             .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                             .And(SumarioOrientadorAluno.Columns.TipoSumario).IsEqualTo("FCT") _
                             .And(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).NotIn(If(Lista.Count = 0, New Integer() {0}.ToList(), Lista)) _
                             .ExecuteDataSet()
        DtQuery = ds.Tables(0)
        ' No Contains check here. With AnoLectivo and TipoSumario fixed by the filter, grouping
        ' leaves one row per orientator, and earlier IDs are already excluded in SQL.
        For Each drp As DataRow In DtQuery.Rows
            Dim IDProfessor As Integer = drp.Try("IDProfessor", 0)
            Dim Prof As Professor
            Prof = DtProf.Find(Function(t) t.PK_Professor = IDProfessor)
            Dt.Rows.Add(IDProfessor, Prof.Nome)
            Dt.AcceptChanges()
            Lista.Add(IDProfessor)
        Next
        ' Same shape as the FCT pass with "PAP". Its NotIn list also holds the orientators added
        ' by the FCT pass, so a teacher found in both is listed once.
        ds = DB.Select(New Aggregate(MatriculaAlunoPAP.Fk_ProfessorOrientadorColumn, "IDProfessor", AggregateFunction.GroupBy), _
                            New Aggregate(MatriculaAlunoPAP.Fk_ProfessorOrientadorColumn, AggregateFunction.GroupBy), _
                             New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), _
                             New Aggregate(SumarioOrientadorAluno.TipoSumarioColumn, AggregateFunction.GroupBy)) _
                            .From(MatriculaAlunoPAP.Schema) _
                            .InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoPAP.Fk_TurmaColumn) _
                            .InnerJoin(SumarioOrientadorAluno.Fk_MatriculaAlunoFCTColumn, MatriculaAlunoPAP.Pk_MatriculaAlunoPAPColumn) _
                             .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(SumarioOrientadorAluno.Columns.TipoSumario).IsEqualTo("PAP") _
                             .And(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).NotIn(If(Lista.Count = 0, New Integer() {0}.ToList(), Lista)) _
                              .ExecuteDataSet()
        DtQuery = ds.Tables(0)
        For Each drp As DataRow In DtQuery.Rows
            Dim IDProfessor As Integer = drp.Try("IDProfessor", 0)
            Dim Prof As Professor
            Prof = DtProf.Find(Function(t) t.PK_Professor = IDProfessor)
            Dt.Rows.Add(IDProfessor, Prof.Nome)
            Dt.AcceptChanges()
            Lista.Add(IDProfessor)
        Next
        ' Sorting the DataView by Nome gives the final order. The rows themselves stay in the
        ' order the passes added them.
        Dr = Dt.DefaultView
        Dr.Sort = "Nome"
        For Each drV As DataRowView In Dr
            ' Only the name and the ID come from the table. Every other constructor argument is a
            ' fixed blank or default value.
            Ls.Add(New DTOProfessores(CStr(drV("Nome")), "", "", "", 0, CInt(drV("ID")), "", "0", "", "", False))
        Next
        Return Ls
    End Function

    ''' <summary>
    ''' Counts the teacher's DT summary records dated in the given year and month for the given
    ''' class. The SQL is built as a string, with the numeric arguments concatenated directly.
    ''' </summary>
    Public Function DaTotalSumariosDoMesDirectorTurma(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Integer
        Dim Ds As New DataSet
        ' COUNT with no GROUP BY gives one row even when nothing matches, and that row then holds
        ' 0.
        Dim sql As String = "SELECT COUNT(" & SumarioDTurmaDCurso.Columns.Pk_SumarioDTurmaDCurso & ") AS Total "
        sql = sql & "FROM " & Tables.SumarioDTurmaDCurso & " INNER JOIN " & Tables.Turma
        ' The join is on the teacher, so a record counts only while IDProfessor is class director
        ' of IDTurma; the record's own class must be IDTurma too.
        sql = sql & " ON " & Tables.SumarioDTurmaDCurso & "." & SumarioDTurmaDCurso.Columns.Fk_Professor & " = " & Tables.Turma & "." & Turma.Columns.Fk_ProfessorDirectorTurma & " "
        ' The year and month are tested with YEAR and MONTH on DataSumario. For example, Ano 2 and
        ' Mes 3 would match only summaries dated in March of year 2. Pk_Turma limits the joined
        ' class, and Fk_Turma limits the summary's own class.
        sql = sql & "WHERE (YEAR(" & SumarioDTurmaDCurso.Columns.DataSumario & ") = " & Ano & ") AND (MONTH(" & SumarioDTurmaDCurso.Columns.DataSumario & ") = " & Mes & ") AND (" & SumarioDTurmaDCurso.Columns.Fk_Professor _
            & " = " & IDProfessor & ") AND (" & SumarioDTurmaDCurso.Columns.TipoSumario & " = 'DT') AND (" & Turma.Columns.Pk_Turma & " = " & IDTurma & ") AND (" & Tables.SumarioDTurmaDCurso & "." & SumarioDTurmaDCurso.Columns.Fk_Turma & " = " & IDTurma & ") "
        ' Runs through ServicoUtil.GetDataSet on the default connection string of the provider
        ' named SubSonicProvider, rather than through the DB query builder.
        Ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        ' Column 0 is the Total alias. CInt turns the count into the returned Integer.
        If Ds.Tables(0).Rows.Count <> 0 Then
            Return CInt(Ds.Tables(0).Rows(0).Item(0))
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Same monthly count as DaTotalSumariosDoMesDirectorTurma, but for DC summaries, joined
    ''' through the course-director column of Turma.
    ''' </summary>
    Public Function DaTotalSumariosDoMesDirectorCurso(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Integer
        Dim Ds As New DataSet
        Dim sql As String = "SELECT COUNT(" & SumarioDTurmaDCurso.Columns.Pk_SumarioDTurmaDCurso & ") AS Total "
        sql = sql & "FROM " & Tables.SumarioDTurmaDCurso & " INNER JOIN " & Tables.Turma
        ' The join is on the course-director column, so a record counts only while IDProfessor is
        ' course director of IDTurma; the record's own class must be IDTurma too.
        sql = sql & " ON " & Tables.SumarioDTurmaDCurso & "." & SumarioDTurmaDCurso.Columns.Fk_Professor & " = " & Tables.Turma & "." & Turma.Columns.Fk_ProfessorDirectorCurso & " "
        ' The filter differs from the DT version only in the 'DC' literal. Year, month, teacher
        ' and both class conditions work the same way.
        sql = sql & "WHERE (YEAR(" & SumarioDTurmaDCurso.Columns.DataSumario & ") = " & Ano & ") AND (MONTH(" & SumarioDTurmaDCurso.Columns.DataSumario & ") = " & Mes & ") AND (" & SumarioDTurmaDCurso.Columns.Fk_Professor _
            & " = " & IDProfessor & ") AND (" & SumarioDTurmaDCurso.Columns.TipoSumario & " = 'DC') AND (" & Turma.Columns.Pk_Turma & " = " & IDTurma & ") AND (" & Tables.SumarioDTurmaDCurso & "." & SumarioDTurmaDCurso.Columns.Fk_Turma & " = " & IDTurma & ") "
        Ds = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        If Ds.Tables(0).Rows.Count <> 0 Then
            Return CInt(Ds.Tables(0).Rows(0).Item(0))
        Else
            Return 0
        End If
    End Function

End Class
End Namespace
