Namespace MatriculaQuestionarios
''' <summary>
''' Default questionnaire for secundário. The other level classes repeat the same base call, so
''' changes here do not reach them.
''' </summary>
Public Class DefaultQuestionarioSecundario : Inherits DefaultQuestionarioBase

#Region "Atributos"

    ''' <summary>
    ''' This value differs from the one in each other level class.
    ''' </summary>
    Const UIDDEFAULT As String = "44824412-3412-444D-A4B0-84DC2B7EBA2F"

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Obtem o questionário default para o ensino secundario preenchido
    ''' </summary>
    Public Shared Function GetQuestionarioDefault(ByVal nivelEnsino As EnsinoBasico.NivelEnsino, anoLectivo As Integer) As MatriculaDadosExtraQuestionario

        'NEE interditos a QT => para não ir buscar os itens dos QT em GetQuestionarioComSeccoesDefault
        Return GetQuestionarioComSeccoesDefault(nivelEnsino, anoLectivo, 0, True)

    End Function

#End Region

End Class
End Namespace
