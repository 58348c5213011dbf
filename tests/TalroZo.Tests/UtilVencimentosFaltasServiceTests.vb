Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

''' <summary>Absences counted in hours or class periods that add up to whole days (Pessoal.UtilVencimentosFaltasService).</summary>
Public Class UtilVencimentosFaltasServiceTests

    Private Shared Function Faltas(ParamArray Tempos() As Double) As List(Of DTOVencimentoFaltasDescontar)
        ' Given out of date order: the days are made in date order.
        Return Tempos.Select(Function(t, i) New DTOVencimentoFaltasDescontar(i, 0, i, (10 - i).ToString("00") & "/03/2024", "", t)).ToList()
    End Function

    <Fact>
    Public Sub HoursMakeADayEverySevenAndTheAbsenceThatCompletesItIsMarked()
        Dim L = Faltas(3, 2, 3, 4, 2)
        Call (New UtilVencimentosFaltasService).CheckPKFaltasFuncionariosPassarTemposDias(L, 2024)
        ' In date order (the last first): 2, 4, 3 (9 h: a day, 2 left), 2, 3 (7 h: a day).
        Assert.Equal({True, False, True, False, False}, L.Select(Function(f) f.PassouTempos_ADias).ToArray())
    End Sub

    <Fact>
    Public Sub ForTheMealAllowanceATeachersDayIsFivePeriodsUpToTheWorkingDays()
        Dim Docente = Faltas(5, 5, 5)
        Call (New UtilVencimentosFaltasService).CheckPKFaltasFuncionariosPassarTemposDias_SubRef(Docente, True, 2, 0)
        Assert.Equal({False, True, True}, Docente.Select(Function(f) f.PassouTempos_ADias).ToArray())
        Dim NaoDocente = Faltas(5, 5, 5)
        Call (New UtilVencimentosFaltasService).CheckPKFaltasFuncionariosPassarTemposDias_SubRef(NaoDocente, False, 22, 0)
        ' Others' hours by a 7-hour day.
        Assert.Equal({True, True, False}, NaoDocente.Select(Function(f) f.PassouTempos_ADias).ToArray())
    End Sub

End Class
