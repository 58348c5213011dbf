Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    ''' <summary>
    ''' The vocational timetable's side of the teachers' imported overtime hours (dbo.HoraExtraImportada of the
    ''' payroll database, one row per teacher and clock hour): hours follow the timetable cells they were given to
    ''' (AtribuidaHorario) when the cells are copied, moved or deleted. Paid hours are never touched.
    ''' </summary>
    Partial Public Class ImportacaoHorasExtraService

        ''' <summary>One copied lesson of a teacher: where its overtime hour came from and the new cell it goes to.</summary>
        Public Class ItemReplicacaoHoraExtra
            Public Property IdProfessor As Integer
            Public Property DataOriginal As Date
            Public Property HoraInicioOriginal As String
            Public Property NovaData As Date
            Public Property HoraInicioNova As String
            Public Property HoraTermoNova As String
            Public Property IdTurma As Integer
            Public Property IdDisciplina As Integer
        End Class

        Private Shared ReadOnly Property CnHorario As String
            Get
                Return InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal
            End Get
        End Property

        ' Every statement runs only where the table exists: with no table there are no imported hours to follow.
        Private Const SeHaTabela As String = "IF OBJECT_ID(N'dbo.HoraExtraImportada', N'U') IS NOT NULL "

        Private Shared Function Hora(h As String) As Object
            Dim t As TimeSpan
            If String.IsNullOrWhiteSpace(h) OrElse Not TimeSpan.TryParse(h.Trim, t) Then Return DBNull.Value
            Return New TimeSpan(t.Hours, t.Minutes, 0)
        End Function

        ''' <summary>
        ''' Gives each copied lesson the overtime hour its source lesson had: the teacher's unpaid hour given to the
        ''' timetable at the source date and start is written again at the new date and start, for the new class and
        ''' subject (not imported, not paid). With SubstituiNoDestino the teacher's unpaid timetable hour already at
        ''' the destination is replaced; without it, a destination that already has one keeps it.
        ''' </summary>
        Public Shared Sub ReplicarHoraExtraSeAplicavel(items As List(Of ItemReplicacaoHoraExtra), idEscola As Integer, app As AppItem, UtilizadorLOG As String, SubstituiNoDestino As Boolean)
            ' idEscola is taken and unused: the hours are kept by teacher, date and hour, not by school.
            If items Is Nothing Then Exit Sub
            For Each i In items
                If i.DataOriginal = Date.MinValue OrElse i.NovaData = Date.MinValue Then Continue For
                If SubstituiNoDestino Then
                    ApagaHoraNaoPaga(i.IdProfessor, i.NovaData, i.HoraInicioNova, app)
                End If
                SQL.X(CnHorario, SeHaTabela &
                      "INSERT INTO dbo.HoraExtraImportada (IdProfessor, Nif, Data, Hora, Letiva, Noturna, PrimeiraHoraSemana, Importado, AtribuidaHorario, Paga, AnoProcessamento, MesProcessamento, " &
                      "Estado, ValorCabimentar, IdTurma, IdDisciplina, Categoria, NumeroTurno, FkTipoDisciplina, GrupoApoio, AppItem, IdGrupoOpcaoDisciplinar, ModifiedBy, ModifiedOn) " &
                      "SELECT TOP 1 o.IdProfessor, o.Nif, @NovaData, @NovaHora, o.Letiva, o.Noturna, o.PrimeiraHoraSemana, 0, 1, 0, 0, 0, o.Estado, o.ValorCabimentar, @IdTurma, @IdDisciplina, " &
                      "o.Categoria, o.NumeroTurno, o.FkTipoDisciplina, o.GrupoApoio, o.AppItem, o.IdGrupoOpcaoDisciplinar, @User, GETDATE() " &
                      "FROM dbo.HoraExtraImportada o WHERE o.IdProfessor = @Prof AND o.Data = @Data AND o.Hora = @Hora AND o.AtribuidaHorario = 1 AND o.AppItem = @App " &
                      "AND NOT EXISTS (SELECT 1 FROM dbo.HoraExtraImportada d WHERE d.IdProfessor = @Prof AND d.Data = @NovaData AND d.Hora = @NovaHora AND d.AppItem = @App) ORDER BY o.Id",
                      SQL.Parameter("Prof", i.IdProfessor), SQL.Parameter("Data", i.DataOriginal.Date), SQL.Parameter("Hora", Hora(i.HoraInicioOriginal)),
                      SQL.Parameter("NovaData", i.NovaData.Date), SQL.Parameter("NovaHora", Hora(i.HoraInicioNova)),
                      SQL.Parameter("IdTurma", i.IdTurma), SQL.Parameter("IdDisciplina", i.IdDisciplina), SQL.Parameter("App", CInt(app)), SQL.Parameter("User", If(UtilizadorLOG, "")))
            Next
        End Sub

        ''' <summary>
        ''' A copy made without its overtime: the teachers' unpaid timetable hours at the copied lessons' dates and
        ''' starts are removed, so that the new lessons carry none.
        ''' </summary>
        Public Shared Sub RemoverHorasExtraDeDestino(items As List(Of ItemReplicacaoHoraExtra), idEscola As Integer, app As AppItem, UtilizadorLOG As String)
            ' idEscola and UtilizadorLOG are taken and unused: the hours are kept by teacher, date and hour, and a deleted row keeps no author.
            If items Is Nothing Then Exit Sub
            For Each i In items
                If i.NovaData = Date.MinValue Then Continue For
                ApagaHoraNaoPaga(i.IdProfessor, i.NovaData, i.HoraInicioNova, app)
            Next
        End Sub

        ''' <summary>
        ''' After timetable cells are saved, swapped or deleted: each lesson read before the change (a cell and one of
        ''' its teachers) takes its teacher's unpaid timetable overtime hour along. Where the cell still has that
        ''' teacher, the hour moves to the cell's date, start, class and subject now; where the cell or the teacher is
        ''' gone, the hour is removed.
        ''' </summary>
        Public Shared Sub AcompanharAulasProfissional(aulas As IEnumerable(Of BriteRix.DAL.HorariosService.HorarioInovarAlunos), UtilizadorLOG As String)
            If aulas Is Nothing Then Exit Sub
            Dim antes = aulas.Where(Function(a) a.FK_Professor <> 0).ToList
            If antes.Count = 0 Then Exit Sub
            Dim agora = BriteRix.DAL.HorariosService.DaHorariosPelosPKs(antes.Select(Function(a) a.PKHorario), True, True)
            Dim app = CInt(AppItem.Profissional)
            For Each a In antes
                Dim depois = agora.FirstOrDefault(Function(x) x.PKHorario = a.PKHorario AndAlso x.FK_Professor = a.FK_Professor)
                If depois Is Nothing Then
                    ApagaHoraNaoPaga(a.FK_Professor, a.Dia, a.HoraInicio, AppItem.Profissional)
                ElseIf depois.Dia.Date <> a.Dia.Date OrElse Not Equals(Hora(depois.HoraInicio), Hora(a.HoraInicio)) OrElse depois.FK_Turma <> a.FK_Turma OrElse depois.FK_Disciplina <> a.FK_Disciplina Then
                    SQL.X(CnHorario, SeHaTabela &
                          "UPDATE dbo.HoraExtraImportada SET Data = @NovaData, Hora = @NovaHora, IdTurma = @IdTurma, IdDisciplina = @IdDisciplina, ModifiedBy = @User, ModifiedOn = GETDATE() " &
                          "WHERE IdProfessor = @Prof AND Data = @Data AND Hora = @Hora AND AtribuidaHorario = 1 AND Paga = 0 AND AppItem = @App",
                          SQL.Parameter("Prof", a.FK_Professor), SQL.Parameter("Data", a.Dia.Date), SQL.Parameter("Hora", Hora(a.HoraInicio)),
                          SQL.Parameter("NovaData", depois.Dia.Date), SQL.Parameter("NovaHora", Hora(depois.HoraInicio)),
                          SQL.Parameter("IdTurma", depois.FK_Turma), SQL.Parameter("IdDisciplina", depois.FK_Disciplina), SQL.Parameter("App", app), SQL.Parameter("User", If(UtilizadorLOG, "")))
                End If
            Next
        End Sub

        Private Shared Sub ApagaHoraNaoPaga(idProfessor As Integer, data As Date, horaInicio As String, app As AppItem)
            SQL.X(CnHorario, SeHaTabela &
                  "DELETE FROM dbo.HoraExtraImportada WHERE IdProfessor = @Prof AND Data = @Data AND Hora = @Hora AND AtribuidaHorario = 1 AND Paga = 0 AND AppItem = @App",
                  SQL.Parameter("Prof", idProfessor), SQL.Parameter("Data", data.Date), SQL.Parameter("Hora", Hora(horaInicio)), SQL.Parameter("App", CInt(app)))
        End Sub

    End Class
End Namespace
