Imports ServiceStack
Imports TalroZo.Semestres

Public Class SemestresTests

    <Fact>
    Public Sub AnAssessmentKeyedByADisciplineGivesItsGroupAndTypeBack()
        Dim chave = New DTODisciplina(12, 1, 7).ToJson()
        Dim avaliacao As New MilaLia.Avaliacoes.V3.Avaliacao With {.Disciplina = chave}

        Assert.Equal(1, avaliacao.Grupo)
        Assert.Equal(7, avaliacao.Tipo)
        Dim lida = chave.FromJson(Of DTODisciplina)()
        Assert.True(lida.IsEqual(12, 1, 7))
        Assert.True(lida.IsEqual(12, 1))
        Assert.False(lida.IsEqual(12, 2))
    End Sub

End Class
