' Defines the states a registo section can have, and a section type that adds a title and a state
' to the inherited questionnaire answers and filters which answers are applied.
Imports InovarDal.QuestionariosCommonObjects

Namespace CEdu
Public Enum CEdu_Registo_Seccao_Estado
    Inativo = 0
    Ativo = 1
    Submetido = 2
End Enum
Public Class CEdu_Registo_Seccao
    Inherits QQuestionarioRespostas


    Public Property Estado As CEdu_Registo_Seccao_Estado = CEdu_Registo_Seccao_Estado.Ativo
    Public Property Titulo As String

    Public Sub New(ordem As Integer, titulo As String, Optional estado As CEdu_Registo_Seccao_Estado = CEdu_Registo_Seccao_Estado.Ativo)
        MyBase.New(ordem)
        Me.Titulo = titulo
        Me.Estado = estado
    End Sub

    ''' <summary>
    ''' Answers whose id matches PerguntaEditarAcompanhantes or PerguntaEditarEquipaGestao are
    ''' ignored, and all other answers go to the base Apply.
    ''' </summary>
    Public Overrides Sub Apply(idPergunta As String, textPergunta As String, resposta As List(Of QResposta), utilizador As QUtilizador)
        If idPergunta = PerguntaEditarAcompanhantes.ID OrElse idPergunta = PerguntaEditarEquipaGestao.ID Then
            Exit Sub
        End If
        MyBase.Apply(idPergunta, textPergunta, resposta, utilizador)
    End Sub

End Class
End Namespace
