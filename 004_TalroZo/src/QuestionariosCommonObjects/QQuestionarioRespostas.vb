Namespace Global.InovarDal.QuestionariosCommonObjects
''' <summary>
''' The answers given to one questionnaire (QQuestionario.ID), or to one of its sections (Ordem):
''' for each question id, its answers.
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
    ''' Records the answers to a question, replacing those it had; the question's text and the
    ''' user who answered are not kept here.
    ''' </summary>
    Public Overridable Sub Apply(idPergunta As String, textPergunta As String, resposta As List(Of QResposta), utilizador As QUtilizador)
        Respostas(idPergunta) = resposta
    End Sub
End Class
End Namespace
