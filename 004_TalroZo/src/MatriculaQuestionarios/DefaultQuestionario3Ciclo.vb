Namespace MatriculaQuestionarios
''' <summary>
''' Default questionnaire for the 3.º ciclo. The other level classes repeat the same base call, so
''' changes here do not reach them.
''' </summary>
Public Class DefaultQuestionario3Ciclo : Inherits DefaultQuestionarioBase

#Region "Atributos"

    ''' <summary>
    ''' This value differs from the one in each other level class.
    ''' </summary>
    Const UIDDEFAULT As String = "83C92178-ED4E-42EF-B740-D944870C3694"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Obtem o questionário default para o 3.º ciclo do ensino básico preenchido
    ''' </summary>
    Public Shared Function GetQuestionarioDefault(ByVal nivelEnsino As EnsinoBasico.NivelEnsino, anoLectivo As Integer) As MatriculaDadosExtraQuestionario

        'NEE interditos a QT => para não ir buscar os itens dos QT em GetQuestionarioComSeccoesDefault
        Return GetQuestionarioComSeccoesDefault(nivelEnsino, anoLectivo, 0, True)

    End Function

#End Region

End Class
End Namespace
