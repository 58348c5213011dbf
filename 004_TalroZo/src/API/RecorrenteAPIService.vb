Imports InovarRecorrenteDAL.DAL
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.API.Models

''' <summary>
''' What the apps and the API ask of the recurrent-education track, over the recurrent database's records
''' (InovarRecorrenteDAL) and lib/RecorrenteService's services, in the app models the regular and vocational
''' services give (TurmaSimples, EventoAgenda, DTOAlunoFaltas, DTOAlunosDaDisciplinaDoProfessor).
''' </summary>
Public Class RecorrenteAPIService

    ' Absence types of the recurrent track: 1 unjustified, 2 material, 3 disciplinary, 4 justified,
    ' 5 punctuality (as RecorrenteService.ProfessorService reads them).
    Private Shared ReadOnly TiposFalta As Integer() = {1, 2, 3, 4, 5}

#Region "Turmas"
    ''' <summary>
    ''' The classes of the school year that the teacher directs or teaches on an active shift, named
    ''' "year - class" ("Rec- " before it with prefixoNomeTurma), as the vocational list names them.
    ''' </summary>
    Public Function DaListaTurmasDoProfessorActivoOuDT(ByVal pkProfessor As Integer, ByVal anoLectivo As Integer, ByVal prefixoNomeTurma As Boolean) As List(Of TurmaSimples)
        ' Selects the classes of the year whose director is the teacher, whether or not the
        ' teacher holds a shift there.
        Dim dtDirigidas As DataTable = DB.Select(Turma.Pk_TurmaColumn).From(Turma.Schema) _
            .Where(Turma.AnoLectivoColumn).IsEqualTo(anoLectivo) _
            .And(Turma.Fk_ProfessorDirectorTurmaColumn).IsEqualTo(pkProfessor) _
            .ExecuteDataSet().Tables(0)
        ' Selects the classes where the teacher holds an active shift in the year; a class with
        ' several such shifts comes once per shift.
        Dim dtLeccionadas As DataTable = DB.Select(OfertaCurricular.Fk_TurmaColumn).From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(pkProfessor) _
            .And(ProfessorTurno.ActivoColumn).IsEqualTo(True) _
            .And(Turma.AnoLectivoColumn).IsEqualTo(anoLectivo) _
            .ExecuteDataSet().Tables(0)

        ' The list may repeat a class, for example one the teacher both directs and teaches;
        ' GetNomesTurmas drops the repeats and the zeros.
        Dim ids As New List(Of Integer)
        For Each r As DataRow In dtDirigidas.Rows
            ids.Add(r.Try(Turma.Columns.Pk_Turma, 0))
        Next
        For Each r As DataRow In dtLeccionadas.Rows
            ids.Add(r.Try(OfertaCurricular.Columns.Fk_Turma, 0))
        Next

        Dim lista As New List(Of TurmaSimples)
        For Each t As TurmaSimples In GetNomesTurmas(ids).Values
            ' IsDT is set from the class's own director, so a directed class the teacher also
            ' teaches is still marked.
            t.IsDT = t.IdDiretorTurma = pkProfessor
            ' The prefix goes on the finished "year - class" name, so "X - A" becomes "Rec- X -
            ' A".
            If prefixoNomeTurma Then t.Nome = "Rec- " & t.Nome
            lista.Add(t)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' The recurrent classes by key, each named "year - class" with its director's name and e-mail;
    ''' keys with no class get no entry.
    ''' </summary>
    Public Shared Function GetNomesTurmas(ByVal pksTurma As IEnumerable(Of Integer)) As Dictionary(Of Integer, TurmaSimples)
        Dim dic As New Dictionary(Of Integer, TurmaSimples)
        If pksTurma Is Nothing Then Return dic
        ' Zeros and repeated keys are dropped before querying, so a list of only zeros returns the
        ' empty dictionary without touching the database.
        Dim ids As List(Of Integer) = pksTurma.Where(Function(x) x <> 0).Distinct().ToList()
        If ids.Count = 0 Then Return dic

        ' The left join keeps a class whose year is missing from NomeAnoEscolar. Its NomeAno is
        ' then empty and its Nome reads " - A".
        Dim dt As DataTable = DB.Select(Turma.Pk_TurmaColumn, Turma.DesignacaoColumn, Turma.Fk_AnoColumn, Turma.AnoLectivoColumn,
                                        Turma.Fk_ProfessorDirectorTurmaColumn, NomeAnoEscolar.DesignacaoColumn) _
            .From(Turma.Schema) _
            .LeftOuterJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
            .Where(Turma.Pk_TurmaColumn).In(ids) _
            .ExecuteDataSet().Tables(0)

        ' One query reads the directors of all the classes from the identity database; classes
        ' with no director (0) add nothing to it.
        Dim idsDT As List(Of Integer) = (From r As DataRow In dt.Rows Select r.Try(Turma.Columns.Fk_ProfessorDirectorTurma, 0)).Where(Function(x) x <> 0).Distinct().ToList()
        Dim directores As New List(Of InovarDal.DALIDENT.Professor)
        If idsDT.Count > 0 Then directores = New InovarDal.DALIDENT.ProfessorCollection().Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor, SubSonic.Comparison.In, idsDT).Load.GetList()

        For Each r As DataRow In dt.Rows
            Dim t As New TurmaSimples
            t.Id = r.Try(Turma.Columns.Pk_Turma, 0)
            t.Turma = r.Try(Of String)(Turma.Columns.Designacao, "")
            t.IdAno = r.Try(Turma.Columns.Fk_Ano, 0)
            t.NomeAno = r.Try(Of String)(NomeAnoEscolar.Columns.Designacao, "")
            t.Nome = t.NomeAno & " - " & t.Turma
            t.AnoLetivo = r.Try(Turma.Columns.AnoLectivo, 0)
            t.IdDiretorTurma = r.Try(Turma.Columns.Fk_ProfessorDirectorTurma, 0)
            Dim pkDT As Integer = t.IdDiretorTurma
            ' A director missing from that result leaves NomeDT and EmailDT at the TurmaSimples
            ' defaults.
            Dim dtProf As InovarDal.DALIDENT.Professor = directores.Find(Function(x) x.Pk_Professor = pkDT)
            If dtProf IsNot Nothing Then
                t.NomeDT = dtProf.Nome
                t.EmailDT = dtProf.Email
            End If
            t.Aplicacao = AppItem.Recorrente
            dic(t.Id) = t
        Next
        Return dic
    End Function
#End Region

#Region "Agenda"
    ''' <summary>
    ''' The teacher's or the class's agenda entries between the two days (both included), ordered by
    ''' subject, as AgendaRegularService gives the regular ones; with comNomeTurma the class name goes
    ''' before the description.
    ''' </summary>
    Public Shared Function GetAgenda(ByVal inicio As Date, ByVal termo As Date, ByVal idProf As Integer?, ByVal idTurma As Integer?, ByVal comNomeTurma As Boolean) As List(Of EventoAgenda)
        Dim eventos As New List(Of EventoAgenda)
        ' The table is checked before each read, so a recurrent database that lacks it returns an
        ' empty list instead of an error for a missing table.
        GaranteTabelaAgenda()

        ' Both bounds are passed as dates without time, and BETWEEN includes both ends.
        Dim consulta As String = "SELECT PK_ProfessorAgenda, FK_Professor, FK_Disciplina, FK_Turma, Data, HoraInicio, HoraTermo, Descricao, CreatedOn " &
                            "FROM dbo.P_ProfessorAgenda WHERE Data BETWEEN @inicio AND @termo"
        Dim pars As New List(Of System.Data.SqlClient.SqlParameter) From {SQL.Parameter("inicio", inicio.Date), SQL.Parameter("termo", termo.Date)}
        ' Each filter is optional; with neither, every entry in the range comes back, whatever its
        ' teacher or class.
        If idProf.HasValue Then
            consulta &= " AND FK_Professor = @idProf"
            pars.Add(SQL.Parameter("idProf", idProf.Value))
        End If
        If idTurma.HasValue Then
            consulta &= " AND FK_Turma = @idTurma"
            pars.Add(SQL.Parameter("idTurma", idTurma.Value))
        End If
        Dim dt As DataTable = SQL.Q(BdItem.Recorrente, consulta, pars.ToArray())
        If dt.Rows.Count = 0 Then Return eventos

        ' One call fetches the subject names for all rows; a subject it does not name gets an
        ' empty Disciplina.
        Dim disciplinas As Dictionary(Of Integer, String) = API.Recorrente.RecorrenteDisciplinasService.GetNomesDisciplinas(From r As DataRow In dt.Rows Select r.Try("FK_Disciplina", 0))
        Dim turmas As New Dictionary(Of Integer, TurmaSimples)
        ' Class names are loaded only when they will be shown.
        If comNomeTurma Then turmas = GetNomesTurmas(From r As DataRow In dt.Rows Select r.Try("FK_Turma", 0))

        For Each r As DataRow In dt.Rows
            Dim e As New EventoAgenda
            e.Id = r.Try("PK_ProfessorAgenda", 0)
            e.IdTurma = r.Try("FK_Turma", 0)
            e.IdProfessor = r.Try("FK_Professor", 0)
            e.IdDisciplina = r.Try("FK_Disciplina", 0)
            e.Disciplina = If(disciplinas.ContainsKey(e.IdDisciplina), disciplinas(e.IdDisciplina), "")
            e.Descricao = r.Try(Of String)("Descricao", "")
            ' A missing CreatedOn reads as now, and a missing Data reads as today.
            e.CreatedOn = r.Try(Of DateTime)("CreatedOn", Now)
            Dim dia As Date = r.Try(Of Date)("Data", Now).Date
            ' Missing start or end times default to "00:00", which puts the event at the start of
            ' its day.
            e.Inicio = dia.AddTime(r.Try(Of String)("HoraInicio", "00:00"))
            e.Fim = dia.AddTime(r.Try(Of String)("HoraTermo", "00:00"))
            If comNomeTurma Then
                Dim nomeTurma As String = If(turmas.ContainsKey(e.IdTurma), turmas(e.IdTurma).Nome, "")
                ' For a class named "X - A" and the description "Test", the text becomes "X - A -
                ' Test"; an unknown class gives " - Test".
                e.Descricao = nomeTurma & " - " & e.Descricao
            End If
            ' Info is copied after the prefix is added, so it carries the class name too.
            e.Info = e.Descricao
            eventos.Add(e)
        Next
        ' Sorts by subject name only. OrderBy is stable, so entries of one subject keep the
        ' query's order.
        Return eventos.OrderBy(Function(x) x.Disciplina).ToList()
    End Function

    ' The recurrent database keeps no agenda record: its entries go in a table named after the regular
    ' track's P_ProfessorAgenda, with its columns, created when missing (as Utils.CheckTabelaLoginAunoExiste does).
    Private Shared Sub GaranteTabelaAgenda()
        ' The OBJECT_ID check makes this do nothing once the table exists, and an existing table
        ' is never altered, whatever columns it has.
        SQL.X(BdItem.Recorrente,
              "IF OBJECT_ID(N'dbo.P_ProfessorAgenda', N'U') IS NULL " &
              "CREATE TABLE dbo.P_ProfessorAgenda (PK_ProfessorAgenda INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
              "FK_Professor INT NULL, FK_Disciplina INT NULL, FK_Turma INT NULL, Data DATETIME NULL, HoraInicio NVARCHAR(5) NULL, " &
              "HoraTermo NVARCHAR(5) NULL, Descricao NVARCHAR(MAX) NULL, BloqueiaDia BIT NULL, CreatedOn DATETIME NULL DEFAULT GETDATE())",
              SQL.EmptyParam)
    End Sub
