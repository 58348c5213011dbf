Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Vocacional

    ''' <summary>
    ''' The timeline of a vocational class (EB178/EB178b): for each subject on each shift, and for each of its modules, the
    ''' lesson times the curriculum gives (the modules' distribution for the class's year, CursoService), those given
    ''' (the numbered summaries, SumarioService, one lesson time each), those still missing, and the dates of the first
    ''' and last summary; in hours instead of lesson times when asked (the class's minutes per lesson time).
    ''' </summary>
    Public Class CronogramaService

        ''' <summary>
        ''' One row per subject offering on a shift; dates and counts are already formatted by Data
        ''' and Numero, so an empty date means no dated summary was found.
        ''' </summary>
        Public Class DetalhePorDisciplina
            Public Property DisciplinaId As Integer
            Public Property GrupoOpcaoDisciplinarId As Integer
            Public Property Turno As Integer
            Public Property Disciplina As String
            Public Property Professores As New List(Of String)
            Public Property DataInicio As String
            Public Property DataTermo As String
            Public Property TemposCurriculares As String
            Public Property TemposDados As String
            Public Property TemposFalta As String
        End Class

        ''' <summary>
        ''' One row per module of a subject on a shift, with the same formatted fields; Ordem holds
        ''' the module's code, or its number when it has no code.
        ''' </summary>
        Public Class DetalhePorModulo
            Public Property Ordem As String
            Public Property Modulo As String
            Public Property DataInicio As String
            Public Property DataTermo As String
            Public Property TemposCurriculares As String
            Public Property TemposDados As String
            Public Property TemposFalta As String
        End Class

        ''' <summary>
        ''' Accumulator for one module or a whole subject; Curriculares and Dados are lesson times,
        ''' or hours when emHoras is set, and Inicio/Fim stay Nothing until a dated summary is seen.
        ''' </summary>
        Private Class Contagem
            Public Curriculares As Double
            Public Dados As Double
            Public Inicio As Date?
            Public Fim As Date?
        End Class

        ''' <summary>Every subject of the class, shift by shift.</summary>
        Public Function ListarDisciplinasDaTurma(turmaId As Integer, anoLetivo As Integer, emHoras As Boolean) As List(Of DetalhePorDisciplina)
            ' A disciplinaId of 0 turns the subject filter off, so the option group passed here is
            ' never compared.
            Return ListarDisciplinasDaTurma(turmaId, 0, 0, anoLetivo, emHoras)
        End Function

        ''' <summary>The subject (with its option group) of the class, shift by shift; every subject when disciplinaId is 0. The class is of the school year given.</summary>
        Public Function ListarDisciplinasDaTurma(turmaId As Integer, disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, anoLetivo As Integer, emHoras As Boolean) As List(Of DetalhePorDisciplina)
            ' Loads every shift offering of the class with its curriculum row and subject, then
            ' filters in memory; when a subject is asked for, both subject and option group must
            ' match, with a missing group read as 0; rows come in curriculum order, then shift
            ' number.
            Dim ofertas = DB.Select(OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " Pk_OfertaTurno", OfertaTurno.NumeroColumn.QualifiedName & " Turno",
                                    MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Fk_Disciplina",
                                    MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " Fk_GrupoOpcaoDisciplinar",
                                    MatrizCurricular.OrdemColumn.QualifiedName & " Ordem", Disciplina.NomeExtensoColumn.QualifiedName & " NomeExtenso").
                From(OfertaTurno.Schema).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(turmaId).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                Where(Function(r) disciplinaId <= 0 OrElse (r.Try("Fk_Disciplina", 0) = disciplinaId AndAlso r.Try("Fk_GrupoOpcaoDisciplinar", 0) = grupoOpcaoDisciplinarId)).
                OrderBy(Function(r) r.Try("Ordem", 0)).ThenBy(Function(r) r.Try("Turno", 0)).ToList()

            ' Minutes per lesson time are read once for the class and reused for every module
            ' count below.
            Dim minTempo = New TurmaService().DaMinutosCadaTempoLectivo(turmaId)
            Dim cursos As New CursoService
            Dim res As New List(Of DetalhePorDisciplina)
            For Each r In ofertas
                Dim idDisciplina = r.Try("Fk_Disciplina", 0)
                Dim idGrupo = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim turno = r.Try("Turno", 0)
                Dim total As New Contagem
                ' Sums the module counts of the subject on this shift and keeps the earliest start
                ' and latest end over modules; a module with no dated summary leaves both dates
                ' untouched, e.g. modules spanning 10/01–20/02 and 05/02–30/03 give 10/01 to
                ' 30/03.
                For Each m In cursos.ListarModulosDaMatriz(idDisciplina, turmaId, idGrupo, True)
                    Dim c = ContaModulo(m, turmaId, turno, minTempo, emHoras)
                    total.Curriculares += c.Curriculares
                    total.Dados += c.Dados
                    If c.Inicio.HasValue AndAlso (Not total.Inicio.HasValue OrElse c.Inicio < total.Inicio) Then total.Inicio = c.Inicio
                    If c.Fim.HasValue AndAlso (Not total.Fim.HasValue OrElse c.Fim > total.Fim) Then total.Fim = c.Fim
                Next
                ' Teachers are the distinct keys that signed summaries on this shift offering,
                ' with keys of 0 or less dropped; their names are listed alphabetically.
                Dim idsProfessores = DB.Select("DISTINCT " & ProfessorSumario.Fk_ProfessorColumn.QualifiedName).From(ProfessorSumario.Schema).
                    Where(ProfessorSumario.Fk_OfertaTurnoColumn).IsEqualTo(r.Try("Pk_OfertaTurno", 0)).
                    ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(x) x.Try(0, 0)).Where(Function(x) x > 0).ToList()
                Dim professores = UtilService.DaIdentProfs(idsProfessores)
                ' Missing time is clipped at zero, so 30 curricular and 32 given shows "0", not
                ' "-2".
                res.Add(New DetalhePorDisciplina With {
                    .DisciplinaId = idDisciplina, .GrupoOpcaoDisciplinarId = idGrupo, .Turno = turno,
                    .Disciplina = r.Try("NomeExtenso", ""),
                    .Professores = professores.Values.Select(Function(p) p.Nome).OrderBy(Function(n) n).ToList(),
                    .DataInicio = Data(total.Inicio), .DataTermo = Data(total.Fim),
                    .TemposCurriculares = Numero(total.Curriculares), .TemposDados = Numero(total.Dados),
                    .TemposFalta = Numero(Math.Max(0, total.Curriculares - total.Dados))})
            Next
            Return res
        End Function

        ''' <summary>The modules of the class's subject (those of the class's year) on the shift, in their order.</summary>
        Public Function ListarModulosDaDisciplina(disciplinaId As Integer, grupoOpcaoDisciplinarId As Integer, turno As Integer, turmaId As Integer, emHoras As Boolean) As List(Of DetalhePorModulo)
            Dim minTempo = New TurmaService().DaMinutosCadaTempoLectivo(turmaId)
            Dim res As New List(Of DetalhePorModulo)
            ' Modules are listed by OrdemModulo, then Numero; each is counted with the same shift
            ' and per-lesson minutes as in ListarDisciplinasDaTurma.
            For Each m In New CursoService().ListarModulosDaMatriz(disciplinaId, turmaId, grupoOpcaoDisciplinarId, True).OrderBy(Function(x) x.OrdemModulo).ThenBy(Function(x) x.Numero)
                Dim c = ContaModulo(m, turmaId, turno, minTempo, emHoras)
                res.Add(New DetalhePorModulo With {
                    .Ordem = m.NumeroParaMostrar, .Modulo = m.Descricao,
                    .DataInicio = Data(c.Inicio), .DataTermo = Data(c.Fim),
                    .TemposCurriculares = Numero(c.Curriculares), .TemposDados = Numero(c.Dados),
                    .TemposFalta = Numero(Math.Max(0, c.Curriculares - c.Dados))})
            Next
            Return res
        End Function

        Private Function ContaModulo(m As DTOModulo, turmaId As Integer, turno As Integer, minTempo As Integer, emHoras As Boolean) As Contagem
            ' The module's workload for the class is in hours; in lesson-time mode it is converted
            ' by UtilService.CalculaTempo with the class's minutes per lesson time.
            Dim horas = New CursoService().ListarCargaHorariaDoModuloETurma(m.Pk_MatrizModuloVocacional, turmaId)
            ' Each summary row with a date counts as one lesson time given; rows whose date cannot
            ' be read fall back to Date.MinValue and are dropped before counting.
            Dim sumarios = New SumarioService().ListarDTSumarios(m.Pk_MatrizModuloVocacional, turmaId, turno).Rows.Cast(Of DataRow)().
                Select(Function(r) r.Try(Of Date)(ProfessorSumario.Columns.DataSumario, Date.MinValue)).Where(Function(d) d > Date.MinValue).ToList()
            Dim dados As Double = sumarios.Count
            ' In hours, given time is summaries × minutes / 60, e.g. 12 summaries at 45 minutes
            ' give 9 hours; when the class has no minutes per lesson time, the raw summary count
            ' is kept even in hours mode.
            Return New Contagem With {
                .Curriculares = If(emHoras, horas, UtilService.CalculaTempo(horas, minTempo)),
                .Dados = If(emHoras AndAlso minTempo > 0, dados * minTempo / 60, dados),
                .Inicio = If(sumarios.Count > 0, sumarios.Min(), CType(Nothing, Date?)),
                .Fim = If(sumarios.Count > 0, sumarios.Max(), CType(Nothing, Date?))}
        End Function

        ''' <summary>
        ''' Formats a date as day/month/year, or returns an empty string when there is none.
        ''' </summary>
        Private Shared Function Data(d As Date?) As String
            Return If(d.HasValue, d.Value.ToString("dd/MM/yyyy"), "")
        End Function

        ''' <summary>
        ''' Rounds to two decimals and drops trailing zeros, e.g. 12.0 gives "12", 9.5 gives "9.5",
        ''' and 7.333 gives "7.33".
        ''' </summary>
        Private Shared Function Numero(v As Double) As String
            Return Math.Round(v, 2).ToString("0.##")
        End Function

    End Class
End Namespace
