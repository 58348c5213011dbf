Imports InovarDal.QuestionariosCommonObjects

''' <summary>
''' With the flag True, RemoveAndAddPergunta puts each question into the requested section instead
''' of its own "Antiga". It opens that section only once, under the new name, and keeps the
''' questions in the order they were added.
''' </summary>
Public Class QQuestionarioTests

    <Fact>
    Public Sub AQuestionPutInASectionNotYetThereOpensItUnderTheRequestedName()
        Dim q As New QQuestionario()
        Dim nova As New QSeccao With {.Nome = "Nova", .Ordem = 2}

        q.RemoveAndAddPergunta(New QPergunta("p1", 1, "Uma", "Antiga"), nova, True)
        q.RemoveAndAddPergunta(New QPergunta("p2", 1, "Outra", "Antiga"), nova, True)

        Dim seccao = q.Seccoes.Single()
        Assert.Equal("Nova", seccao.Nome)
        Assert.Equal({"p1", "p2"}, seccao.Perguntas.Select(Function(p) p.ID).ToArray())
    End Sub

End Class
