Imports BriteRix.DAL

''' <summary>
''' The in-memory Filter of the generated record collections: what an Equals condition keeps.
''' </summary>
Public Class ColeccoesTests

    <Fact>
    Public Sub AnEqualsFilterDropsTheItemsWhoseTextColumnIsNullInsteadOfFailing()
        Dim semTermo As New AnoLectivoTempoLectivo()
        semTermo.Tempo = 13
        semTermo.HoraTermo = Nothing
        Dim comTermo As New AnoLectivoTempoLectivo()
        comTermo.Tempo = 1
        comTermo.HoraTermo = "09:05"
        Dim tempos As New AnoLectivoTempoLectivoCollection()
        tempos.Add(semTermo)
        tempos.Add(comTermo)

        Dim filtrados = tempos.Where("HoraTermo", "09:05").Filter()

        Assert.Equal({1}, filtrados.Select(Function(t) t.Tempo))
    End Sub

End Class
