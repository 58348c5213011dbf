Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' Writes the class director's attendance slot (non-teaching activity 11) into the timetable: one cell on every
        ''' lective date of the class's school year that falls on diaSemana, from diaInicioSeAplicavel on (a cell of that
        ''' day only when it starts after it; 1900-01-01 writes the whole year).
        ''' </summary>
        Public Sub GravarAtendimentoDireccaoDeTurma(pkTurma As Integer, pkProfessor As Integer, diaSemana As DayOfWeek, horaInicio As String, horaTermo As String, pkProfessorActividadeNaoLectiva As Integer, user As String, ip As String, diaInicioSeAplicavel As DateTime, aplicacaoOrigem As AppItem)
            Dim anoLectivo As Integer = If(aplicacaoOrigem = AppItem.Profissional, New BriteRix.DAL.Turma(pkTurma).AnoLectivo, New InovarDal.DALENSINOBASICO.Turma(pkTurma).AnoLectivo)
            Dim dias As New AnoLectivo.TempoLectivo.Dias.Service(anoLectivo)
            For Each dia In dias.DatasLectivas.Where(Function(d) d.DayOfWeek = diaSemana AndAlso ComecaDepoisDe(d, horaInicio, diaInicioSeAplicavel))
                Dim cel As New InovarDal.DALIDENT.Horario()
                cel.Dia = dia
                cel.HoraInicio = horaInicio
                cel.HoraTermo = horaTermo
                cel.Fk_Professor = pkProfessor
                cel.Fk_Turma = pkTurma
                cel.Fk_ActividadeNaoLectiva = 11
                cel.Fk_ProfessorActividadeNaoLectiva = pkProfessorActividadeNaoLectiva
                cel.AplicacaoOrigem = aplicacaoOrigem
                cel.Save(BriteRix.DAL.UtilService.BuildBy(user, ip, 50))
            Next
        End Sub

    End Class
End Namespace
