' Plain data holder for one day's Tempos, Horas and MeioDia values, with HoraInicio and HoraFim
' kept as text, not times.
Namespace DALDTOs
Public Class DTOOcupacaoDiaFalta
    Public Property Dia As DateTime
    Public Property Tempos As Integer
    Public Property Horas As Integer
    Public Property MeioDia As Boolean

    Public Property HoraInicio As String
    Public Property HoraFim As String
End Class
End Namespace
