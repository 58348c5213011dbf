Namespace DALDTOsSASE
''' <summary>
''' A product's stock situation at the end of a period: its name and unit cost.
''' </summary>
Public Class DTOProdutoExistencia
    Public Property Nome_Produto As String
    Public Property Preco_Unitario As Double
End Class
End Namespace
