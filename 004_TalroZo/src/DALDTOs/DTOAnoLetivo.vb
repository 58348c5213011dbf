' Holds a key, a numeric year and a text school year.
Namespace DALDTOs
    Public Class DTOAnoLetivo
        Public Property Pk_AnoLectivo As Integer
        Public Property Ano As Integer
        Public Property AnoLectivo As String

        Public Sub New()

        End Sub
    End Class
End Namespace
