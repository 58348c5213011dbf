' Plain data holder for a header record: an integer Processo, the texts Nome and TurmaSituacao,
' and a TemFoto flag.
Namespace DALDTOs
Public Class DTOAlunoCabecalho
    Public Property Processo As Integer
    Public Property Nome As String
    Public Property TurmaSituacao As String
    Public Property TemFoto As Boolean
End Class
End Namespace
