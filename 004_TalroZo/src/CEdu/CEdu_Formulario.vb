Imports InovarDal.QuestionariosCommonObjects

Namespace CEdu
''' <summary>
''' A CEdu form: the questionnaires of its stages, in order. CEdu_QuestionarioService keeps it in the
''' model store under its ID; only one form is active at a time.
''' </summary>
Public Class CEdu_Formulario
    Public Property ID As Guid
    Public Property Titulo As String
    Public Property Ativo As Boolean
    Public Property DataCriacao As Date
    Public Property Questionarios As New List(Of QQuestionario)
End Class

''' <summary>
''' The pupil of a CEdu record.
''' </summary>
Public Class CEdu_Aluno
    Public Property Id As Integer
    Public Property NumeroProcesso As Integer
    Public Property IdTurma As Integer
    Public Property Nome As String
    Public Property Numero As Integer

    Public Sub New(id As Integer, numeroProcesso As Integer, idTurma As Integer, nome As String, numero As Integer)
        Me.Id = id
        Me.NumeroProcesso = numeroProcesso
        Me.IdTurma = idTurma
        Me.Nome = nome
        Me.Numero = numero
    End Sub
End Class
End Namespace
