' Holds an insurer's identification and contact fields. The two-argument constructor fills only Id
' and Nome and leaves the address, NIB and email fields Nothing.
Namespace DALDTOs
Public Class DTOSeguradora
    Public Property Id As Integer
    Public Property Nome As String
    Public Property NIB As String
    Public Property Email As String
    Public Property Morada1 As String
    Public Property Morada2 As String
    Public Property IdCodPostal As Integer


    Public Sub New()

    End Sub

    Public Sub New(ByVal Id As Integer, ByVal Nome As String)
        Me.Id = Id
        Me.Nome = Nome
    End Sub

End Class
End Namespace
