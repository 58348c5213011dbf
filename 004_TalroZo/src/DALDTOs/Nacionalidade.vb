' Both text properties start as empty strings instead of Nothing, and the key starts at 0.
Namespace DALDTOs
    Public Class Nacionalidade
        Public Property PK_Nacionalidade() As Integer
        Public Property Nacionalidade() As String = ""
        Public Property Sigla() As String = ""
    End Class

End Namespace