#End Region

#Region "Alunos"
    ''' <summary>
    ''' The students on the teacher's active shifts of the class, one per enrolment line, in class order.
    ''' Lines of students who do not attend ("NF") come only with incluiNaoFrequentam. With
    ''' preenchePercentagemFaltas each gets its absences and their share of the subject's limit.
    ''' </summary>
    Public Shared Function GetAlunosTurmaProfessor(ByVal idEscola As Integer, ByVal incluiNaoFrequentam As Boolean, ByVal idProfessor As Integer, ByVal idTurma As Integer, ByVal preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        ' Works as the vocational version does, but over the recurrent database's tables, and tags
        ' each entry AppItem.Recorrente.
        Dim lista As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
        ' Rows start from the teacher's active shifts in the class, so each row is one enrolment
        ' line on one of those shifts, and a student on two of them appears twice. Lines with no
        ' situation survive the left join with an empty abbreviation.
        Dim q As SqlQuery = DB.Select(Matricula.NumeroOrdemTurmaColumn, Matricula.Fk_AlunoColumn, Matricula.Pk_MatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn,
                                      LinhaMatricula.Fk_SituacaoMatriculaColumn, SituacaoMatricula.AbreviaturaColumn, Turma.Fk_AnoColumn, OfertaCurricular.NumMaximoFaltasColumn) _
            .From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .LeftOuterJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
            .Where(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
            .And(ProfessorTurno.ActivoColumn).IsEqualTo(True) _
            .And(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma)
        ' The class order number sorts the rows here, and every later step keeps this order.
        Dim dt As DataTable = q.OrderAsc(Matricula.NumeroOrdemTurmaColumn.QualifiedName).ExecuteDataSet().Tables(0)

        Dim linhas As New List(Of DataRow)
        For Each r As DataRow In dt.Rows
            ' The NF filter runs before any lookup, so excluded lines trigger no identity or
            ' absence query.
            If Not incluiNaoFrequentam AndAlso r.Try(Of String)(SituacaoMatricula.Columns.Abreviatura, "") = "NF" Then Continue For
            linhas.Add(r)
        Next
        ' Returning early also keeps the IN lists below from being empty.
        If linhas.Count = 0 Then Return lista

        Dim idsAlunos As List(Of Integer) = linhas.Select(Function(r) r.Try(Matricula.Columns.Fk_Aluno, 0)).Distinct().ToList()
        ' Identity records are read once for all distinct students and keyed by their key, which
        ' matches Matricula.Fk_Aluno.
        Dim alunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = New InovarDal.DALIDENT.IdentAlunoCollection().Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, idsAlunos).Load.GetList().ToDictionary(Function(a) a.Pk_IdentAluno)

        Dim faltasPorLinha As New Dictionary(Of Integer, Integer)
        If preenchePercentagemFaltas Then faltasPorLinha = ContaFaltasPorLinha(linhas.Select(Function(r) r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)).Distinct().ToList())

        For Each r As DataRow In linhas
            Dim idAluno As Integer = r.Try(Matricula.Columns.Fk_Aluno, 0)
            Dim idLinha As Integer = r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
            Dim nome As String = ""
            Dim processo As Integer = 0
            Dim idade As Integer = 0
            ' Without an identity record the student keeps an empty name, process 0 and age 0;
            ' without a birth date, age 0.
            If alunos.ContainsKey(idAluno) Then
                nome = alunos(idAluno).Nome
                processo = alunos(idAluno).NumeroProcesso
                If alunos(idAluno).NascimentoHasValue Then idade = CalculaIdade(alunos(idAluno).Nascimento)
            End If
            Dim total As Integer = If(faltasPorLinha.ContainsKey(idLinha), faltasPorLinha(idLinha), 0)
            ' Worked case: 4 absences on a limit of 12 give 4 × 100 / 12 = 33.33, and 15 on 12
            ' give 125, since nothing caps the share at 100.
            Dim limite As Integer = r.Try(OfertaCurricular.Columns.NumMaximoFaltas, 0)
            ' The share is of the subject offer's absence limit (NumMaximoFaltas); no limit gives 0.
            Dim percentagem As Double = If(limite > 0, Math.Round(total * 100.0 / limite, 2), 0)
            ' The DTO constructor takes its arguments by position, so their order must follow it,
            ' with the total absences second to last and the track tag last.
            lista.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(r.Try(Matricula.Columns.NumeroOrdemTurma, 0), idAluno, nome, idade,
                                                                             r.Try(Of String)(SituacaoMatricula.Columns.Abreviatura, ""), processo,
                                                                             r.Try(Matricula.Columns.Pk_Matricula, 0), idLinha, idTurma, r.Try(Turma.Columns.Fk_Ano, 0),
                                                                             percentagem, r.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0), total, AppItem.Recorrente))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Counts whole years: the year difference, minus one if this year's birthday has not come yet.
    ''' Someone born in November and checked in May twenty years later gets 19. A future birth date
    ''' ends at 0.
    ''' </summary>
    Private Shared Function CalculaIdade(ByVal nascimento As Date) As Integer
        Dim anos As Integer = Date.Today.Year - nascimento.Year
        If nascimento.Date > Date.Today.AddYears(-anos) Then anos -= 1
        Return Math.Max(anos, 0)
    End Function

    ''' <summary>The number of absences (one per lesson time and type) recorded on each enrolment line.</summary>
    Private Shared Function ContaFaltasPorLinha(ByVal idsLinhas As List(Of Integer)) As Dictionary(Of Integer, Integer)
        ' Counts the TempoTipoFaltum rows over every day of each line. The inner join leaves out
        ' lines with none, which callers read as 0.
        Dim dic As New Dictionary(Of Integer, Integer)
        If idsLinhas.Count = 0 Then Return dic
        Dim dt As DataTable = DB.Select(New Aggregate(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy),
                                        New Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "Total", AggregateFunction.Count)) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).In(idsLinhas) _
            .ExecuteDataSet().Tables(0)
        For Each r As DataRow In dt.Rows
            dic(r.Try("IDLinhaMatricula", 0)) = r.Try("Total", 0)
        Next
        Return dic
    End Function

    ''' <summary>
    ''' The students of the class who are over an absence limit, each with the subjects where they are:
    ''' unjustified absences net of those recovered above the offer's NumMaxFaltInjustificadas, or all
    ''' absences net of those recovered above its NumMaximoFaltas (a limit of 0 is no limit). Absences
    ''' are counted up to the end of the third term.
    ''' </summary>
    Public Shared Function GetAlunosParaLimiteFaltas(ByVal idEscola As Integer, ByVal idTurma As Integer, ByVal TotalFaltasPorAnoLectivo As Boolean, ByVal inicio1p As Date, ByVal fim3p As Date) As List(Of RecorrenteService.DALDTOs.DTOAlunoDisciplinasLimiteFaltas)
        Dim lista As New List(Of RecorrenteService.DALDTOs.DTOAlunoDisciplinasLimiteFaltas)
        ' Grouping by enrolment and student gives one row per enrolment that has any line in the
        ' class, however many subjects it covers.
        Dim dt As DataTable = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy),
                                        New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy)) _
            .From(LinhaMatricula.Schema) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma) _
            .ExecuteDataSet().Tables(0)
        ' A class with no enrolment lines returns the empty list before the class record is read.
        If dt.Rows.Count = 0 Then Return lista

        ' The school year comes from the class record itself.
        Dim ano As Integer = New Turma(idTurma).AnoLectivo
        Dim faltasService As New RecorrenteService.Services.FaltasService()
        ' Absences are counted up to today, or up to the end of the third term once that has
        ' passed.
        Dim dia As Date = If(fim3p < Date.Today, fim3p, Date.Today)
        For Each r As DataRow In dt.Rows
            Dim idAluno As Integer = r.Try("IDAluno", 0)
            Dim disciplinas As New List(Of Integer)
            ' Each record carries a subject (IDDisciplina), its counts and its limits FaltaMi and
            ' FaltaMx; TotalFaltasPorAnoLectivo is only passed on.
            For Each f In faltasService.PreencheFaltasAlunoTurma(dia, idAluno, r.Try("IDMatricula", 0), idTurma, ano, TotalFaltasPorAnoLectivo)
                ' Recovered absences are subtracted and the result is floored at 0: 10 unjustified
                ' with 3 recovered count 7.
                Dim injustificadas As Integer = Math.Max(f.FaltaI - f.Faltas_RecuperaI, 0)
                ' The total adds unjustified, justified, material and disciplinary absences and
                ' subtracts the recovered unjustified and justified ones; punctuality absences do
                ' not count here. With I 7, J 4, M 1, D 0 and 3 recovered of I, the total is 9.
                Dim todas As Integer = Math.Max(f.FaltaI + f.FaltaJ + f.FaltaM + f.FaltaD - f.Faltas_RecuperaI - f.Faltas_RecuperaJ, 0)
                ' A limit of 0 disables its check. With FaltaMi 6 and 7 net unjustified absences,
                ' the subject is listed even if FaltaMx is not passed.
                If (f.FaltaMi > 0 AndAlso injustificadas > f.FaltaMi) OrElse (f.FaltaMx > 0 AndAlso todas > f.FaltaMx) Then
                    ' A subject is listed once per student even if several records name it.
                    If Not disciplinas.Contains(f.IDDisciplina) Then disciplinas.Add(f.IDDisciplina)
                End If
            Next
            ' Students with no subject over a limit are left out.
            If disciplinas.Count > 0 Then lista.Add(New RecorrenteService.DALDTOs.DTOAlunoDisciplinasLimiteFaltas(idAluno, disciplinas))
        Next
        Return lista
    End Function
#End Region

#Region "Sumários e faltas"
    ''' <summary>
    ''' Those of the summaries that have a document attached (DocumentosSumariosRecorrente of the images
    ''' database).
    ''' </summary>
    Public Shared Function DaListaSumariosComAnexos(ByVal idsSumarios As List(Of Integer)) As List(Of Integer)
        Dim lista As New List(Of Integer)
        ' A null or empty list returns the empty list without querying the images database.
        If idsSumarios Is Nothing OrElse idsSumarios.Count = 0 Then Return lista
        ' Repeated keys are removed before the IN list is built.
        Dim dt As DataTable = InovarDal.DALIMAGENS.DB.Select(InovarDal.DALIMAGENS.DocumentosSumariosRecorrente.Fk_SumarioColumn) _
            .From(InovarDal.DALIMAGENS.DocumentosSumariosRecorrente.Schema) _
            .Where(InovarDal.DALIMAGENS.DocumentosSumariosRecorrente.Fk_SumarioColumn).In(idsSumarios.Distinct().ToList()) _
            .ExecuteDataSet().Tables(0)
        For Each r As DataRow In dt.Rows
            Dim id As Integer = r.Try(InovarDal.DALIMAGENS.DocumentosSumariosRecorrente.Columns.Fk_Sumario, 0)
            ' A summary with several documents still appears once, and only keys found in the
            ' table are returned.
            If Not lista.Contains(id) Then lista.Add(id)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Whether the absences of the summary may be marked. An administrator may always; a teacher needs
    ''' the school's IP range when the configuration uses it, an active shift of the subject in the
    ''' class (or the summary as its author), and a summary day not in the future nor older than the
    ''' configured maximum days (0 is no limit).
    ''' </summary>
    Public Shared Function PodeMarcarFaltas(ByVal idSumario As Integer, ByVal idProfessor As Integer, ByVal idTurma As Integer, ByVal idDisciplina As Integer, ByVal idOfertaTurno As Integer,
                                            ByVal dataSumario As Date, ByVal isAdmin As Boolean, ByVal isProfessor As Boolean, ByVal idEscola As Integer, ByVal anoLetivo As Integer,
                                            ByVal NumeroMaximoDiasParaFazerSumario As Integer, ByVal UsarGamaIPs As Boolean, ByVal ip As String) As Boolean
        ' Administrators skip every check, including the IP range and the dates.
        If isAdmin Then Return True
        ' Anyone who is neither administrator nor teacher is refused before any lookup.
        If Not isProfessor Then Return False
        ' The IP check comes before any database read of the summary or the shifts.
        If UsarGamaIPs AndAlso Not New GLOBAL_.GamaIPService().VerificaIPDentroDaGamaPrevista(idEscola, ip) Then Return False

        Dim sumario As New ProfessorSumario(idSumario)
        Dim temTurno As Boolean
        ' A summary that is not found (IsNew) or belongs to another teacher falls back to the
        ' shift check.
        If Not sumario.IsNew AndAlso sumario.Fk_Professor = idProfessor Then
            temTurno = True
        Else
            Dim q As SqlQuery = DB.Select(ProfessorTurno.Pk_ProfessorTurnoColumn).From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
                .And(ProfessorTurno.ActivoColumn).IsEqualTo(True) _
                .And(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma) _
                .And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(idDisciplina)
            ' With idOfertaTurno 0, any active shift of the subject in the class is enough.
            If idOfertaTurno <> 0 Then q.And(OfertaTurno.Pk_OfertaTurnoColumn).IsEqualTo(idOfertaTurno)
            temTurno = q.ExecuteDataSet().Tables(0).Rows.Count > 0
        End If
        If Not temTurno Then Return False

        ' Time of day is ignored: a summary dated today passes, and one dated tomorrow does not.
        If dataSumario.Date > Date.Today Then Return False
        ' With a maximum of 7, a summary 7 days old passes and one 8 days old is refused; a
        ' maximum of 0 skips the check.
        If NumeroMaximoDiasParaFazerSumario > 0 AndAlso (Date.Today - dataSumario.Date).TotalDays > NumeroMaximoDiasParaFazerSumario Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The students of the summary (its teacher, class, subject and shift, lines not "NF") with the
    ''' absences recorded on its day and lesson time, as RecorrenteService.ProfessorService lists them,
    ''' ordered by process number or by class number as NumeroNaPautaProcesso says.
    ''' </summary>
    Public Shared Function GetFaltas(ByVal idSumario As Integer, ByVal idOfertaTurno As Integer, ByVal idProfessor As Integer, ByVal idTurma As Integer, ByVal idDisciplina As Integer,
                                     ByVal idModulo As Integer, ByVal idTempo As Integer, ByVal dataSumario As Date, ByVal aulasConjuntas As String,
                                     ByVal ofertasTurnos As List(Of Tuple(Of Integer, Integer)), ByVal NumeroNaPautaProcesso As Boolean, ByVal idPeriodoAtivo As Integer) As List(Of DALDTOs.DTOAlunoFaltas)
        Dim lista As New List(Of DALDTOs.DTOAlunoFaltas)
        ' The students, their lines and the absences already marked come from RecorrenteService's
        ' ProfessorService for the summary and the active term.
        Dim alunos As List(Of BriteRix.DALDTOs.DTOFaltasAlunoParaSumario) = New RecorrenteService.Services.ProfessorService().DaListaAlunosParaFaltasSumario(idSumario, idPeriodoAtivo)
        ' The lesson time gives every entry its start and end hours.
        Dim tempo As New AnoLectivoTempoLectivo(idTempo)

        For Each a In alunos
            Dim f As New DALDTOs.DTOAlunoFaltas()
            f.FK_Aluno = a.FK_Aluno
            f.Processo = a.Numero_Processo
            f.Nome = a.Nome_Aluno
            ' IdFalta, and the key of each DTOFalta below, hold the day's absence row
            ' (PK_LinhaMatriculaFalta), not a period row; SaveFaltasBySumario matches by type, not
            ' by these keys.
            f.IdFalta = a.PK_LinhaMatriculaFalta
            ' With NumeroNaPautaProcesso the list sorts by process number; otherwise it sorts by
            ' the student's number in the class.
            f.Ordem = If(NumeroNaPautaProcesso, a.Numero_Processo, a.Numero_Ordem)
            f.FK_LinhaMatricula = a.FK_LinhaMatricula
            f.FK_Disciplina = idDisciplina
            f.FK_Turma = idTurma
            f.pk_turma = idTurma
            f.FK_OfertaTurno = idOfertaTurno
            f.FK_Sumario = idSumario
            f.FK_TempoLetivo = idTempo
            f.Data = dataSumario.Date
            f.HoraInicio = tempo.HoraInicio
            f.HoraTermo = tempo.HoraTermo
            f.Modalidade = ModalidadeDeEnsino.Recorrente
            f.IsEnabled = True
            ' Positions must match TiposFalta: index 0 is type 1, index 2 is type 3, and so on. A
            ' flag of 1 marks that type, so Falta_Disciplinar = 1 adds type 3.
            Dim marcadas As Integer() = {a.Falta_Injustificada, a.Falta_Material, a.Falta_Disciplinar, a.Falta_Justificada, a.Falta_Pontualidade}
            For i As Integer = 0 To TiposFalta.Length - 1
                If marcadas(i) = 1 Then f.Faltas.Add(New DALDTOs.DTOAlunoFaltasBase.DTOFalta With {.PK_MatriculaFalta = a.PK_LinhaMatriculaFalta, .FK_TipoFalta = TiposFalta(i)})
            Next
            lista.Add(f)
        Next
        Return lista.OrderBy(Function(x) x.Ordem).ToList()
    End Function

    ''' <summary>
    ''' Records the summary's absences on its day and lesson time: per student line, the types not marked
    ''' for deletion are kept or added and the others removed; a day left with no absence loses its row.
    ''' Every entry must belong to the summary of the first (FK_Sumario).
    ''' </summary>
    Public Shared Function SaveFaltasBySumario(ByVal faltas As List(Of DALDTOs.DTOAlunoFaltas), ByVal user As String, ByVal programa As String) As Boolean
        If faltas Is Nothing OrElse faltas.Count = 0 Then Return True
        ' The day and lesson time come from the stored summary of the first entry, not from the
        ' entries' own Data or FK_TempoLetivo.
        Dim sumario As New ProfessorSumario(faltas.First.FK_Sumario)
        ' An unknown summary returns False with nothing written.
        If sumario.IsNew Then Return False
        Dim dia As Date = sumario.DataSumario.Date
        ' The lesson's Tempo number is what the period rows store, and it is what the steps below
        ' compare against.
        Dim tempo As Integer = New AnoLectivoTempoLectivo(sumario.Fk_TempoLectivo).Tempo

        ' All writes share one transaction. An exception before Complete rolls every change back
        ' and reaches the caller, since nothing here catches it.
        Using ts As New System.Transactions.TransactionScope()
            For Each aluno In faltas
                If aluno.FK_LinhaMatricula = 0 Then Continue For
                ' The types to keep are those not marked to delete, each counted once; an empty
                ' list means this lesson time is cleared.
                Dim manter As List(Of Integer) = aluno.Faltas.Where(Function(x) Not x.ParaApagar).Select(Function(x) x.FK_TipoFalta).Distinct().ToList()

                ' DataFalta is matched exactly against the summary's day at midnight, which is how
                ' the rows created below store it.
                Dim dtDia As DataTable = DB.Select(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).From(LinhaMatriculaFaltum.Schema) _
                    .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).IsEqualTo(aluno.FK_LinhaMatricula) _
                    .And(LinhaMatriculaFaltum.DataFaltaColumn).IsEqualTo(dia) _
                    .ExecuteDataSet().Tables(0)
                Dim idLinhaFalta As Integer = 0
                If dtDia.Rows.Count > 0 Then idLinhaFalta = dtDia.Rows(0).Try(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, 0)
                If idLinhaFalta = 0 Then
                    ' With nothing to keep and no day row there is nothing to remove, so no empty
                    ' day row is created.
                    If manter.Count = 0 Then Continue For
                    Dim linhaFalta As New LinhaMatriculaFaltum()
                    linhaFalta.Fk_LinhaMatricula = aluno.FK_LinhaMatricula
                    linhaFalta.DataFalta = dia
                    linhaFalta.Save(user)
                    idLinhaFalta = linhaFalta.Pk_LinhaMatriculaFalta
                End If

                ' (key, lesson time, type) of the absences already recorded that day.
                Dim existentes As New List(Of Tuple(Of Integer, Integer, Integer))
                ' All period rows of the day are read, from every lesson time, so the last step
                ' can tell whether other times still hold absences.
                For Each r As DataRow In DB.Select(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, TempoTipoFaltum.TempoColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                        .From(TempoTipoFaltum.Schema).Where(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn).IsEqualTo(idLinhaFalta) _
                        .ExecuteDataSet().Tables(0).Rows
                    existentes.Add(Tuple.Create(r.Try(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, 0), r.Try(TempoTipoFaltum.Columns.Tempo, 0), r.Try(TempoTipoFaltum.Columns.Fk_TipoFalta, 0)))
                Next
                ' Only rows of this lesson time are deleted; absences at other times on the same
                ' day are left alone.
                For Each t In existentes.Where(Function(x) x.Item2 = tempo AndAlso Not manter.Contains(x.Item3))
                    TempoTipoFaltum.Delete(t.Item1)
                Next
                For Each tipo In manter
                    Dim tipoFalta As Integer = tipo
                    ' A type already stored at this time is not added again, so saving the same
                    ' list twice changes nothing.
                    If existentes.Any(Function(x) x.Item2 = tempo AndAlso x.Item3 = tipoFalta) Then Continue For
                    Dim novo As New TempoTipoFaltum()
                    novo.Fk_LinhaMatriculaFalta = idLinhaFalta
                    novo.Fk_TipoFalta = tipoFalta
                    novo.Tempo = tempo
                    novo.Save(user)
                Next
                ' The day row goes only when nothing is kept at this time and no row exists at
                ' another time: clearing time 2 while time 3 still has an absence keeps the day
                ' row.
                If manter.Count = 0 AndAlso Not existentes.Any(Function(x) x.Item2 <> tempo) Then LinhaMatriculaFaltum.Delete(idLinhaFalta)
            Next
            ' Calling Complete before leaving the Using block is what commits; leaving the scope
            ' without it rolls everything back.
            ts.Complete()
        End Using
        Return True
    End Function
#End Region

End Class
