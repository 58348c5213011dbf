Namespace MatriculaQuestionarios
''' <summary>
''' Default questionnaire for profissional. The other level classes repeat the same base call, so
''' changes here do not reach them.
''' </summary>
Public Class DefaultQuestionarioProfessional : Inherits DefaultQuestionarioBase

#Region "Atributos"

    ''' <summary>
    ''' This value differs from the one in each other level class.
    ''' </summary>
    Const UIDDEFAULT As String = "0D34D9D8-0E63-4C6D-9D6D-C032AE90D258"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Obtem o questionário default para o ensino profissional preenchido
    ''' </summary>
    Public Shared Function GetQuestionarioDefault(ByVal nivelEnsino As EnsinoBasico.NivelEnsino, anoLectivo As Integer) As MatriculaDadosExtraQuestionario

        'NEE interditos a QT => para não ir buscar os itens dos QT em GetQuestionarioComSeccoesDefault
        Return GetQuestionarioComSeccoesDefault(nivelEnsino, anoLectivo, 0, True)

    End Function

#End Region
End Class
End Namespace
