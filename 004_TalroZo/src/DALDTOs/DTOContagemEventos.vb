' Holds a count of events and their combined duration in hours.
Namespace DALDTOs

Public Class DTOContagemEventos
    Public Property NumeroEventos As Integer
    Public Property DuracaoTotalEmHoras As Double
End Class

End Namespace
