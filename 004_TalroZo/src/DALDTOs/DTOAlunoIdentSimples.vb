' The pupil DTOs the letters' view model (OficiosViewModel) declared, in a file of their own.
Namespace DALDTOs

    Public Class DTOAlunoIdentSimples
        ''' <summary>
        ''' Sets Nome to an empty string rather than Nothing, so a new instance has a name to read
        ''' before anything assigns one.
        ''' </summary>
        Public Sub New()
            Me.Nome = ""
        End Sub
        Public Property IdAluno As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property NumeroOrdem As Integer
    End Class

    Public Class DTOAlunoMatriculaSimples
        Inherits DTOAlunoIdentSimples
        Public Sub New()
            ' Calling the base constructor gives enrolment rows the same empty-string default for
            ' Nome.
            MyBase.New()
        End Sub


        Public Property IdMatricula As Integer

    End Class
    Public Class DTOContactosUrgentesAluno
        ''' <summary>
        ''' Nothing is set here, so Parentesco, NomeContacto and Contacto stay Nothing until
        ''' assigned.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Property PK_ContactosUrgentesAluno As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Parentesco As Integer
        Public Property Parentesco As String
        Public Property NomeContacto As String
        Public Property Contacto As String
    End Class
End Namespace
