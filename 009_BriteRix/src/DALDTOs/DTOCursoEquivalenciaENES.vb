Namespace DALDTOs
    ''' <summary>
    ''' A course with its code in the national exams (ENES).
    ''' </summary>
    Public Class DTOCursoEquivalenciaENES

        Public Property PK_Curso As Integer
        Public Property Nome As String
        Public Property CodigoENES As String

        Public Sub New(ByVal PK_Curso As Integer, ByVal Nome As String, ByVal CodigoENES As String)
            Me.PK_Curso = PK_Curso
            Me.Nome = Nome
            Me.CodigoENES = CodigoENES
        End Sub

    End Class
End Namespace
