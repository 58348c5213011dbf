''' <summary>
''' AppItemToDBField stores the professional app item as "Profissional" and the basic education item
''' as "Regular", the text saved for an absence.
''' </summary>
Public Class PresencaServiceTests

    <Fact>
    Public Sub AnAbsenceIsStoredAsProfessionalOrRegular()
        Assert.Equal("Profissional", EnsinoBasico.PresencasProfessor.PresencaService.AppItemToDBField(MilaLia.Core.Shared.AppItem.Profissional))
        Assert.Equal("Regular", EnsinoBasico.PresencasProfessor.PresencaService.AppItemToDBField(MilaLia.Core.Shared.AppItem.EnsinoBasico))
    End Sub

End Class
