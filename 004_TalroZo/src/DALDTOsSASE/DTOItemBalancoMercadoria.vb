Namespace DALDTOsSASE
''' <summary>
''' One sector's line (canteen, buffet or stationery) of DTOBalancoMercadorias.
''' </summary>
Public Class DTOItemBalancoMercadoria
End Class
End Namespace
