Namespace DALDTOs
''' <summary>
''' A postal code split as the addresses print it: "CP4-CP3 Localidade".
''' </summary>
Public Class DTOCodigoPostal
    Public Property CP3 As String
    Public Property CP4 As String
    Public Property Localidade As String

    Public Sub New(cp3 As String, cp4 As String, localidade As String)
        Me.CP3 = cp3
        Me.CP4 = cp4
        Me.Localidade = localidade
    End Sub
End Class
End Namespace
