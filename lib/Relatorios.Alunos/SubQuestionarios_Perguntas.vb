Namespace SubQuestionarios_Perguntas
    ''' <summary>
    ''' A question of a questionnaire with its section, order, answer type, options and answers.
    ''' </summary>
    Public Class Formula
        Public Property SeccaoPergunta As String
        Public Property Ordem As Integer
        Public Property Pergunta As String
        Public Property TipoResposta As Integer
        Public Property OpcoesResposta As List(Of OpcaoResposta)
        Public Property Respostas As List(Of Resposta)
        ''' <summary>The answers are printed; without it the question is printed blank.</summary>
        Public Property PreencherRespostas As Boolean
    End Class

    Public Class OpcaoResposta
        Public Property Opcao As String
        Public Property AceitaTextoLivre As Boolean
    End Class

    Public Class Resposta
        Public Property ValorTexto As String
        Public Property ValorTextoLivre As String
    End Class
End Namespace
