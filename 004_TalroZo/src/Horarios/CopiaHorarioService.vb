Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports DALIDENT = InovarDal.DALIDENT

Namespace Horarios
    ''' <summary>
    ''' Copies a week of timetable (a teacher's, a class's, or some of their cells) to the same
    ''' weekdays of the later and earlier weeks of a date range, every week or every other week, inside
    ''' the school year (periods 1 to 3). The regular and EFA cells are DALIDENT.Horario rows; the
    ''' vocational ones are BriteRix HorarioData rows with their teachers.
    ''' </summary>
    Public NotInheritable Class CopiaHorarioService

#Region "Datas"

        ''' <summary>
        ''' The days a cell of diaOrigem is copied to: the same weekday one week apart (two with
        ''' semanasAlternadas, keeping the source week's parity), inside dataInicio..dataFim, never the
        ''' source day itself; in date order.
        ''' </summary>
        Public Shared Function DatasDeCopia(diaOrigem As Date, dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean) As List(Of Date)
            Dim passo = If(semanasAlternadas, 14, 7)
            Dim result As New List(Of Date)
            Dim d = diaOrigem.Date.AddDays(passo)
            While d <= dataFim.Date
                If d >= dataInicio.Date Then result.Add(d)
                d = d.AddDays(passo)
            End While
            d = diaOrigem.Date.AddDays(-passo)
            While d >= dataInicio.Date
                If d <= dataFim.Date Then result.Add(d)
                d = d.AddDays(-passo)
            End While
            result.Sort()
            Return result
        End Function

        ''' <summary>The range cut to the school year's periods 1 to 3 (the range as given when the year has no dates).</summary>
        Private Shared Sub LimitaAoAno(anoLectivo As Integer, ByRef inicio As Date, ByRef fim As Date)
            Dim ano As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)
            If Not ano.IsNew Then
                If ano.P1DataInicio > inicio Then inicio = ano.P1DataInicio
                If ano.P3DataFim.Year > 1900 AndAlso ano.P3DataFim < fim Then fim = ano.P3DataFim
            End If
        End Sub

#End Region

