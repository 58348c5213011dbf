Namespace DALDTOs
''' <summary>
''' A school's allowed IP address range (GamaIP row), filled by column name.
''' </summary>
Public Class DTOGamaIP
    Public Property Pk_GamaIP As Integer
    Public Property Fk_Escola As Integer
    Public Property Descricao As String
    Public Property Inicio As String
    Public Property Fim As String
    Public Property IPFixo As Boolean
End Class
End Namespace
