Namespace DALDTOs
''' <summary>
''' One work-placement protocol of a company (D_Protocolos), read by column name.
''' </summary>
Public Class DTOProtocoloPorEmpresa
    Public Property PK_Protocolo As Integer
    Public Property FK_Empresa As Integer
    Public Property Protocolo As String
End Class

End Namespace
