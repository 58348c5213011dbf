' Plain settable record with a date, a Tempo string, a TipoFalta value and a TenhoModulos flag.
Namespace DTOConsultas
Public Class Falta
    Property Data As DateTime
    Property Tempo As String
    Property Tipo As TipoFalta
    Property TenhoModulos As Boolean
End Class
End Namespace
