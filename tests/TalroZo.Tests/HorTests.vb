Imports MilaLia.AGSEServer.Core
Imports MilaLia.Core.Extensions.Collections

Public Class HorTests

    <Fact>
    Public Sub ASummaryTextThatSaysNothingIsBlockedByTheCertificationRule()
        Assert.True("".ValidarTextoSumario().Bloqueado)
        Assert.True((vbCrLf & " ... - " & vbCrLf).ValidarTextoSumario().Bloqueado)
        Assert.False(String.IsNullOrEmpty("   ".ValidarTextoSumario().Mensagem))
    End Sub

    <Fact>
    Public Sub ASummaryTextWithWordsPassesTheCertificationRule()
        Dim r = "Correção da ficha 3; exercícios 1 a 4.".ValidarTextoSumario()
        Assert.False(r.Bloqueado)
        Assert.Equal("", r.Mensagem)
    End Sub

    <Fact>
    Public Sub AVocationalSubjectWithSeveralShiftsIsLabelledByShiftAndShiftZeroAsAllShifts()
        Dim turno2 As New DisciplinasGalmelioImportarHorariosProfissional(12, "Física", 0, 2, True, 3)
        Dim todos As New DisciplinasGalmelioImportarHorariosProfissional(12, "Física", 0, 0, True, 3)
        Assert.Equal("Física  - (Turno 2)", turno2.AgregaPropriadades())
        Assert.Equal("Física  - (Todos os turnos)", todos.AgregaPropriadades())
    End Sub

    <Fact>
    Public Sub AVocationalSubjectWithOneShiftIsLabelledByItsNameAlone()
        Dim unica As New DisciplinasGalmelioImportarHorariosProfissional(40, "Inglês", 0, 1, False, 1)
        Assert.Equal("Inglês ", unica.AgregaPropriadades())
    End Sub

    <Fact>
    Public Sub AnEfaAbsenceWithinTheLessonIsWrittenAsHoursAndMinutes()
        Dim r = EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia("1:30", New TimeSpan(3, 0, 0))
        Assert.True(r.IsValid)
        Assert.Equal("01:30", r.ResultObject)
        Assert.Equal("02:00", EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia("2", New TimeSpan(3, 0, 0)).ResultObject)
        Assert.Equal("", EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia("  ", New TimeSpan(3, 0, 0)).ResultObject)
    End Sub

    <Fact>
    Public Sub AnEfaAbsenceLongerThanTheLessonOrNotATimeIsRefused()
        Assert.False(EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia("03:30", New TimeSpan(3, 0, 0)).IsValid)
        Assert.False(EducacaoFormacaoAdultos.SumarioService.ValidaHoraAusencia("uma hora", New TimeSpan(3, 0, 0)).IsValid)
    End Sub

End Class
