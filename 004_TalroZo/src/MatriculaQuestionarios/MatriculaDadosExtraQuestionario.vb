' Holds extra enrolment questionnaire answers for one student and school year, plus a guardian's
' home and work address fields, which start as empty strings.
Imports InovarDal.QuestionariosCommonObjects

Namespace MatriculaQuestionarios
    Public Class MatriculaDadosExtra
        Inherits QQuestionarioRespostas

        Public Property Id As Integer
        Public Property PK_Aluno As Integer
        Public Property AnoLetivo As Integer

        ''' <summary>
        ''' Id is not set here, so a new instance keeps Id 0 and IsNew returns True until a positive
        ''' Id is assigned.
        ''' </summary>
        Public Sub New(pkAluno As Integer, anoLectivo As Integer, idQuestionario As String)
            Me.PK_Aluno = pkAluno
            Me.AnoLetivo = anoLectivo
            MyBase.IDQuestionario = idQuestionario
        End Sub

        ''' <summary>
        ''' Any Id of zero or below, such as -1, counts as new.
        ''' </summary>
        Public Function IsNew() As Boolean
            Return Me.Id <= 0
        End Function
    End Class

    Public Class MatriculaDadosEncEdu
        Public Property Morada As String
        Public Property MoradaTrabalho As String

        Public Property CodPostal As String
        Public Property CodPostalTrabalho As String

        Public Sub New()
            Morada = ""
            MoradaTrabalho = ""
            CodPostal = ""
            CodPostalTrabalho = ""
        End Sub
    End Class

    Public Class MatriculaDadosExtraQuestionario
        Inherits QQuestionario

    End Class
End Namespace
