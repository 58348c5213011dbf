Namespace DALDTOsSASE
''' <summary>
''' One sector's line (canteen, buffet or stationery) of DTOBalancoMercadorias.
''' </summary>
Partial Public Class DTOItemBalancoMercadoria
End Class
End Namespace
