Imports TalroZo.Pessoal

''' <summary>The checks the payroll validator makes on the staff's bank codes (Pessoal.BancosService).</summary>
Public Class BancosServiceTests

    <Fact>
    Public Sub ASwiftCodeIsABankCountryAndPlaceWithAnOptionalBranch()
        Dim S As New BancosService
        ' A valid code has four bank letters, two country letters and two place characters, plus
        ' an optional three-character branch. Surrounding spaces and lower case are accepted; a
        ' digit in the bank part, 7 characters, an empty string and Nothing all fail.
        Assert.True(S.CheckBicSwiftValido("CGDIPTPL"))
        Assert.True(S.CheckBicSwiftValido(" bescptplxxx "))
        Assert.False(S.CheckBicSwiftValido("CGDIPTP"))
        Assert.False(S.CheckBicSwiftValido("CGD1PTPL"))
        Assert.False(S.CheckBicSwiftValido(""))
        Assert.False(S.CheckBicSwiftValido(Nothing))
    End Sub

    <Fact>
    Public Sub TheLettersOfAnIbanAreCounted()
        Dim S As New BancosService
        ' Only letters are counted: PT gives 2, while GB plus WEST gives 6; Nothing gives 0.
        Assert.Equal(2, S.GetTotalLetrasDoIBAN("PT50003506510000000000033"))
        Assert.Equal(6, S.GetTotalLetrasDoIBAN("GB82WEST12345698765432"))
        Assert.Equal(0, S.GetTotalLetrasDoIBAN(Nothing))
    End Sub

End Class
