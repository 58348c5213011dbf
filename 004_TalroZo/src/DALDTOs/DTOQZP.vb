Namespace DALDTOs
''' <summary>
''' A teachers' placement zone (QZP): its codes (current and of 2014), number and name.
''' </summary>
Public Class DTOQZP

    Public Property _IDQZP As Integer
    Public Property _CodigoQZP As String
    Public Property _CodigoQZP2014 As String
    Public Property CodQZP As String
    Public Property _NumeroQZP As String
    Public Property QZP As String

End Class

End Namespace
