' Extends the shared questionnaire type with an integer Tipo.
Namespace DL54
    Public Class DL54_Questionario
        Inherits GalmelioDal.QuestionariosCommonObjects.QQuestionario
        Property Tipo As Integer
    End Class
End Namespace
