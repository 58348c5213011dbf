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

    <Fact>
    Public Sub ANonTeachersSickTimesReadAsHoursAndAnUnnamedReductionAddsNoSeparator()
        Dim V As New DTOVencimento(1, 2025, 3)
        V.Vencimento_RubricaPrincipal = New DTOVencRubricaPrincipal With {.Tabela_TipoFaltas = New List(Of DTOVencBaseTipoFalta)}
        V.Vencimento_SubRefeicao = Vazio(Of DTOVencSubsidioRefeicao)()
        V.Vencimento_Doenca = Vazio(Of DTOVencDoenca)()
        V.Vencimento_Doenca.Tempos_Doenca = 3
        V.Vencimento_Doenca.ListaFaltas_Doenca = New List(Of DTOVencimentoFaltasDescontar)
        V.Vencimentos_DadosFunc = Vazio(Of DTOVencimentosDadosFunc)()
        ' Rent relief is no longer named from 2025, so it brings no text.
        V.Vencimentos_DadosFunc._TipoReducaoTaxaIRS = "CRED_HABIT"
        Call (New UtilVencimentosFaltasService).ColocaFaltasNasObservacoes(V, False, False)
        Assert.Equal("Desconta 3 hora(s)  por Doença", V.Vencimentos_DadosFunc.Observacoes_Vencimento)
    End Sub

    ''' <summary>A DTO whose constructors all take its every field, left empty.</summary>
    Private Shared Function Vazio(Of T)() As T
        Return DirectCast(System.Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(T)), T)
    End Function

End Class
