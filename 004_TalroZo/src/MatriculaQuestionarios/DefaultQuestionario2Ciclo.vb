Namespace MatriculaQuestionarios
''' <summary>
''' Default questionnaire for the 2.º ciclo. The other level classes repeat the same base call, so
''' changes here do not reach them.
''' </summary>
Public Class DefaultQuestionario2Ciclo : Inherits DefaultQuestionarioBase

#Region "Atributos"

    ''' <summary>
    ''' This value differs from the one in each other level class.
    ''' </summary>
    Const UIDDEFAULT As String = "375A5EF9-9972-42FD-9475-D40166E1F2F6"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Obtem o questionário default para o 2.º ciclo do ensino básico preenchido
    ''' </summary>
    Public Shared Function GetQuestionarioDefault(ByVal nivelEnsino As EnsinoBasico.NivelEnsino, anoLectivo As Integer) As MatriculaDadosExtraQuestionario

        'NEE interditos a QT => para não ir buscar os itens dos QT em GetQuestionarioComSeccoesDefault
        Return GetQuestionarioComSeccoesDefault(nivelEnsino, anoLectivo, 0, True)

    End Function

#End Region

End Class
End Namespace
