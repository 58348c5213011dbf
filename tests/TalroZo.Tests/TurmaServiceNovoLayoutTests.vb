' Checks VerificaNivel, which maps a level code to a dictionary of NivelEnsino flags: code 14 sets
' CEF_1A and the groups it rolls into but not CEF_Secundario, and code 5 sets Secundario but not
' Basico.
Imports TalroZo.EnsinoBasico

''' <summary>The teaching level of a level code (TurmaServiceNovoLayout.VerificaNivel), with the groups it rolls up into.</summary>
Public Class TurmaServiceNovoLayoutTests

    <Fact>
    Public Sub ACef1ACodeRollsUpIntoCefAndBasicAndSecondaryIsNotBasic()
        Dim cef = New TurmaServiceNovoLayout().VerificaNivel(14)
        Assert.True(cef(NivelEnsino.CEF_1A) AndAlso cef(NivelEnsino.CEF_2Ciclo) AndAlso cef(NivelEnsino.CEF_Basico) AndAlso cef(NivelEnsino.CEF) AndAlso cef(NivelEnsino.Basico))
        Assert.False(cef(NivelEnsino.CEF_Secundario))

        Dim secundario = New TurmaServiceNovoLayout().VerificaNivel(5)
        Assert.True(secundario(NivelEnsino.Secundario))
        Assert.False(secundario(NivelEnsino.Basico))
    End Sub

    <Fact>
    Public Sub ACodeOfNoLevelLeavesEveryFlagFalse()
        ' Code 47 matches no level, so every flag in the dictionary must be False.
        Assert.All(New TurmaServiceNovoLayout().VerificaNivel(47).Values, Sub(flag) Assert.False(flag))
    End Sub

End Class
