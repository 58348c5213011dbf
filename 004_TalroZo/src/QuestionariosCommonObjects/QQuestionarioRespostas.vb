Namespace Global.InovarDal.QuestionariosCommonObjects
''' <summary>
''' The answers given to one questionnaire (IDQuestionario), by question ID.
''' </summary>
Public Class QQuestionarioRespostas
    Public Property IDQuestionario As String
    Public Property Ordem As Integer
    Public Property Respostas As New Dictionary(Of String, List(Of QResposta))

    Public Sub New()
    End Sub

    Public Sub New(ordem As Integer)
        Me.Ordem = ordem
    End Sub

    ''' <summary>
    ''' Records the answers to a question, replacing any earlier ones. Each answer is stamped with the
    ''' user who gave it; no answers (Nothing or empty) removes the question's answers.
    ''' </summary>
    Public Overridable Sub Apply(idPergunta As String, textPergunta As String, resposta As List(Of QResposta), utilizador As QUtilizador)
        If resposta Is Nothing OrElse resposta.Count = 0 Then
            Respostas.Remove(idPergunta)
            Exit Sub
        End If
        If utilizador IsNot Nothing Then resposta.ForEach(Sub(r) r.IDUtilizador = utilizador.IDUtilizador)
        Respostas(idPergunta) = resposta
    End Sub
End Class
End Namespace
