' Answer set tied to a user, a student and a questionnaire id.
Imports InovarDal.QuestionariosCommonObjects

Public Class QGenerisResponse
    Inherits QQuestionarioRespostas

    Public Property Id As Integer
    Public Property IdAluno As Integer
    Public Property IdUser As Integer

    Public Sub New(idUser As Integer, idAluno As Integer, idQuestionario As String)
        Me.IdUser = idUser
        Me.IdAluno = idAluno
        Me.IDQuestionario = idQuestionario
    End Sub

    Public Function IsNew() As Boolean
        ' Id at zero or below means not stored yet.
        Return Id <= 0
    End Function
End Class
