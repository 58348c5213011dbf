Namespace DALDTOs
    ''' <summary>
    ''' A pre-registration of a student in a course.
    ''' </summary>
    Public Class DTOAlunosPreInscricao

        Public Property Nome As String
        Public Property FK_Curso As Integer
        Public Property Curso As String
        Public Property PK_PreInscricaoAluno As Integer

        ''' <summary>
        ''' Each argument goes to the property of the same name. FK_Curso and Curso are stored side
        ''' by side, and nothing here checks that the course name matches the key.
        ''' </summary>
        Public Sub New(ByVal Nome As String, ByVal FK_Curso As Integer, ByVal Curso As String, ByVal PK_PreInscricaoAluno As Integer)
            Me.Nome = Nome
            Me.FK_Curso = FK_Curso
            Me.Curso = Curso
            Me.PK_PreInscricaoAluno = PK_PreInscricaoAluno
        End Sub

    End Class
End Namespace