#Region "Regular e EFA"

        ''' <summary>Copies the teacher's week starting on monday to the range (the target days' cells without summaries are replaced).</summary>
        Public Shared Sub CopiarHorarioDocente(monday As Date, dataInicio As Date, dataFim As Date, pkProfessor As Integer, semanasAlternadas As Boolean,
                                               anoLectivo As Integer, user As String, ip As String, copiarHorasExtra As Boolean, idEscola As Integer)
            Dim origem = CelulasDaSemana(DALIDENT.Horario.Columns.Fk_Professor, pkProfessor, monday, idEscola)
            GravaCopias(origem, dataInicio, dataFim, semanasAlternadas, anoLectivo, user, ip,
                        Sub(d) ApagaDoDocenteSemSumarios(pkProfessor, d, user, ip))
        End Sub

        ''' <summary>Copies the class's week starting on monday (its cells of app) to the range (the target days' cells without summaries are replaced).</summary>
        Public Shared Sub CopiarHorarioTurma(monday As Date, dataInicio As Date, dataFim As Date, pkTurma As Integer, semanasAlternadas As Boolean,
                                             anoLectivo As Integer, user As String, ip As String, app As AppItem, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0)
            Dim origem = CelulasDaSemana(DALIDENT.Horario.Columns.Fk_Turma, pkTurma, monday, idEscola).Where(Function(h) DaAplicacao(h, app)).ToList()
            Dim modalidade = If(app = AppItem.EducacaoFormacaoAdultos OrElse app = AppItem.inovarefa, ModalidadeDeEnsino.EFA, ModalidadeDeEnsino.Regular)
            GravaCopias(origem, dataInicio, dataFim, semanasAlternadas, anoLectivo, user, ip,
                        Sub(d) Call New EnsinoBasico.HorariosService().ApagarEventosDaTurmaSemSumarios(pkTurma, d, user, ip, modalidade))
        End Sub

        ''' <summary>
        ''' Copies the given cells to the range; with substituir the cells already in their slot on a
        ''' target day (same teacher or class, same start) are deleted first, else such a day is skipped.
        ''' </summary>
        Friend Shared Sub CopiarCelulas(pksHorarios As IEnumerable(Of Integer), dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean, substituir As Boolean,
                                        anoLectivo As Integer, user As String, ip As String)
            Dim origem = pksHorarios.Select(Function(pk) New DALIDENT.Horario(pk)).Where(Function(h) Not h.IsNew).ToList()
            LimitaAoAno(anoLectivo, dataInicio, dataFim)
            Dim srv As New EnsinoBasico.HorariosService
            For Each h In origem
                For Each d In DatasDeCopia(h.Dia, dataInicio, dataFim, semanasAlternadas)
                    Dim ocupadas = CelulasNoSlot(h, d)
                    If ocupadas.Any Then
                        If Not substituir Then Continue For
                        For Each pk In ocupadas
                            srv.Del_Cell(pk, ip, user)
                        Next
                    End If
                    GravaCopia(h, d, user, ip)
                Next
            Next
        End Sub

        ' copiarHorasExtra: no file shows which cells are extra hours, so every cell of the week is copied.
        Private Shared Sub GravaCopias(origem As List(Of DALIDENT.Horario), dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                       anoLectivo As Integer, user As String, ip As String, limpaDia As Action(Of Date))
            If Not origem.Any Then Return
            LimitaAoAno(anoLectivo, dataInicio, dataFim)
            Dim porDia = origem.SelectMany(Function(h) DatasDeCopia(h.Dia, dataInicio, dataFim, semanasAlternadas).Select(Function(d) Tuple.Create(d, h))) _
                               .GroupBy(Function(t) t.Item1).OrderBy(Function(g) g.Key)
            For Each dia In porDia
                limpaDia(dia.Key)
                For Each t In dia
                    ' A cell kept on the day because it has a summary is not doubled.
                    If CelulasNoSlot(t.Item2, dia.Key).Any Then Continue For
                    GravaCopia(t.Item2, dia.Key, user, ip)
                Next
            Next
        End Sub

        Private Shared Function CelulasDaSemana(coluna As String, pk As Integer, monday As Date, idEscola As Integer) As List(Of DALIDENT.Horario)
            Dim inicio = monday.Date.AddDays(-((CInt(monday.DayOfWeek) + 6) Mod 7))
            Dim dt = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario).From(DALIDENT.Horario.Schema) _
                .Where(coluna).IsEqualTo(pk) _
                .And(DALIDENT.Horario.Columns.Dia).IsBetweenAnd(inicio, inicio.AddDays(7).AddTicks(-1)) _
                .ExecuteDataSet().Tables(0)
            Dim celulas = dt.Rows.Cast(Of DataRow).Select(Function(r) New DALIDENT.Horario(r.Try(Of Integer)(DALIDENT.Horario.Columns.Pk_Horario, 0))).ToList()
            ' A school given keeps the cells of its classes (and the cells with no class); 0 keeps all.
            If idEscola > 0 Then
                celulas = celulas.Where(Function(h) h.Fk_Turma = 0 OrElse New InovarDal.DALENSINOBASICO.Turma(h.Fk_Turma).Fk_Escola = idEscola).ToList()
            End If
            Return celulas
        End Function

        ' Regular cells may carry no origin application (0): they belong to every application's copy.
        Private Shared Function DaAplicacao(h As DALIDENT.Horario, app As AppItem) As Boolean
            Return h.AplicacaoOrigem = 0 OrElse h.AplicacaoOrigem = CInt(app)
        End Function

        ''' <summary>The cells on dia in the slot of h (same start) of the same teacher or, for a class cell, the same class.</summary>
        Private Shared Function CelulasNoSlot(h As DALIDENT.Horario, dia As Date) As List(Of Integer)
            Dim q = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario, DALIDENT.Horario.Columns.HoraInicio).From(DALIDENT.Horario.Schema) _
                .Where(DALIDENT.Horario.Columns.Dia).IsBetweenAnd(dia.Date, dia.Date.AddDays(1).AddTicks(-1))
            If h.Fk_Turma > 0 AndAlso h.Fk_ActividadeNaoLectiva = 0 AndAlso String.IsNullOrWhiteSpace(h.GrupoApoio) Then
                q.And(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(h.Fk_Turma) _
                 .And(DALIDENT.Horario.Columns.Fk_Disciplina).IsEqualTo(h.Fk_Disciplina) _
                 .And(DALIDENT.Horario.Columns.NumeroTurno).IsEqualTo(h.NumeroTurno)
            Else
                q.And(DALIDENT.Horario.Columns.Fk_Professor).IsEqualTo(h.Fk_Professor)
            End If
            Return q.ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow) _
                .Where(Function(r) EnsinoBasico.HorariosService.MesmaHora(r.Try(Of String)(DALIDENT.Horario.Columns.HoraInicio, ""), h.HoraInicio)) _
                .Select(Function(r) r.Try(Of Integer)(DALIDENT.Horario.Columns.Pk_Horario, 0)).ToList()
        End Function

        Private Shared Sub GravaCopia(h As DALIDENT.Horario, dia As Date, user As String, ip As String)
            Dim n As New DALIDENT.Horario With {
                .Dia = dia.Date, .HoraInicio = h.HoraInicio, .HoraTermo = h.HoraTermo, .AplicacaoOrigem = h.AplicacaoOrigem,
                .AtividadeAberta = h.AtividadeAberta, .Fk_ActividadeNaoLectiva = h.Fk_ActividadeNaoLectiva, .Fk_Disciplina = h.Fk_Disciplina,
                .Fk_GrupoOpcaoDisciplinar = h.Fk_GrupoOpcaoDisciplinar, .Fk_HorarioAlunosDisciplinaProfessor = h.Fk_HorarioAlunosDisciplinaProfessor,
                .Fk_Professor = h.Fk_Professor, .Fk_ProfessorActividadeNaoLectiva = h.Fk_ProfessorActividadeNaoLectiva, .Fk_Sala = h.Fk_Sala,
                .Fk_TipoDisciplina = h.Fk_TipoDisciplina, .Fk_Turma = h.Fk_Turma, .GrupoApoio = h.GrupoApoio, .ListaAlunos = h.ListaAlunos,
                .ListaTurmas = h.ListaTurmas, .NumeroTurno = h.NumeroTurno}
            n.Save(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

        ''' <summary>
        ''' Deletes the teacher's cells of the day that have no summary: roles and supports as
        ''' ApagarEventosDoProfessorSemSumarios finds them, lessons as the class's summaries of the day show them.
        ''' </summary>
        Private Shared Sub ApagaDoDocenteSemSumarios(pkProfessor As Integer, dia As Date, user As String, ip As String)
            Dim srv As New EnsinoBasico.HorariosService
            srv.ApagarEventosDoProfessorSemSumarios(pkProfessor, dia, user, ip)
            Dim sumarios As New EnsinoBasico.SumariosService
            Dim dt = DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario, DALIDENT.Horario.Columns.Fk_Turma, DALIDENT.Horario.Columns.HoraInicio).From(DALIDENT.Horario.Schema) _
                .Where(DALIDENT.Horario.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                .And(DALIDENT.Horario.Columns.Dia).IsBetweenAnd(dia.Date, dia.Date.AddDays(1).AddTicks(-1)) _
                .And(DALIDENT.Horario.Columns.Fk_Turma).IsGreaterThan(0) _
                .And(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(0) _
                .ExecuteDataSet().Tables(0)
            For Each porTurma In dt.Rows.Cast(Of DataRow).GroupBy(Function(r) r.Try(Of Integer)(DALIDENT.Horario.Columns.Fk_Turma, 0))
                Dim sums = sumarios.ListarQuemOcupaEQuandoOsSumariosDaTurmaDoDia(porTurma.Key, dia)
                For Each r In porTurma
                    Dim hora = r.Try(Of String)(DALIDENT.Horario.Columns.HoraInicio, "")
                    If sums.Exists(Function(x) x.HoraInicio = hora) Then Continue For
                    srv.Del_Cell(r.Try(Of Integer)(DALIDENT.Horario.Columns.Pk_Horario, 0), ip, user)
                Next
            Next
        End Sub

#End Region

#Region "Profissional"

        ''' <summary>Copies the vocational class's week starting on monday to the range (the target days' cells without summaries are replaced), with each cell's teachers.</summary>
        Public Shared Sub CopiarHorarioTurmaProfissional(pkTurma As Integer, monday As Date, dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                                         anoLectivo As Integer, user As String, ip As String, VerificarCronograma As Boolean,
                                                         Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0)
            ' VerificarCronograma, copiarHorasExtra, idEscola: no file shows what they hold back; the class's whole week is copied.
            Dim inicio = monday.Date.AddDays(-((CInt(monday.DayOfWeek) + 6) Mod 7))
            Dim origem = BriteRix.DAL.DB.Select().From(BriteRix.DAL.HorarioData.Schema) _
                .Where(BriteRix.DAL.HorarioData.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(BriteRix.DAL.HorarioData.Columns.Data).IsBetweenAnd(inicio, inicio.AddDays(7).AddTicks(-1)) _
                .ExecuteAsCollection(Of BriteRix.DAL.HorarioDataCollection)().ToList()
            If Not origem.Any Then Return

            Dim ano As New BriteRix.DAL.AnoLectivo(BriteRix.DAL.AnoLectivo.Columns.Ano, anoLectivo)
            If Not ano.IsNew Then
                If ano.P1DataInicio > dataInicio Then dataInicio = ano.P1DataInicio
                If ano.P3DataFim.Year > 1900 AndAlso ano.P3DataFim < dataFim Then dataFim = ano.P3DataFim
            End If

            Dim srv As New BriteRix.DAL.HorariosService
            Dim professores = srv.GetFKsProfessoresDasCelulasHorario(origem.Select(Function(c) c.Pk_HorarioDatas))
            Dim horarios As New GLOBAL_.Profissional.ProfissionalHorariosService
            Dim novosProfessores As New Dictionary(Of Integer, List(Of Integer))
            Dim porDia = origem.SelectMany(Function(c) DatasDeCopia(c.Data, dataInicio, dataFim, semanasAlternadas).Select(Function(d) Tuple.Create(d, c))) _
                               .GroupBy(Function(t) t.Item1).OrderBy(Function(g) g.Key)
            For Each dia In porDia
                horarios.ApagarEventosDaTurmaSemSumarios(pkTurma, dia.Key, anoLectivo, user, ip)
                Dim restantes = BriteRix.DAL.DB.Select().From(BriteRix.DAL.HorarioData.Schema) _
                    .Where(BriteRix.DAL.HorarioData.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                    .And(BriteRix.DAL.HorarioData.Columns.Data).IsBetweenAnd(dia.Key, dia.Key.AddDays(1).AddTicks(-1)) _
                    .ExecuteAsCollection(Of BriteRix.DAL.HorarioDataCollection)().ToList()
                For Each t In dia
                    Dim c = t.Item2
                    If restantes.Any(Function(r) r.Fk_OfertaTurno = c.Fk_OfertaTurno AndAlso BriteRix.DAL.HorariosService.MesmoEvento(c, r)) Then Continue For
                    Dim n As New BriteRix.DAL.HorarioData With {.Data = dia.Key, .Fk_OfertaCurricular = c.Fk_OfertaCurricular, .Fk_OfertaTurno = c.Fk_OfertaTurno,
                        .Fk_Sala = c.Fk_Sala, .Fk_Turma = c.Fk_Turma, .HoraInicio = c.HoraInicio, .HoraTermo = c.HoraTermo, .TempoLectivo = c.TempoLectivo}
                    n.Save(user)
                    If professores.ContainsKey(c.Pk_HorarioDatas) Then novosProfessores(n.Pk_HorarioDatas) = professores(c.Pk_HorarioDatas)
                Next
            Next
            If novosProfessores.Any Then srv.GravaActualizacoesHorarioProfessores(novosProfessores, user, False)
        End Sub

#End Region

    End Class
End Namespace
