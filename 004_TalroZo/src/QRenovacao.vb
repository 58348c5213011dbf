' Extends QQuestionario with a level, a date, per-field visibility flags and a signature type, and
' adds a response type carrying student and questionnaire ids.
Imports InovarDal
Imports InovarDal.QuestionariosCommonObjects
Imports MilaLia.Utilizadores

Public Class QRenovacao
    Inherits QQuestionario

    Public Const TituloServicos As String = "Os Serviços Administrativos:"

    Public Property Nivel As Integer

    Public Property NivelTxt As String

    Public Property DataParaPonderacaoDoAverbamento As Date

    ''' <summary>
    ''' Not initialised here, so this stays Nothing until a caller assigns a dictionary.
    ''' </summary>
    Public Property VisibilidadeDeCampos As Dictionary(Of CamposRenovacao, Boolean)

    Public Property TipoAssinatura As QRenovacaoTipoAssinatura = QRenovacaoTipoAssinatura.DT

End Class

Public Class QRenovacaoResponse
    Inherits QQuestionarioRespostas
    Public Sub New(ByVal idAluno As Integer, ByVal idQuestionario As String)
        Me.IdAluno = idAluno
        Me.IDQuestionario = idQuestionario
    End Sub
    Public Property Id As Integer
    Public Property IdAluno As Integer
    Public Function IsNew() As Boolean
        ' A new instance has Id 0, so it counts as new until a positive Id is assigned.
        Return Me.Id <= 0
    End Function
End Class
