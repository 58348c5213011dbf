Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

''' <summary>The recovered service time written into the staff record before it is saved (Pessoal.ProgressaoCarreiraService).</summary>
Public Class ProgressaoCarreiraServiceTests

    ''' <summary>
    ''' Builds recovered service time whose values the first test finds again in the record, such as
    ''' 120 days, 2.5, the DL74 flag, index "245" and 365 days. Only the date text varies.
    ''' </summary>
    Private Shared Function TempoRecuperado(ByVal DataProg1 As String) As DTOPessoalTempoServRecuperacao
        Return New DTOPessoalTempoServRecuperacao(120, 200, 30, 0, 1.5, 2.5, True, False, True, 10, 5, 0, "",
                                                  DataProg1, "245", 365, "", "", 0, "", "", 0, "", "", 0)
    End Function

    <Fact>
    Public Sub TheRecoveredServiceTimeGoesIntoTheStaffRecord()
        Dim Func As New InovarDal.DALPESSOAL.Pessoal()
        Call New ProgressaoCarreiraService().UpdatePessoalTSProgressao(Func, TempoRecuperado("01/09/2023"), Nothing)
        Assert.Equal(120.0, Func.Ts_NumDias1P)
        Assert.Equal(2.5, Func.Ts_CalculoCongelamento2P)
        Assert.True(Func.Ts_BeneficiaDL74)
        Assert.Equal(New Date(2023, 9, 1), Func.Ts_Prog1T_Data)
        Assert.Equal("245", Func.Ts_Prog1T_Indice)
        Assert.Equal(365, Func.Ts_Prog1T_Dias)
    End Sub

    <Fact>
    Public Sub AnEmptyDateClearsTheOneStoredAndNoDataLeavesTheRecordAlone()
        Dim Func As New InovarDal.DALPESSOAL.Pessoal()
        Func.Ts_Prog1T_Data = New Date(2020, 1, 1)
        Func.Ts_NumDias1P = 7
        Dim S As New ProgressaoCarreiraService()
        ' Passing Nothing leaves the record alone, so the 7 days stay. An empty date text then
        ' clears both stored progression dates.
        S.UpdatePessoalTSProgressao(Func, Nothing, Nothing)
        Assert.Equal(7.0, Func.Ts_NumDias1P)
        S.UpdatePessoalTSProgressao(Func, TempoRecuperado(""), Nothing)
        Assert.False(Func.Ts_Prog1T_DataHasValue)
        Assert.False(Func.Ts_Prog2T_DataHasValue)
    End Sub

    <Fact>
    Public Sub ATeachersIndexIsTakenToTheCareersEchelonAtOrAboveIt()
        Dim S As New ProgressaoCarreiraService
        ' An index that is on an echelon stays where it is, and one between echelons goes up: 170
        ' becomes 188 and 300 becomes 340. Above the top echelon, 400 falls to 370.
        Assert.Equal(167, S.Get_IndiceSuperiorDocente(167, 2024))
        Assert.Equal(188, S.Get_IndiceSuperiorDocente(170, 2024))
        Assert.Equal(340, S.Get_IndiceSuperiorDocente(300, 2024))
        Assert.Equal(370, S.Get_IndiceSuperiorDocente(400, 2024))
    End Sub


End Class
