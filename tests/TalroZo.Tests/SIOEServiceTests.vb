Public Class SIOEServiceTests

    <Fact>
    Public Sub TheWorkersTaxNumberIsSentAsSIOEReceivesIt()
        Assert.Equal("123456789", SIOEService.GetNIF(" 123456789 ", "ES"))
        Assert.Equal("123456789", SIOEService.GetNIF("123456789", "PT"))
        Assert.Equal("ESX1234567L", SIOEService.GetNIF("X1234567L", "es"))
        Assert.Equal("1234", SIOEService.GetNIF("1234", ""))
        Assert.Equal("", SIOEService.GetNIF(Nothing, "FR"))
    End Sub

    <Fact>
    Public Sub OnlyTeachingStaffOfGroup997AreSpecialisedTechnicians()
        Assert.True(SIOEService.IsTecnicoEspecializado(True, "997 ", 0))
        Assert.False(SIOEService.IsTecnicoEspecializado(False, "997", 0))
        Assert.False(SIOEService.IsTecnicoEspecializado(True, "300", 0))
        Assert.False(SIOEService.IsTecnicoEspecializado(True, Nothing, 0))
    End Sub

End Class
