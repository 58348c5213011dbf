' Holds a staff member's dispensation situation with its contract and total hours. Numbers default
' to zero and the description to an empty string.
Namespace DALDTOs
Public Class DTOPessoalDispensaSituacoes
    Public Property ID As Integer = 0
    Public Property IDMEDispensaSituacoes As Integer = 0
    Public Property HorasContrato As Double = 0
    Public Property HorasTotal As Double = 0
    Public Property IdPessoal As Integer = 0
    Public Property DispensaSituacao As String = ""

End Class
End Namespace
