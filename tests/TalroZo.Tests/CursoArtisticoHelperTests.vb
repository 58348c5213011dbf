''' <summary>
''' Checks that DisciplinasMudancaTurma returns the keys of the new class's subjects that the old
''' class lacks: 60 is new and 50 is shared.
''' </summary>
Public Class CursoArtisticoHelperTests

    <Fact>
    Public Sub ASubjectTheOldClassDidNotHaveIsReportedAsChanged()
        Dim novas As New Dictionary(Of Integer, String) From {{50, "Técnica de Dança"}, {60, "Música"}}
        Dim anteriores As New Dictionary(Of Integer, String) From {{50, "Técnica de Dança"}}

        Assert.Equal({60}, CursoArtisticoHelper.DisciplinasMudancaTurma(novas, anteriores, ""))
    End Sub

End Class
