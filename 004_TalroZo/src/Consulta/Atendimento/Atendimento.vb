Namespace Consulta.Atendimento
''' <summary>
''' Horario and TemHorario are set independently, and neither is derived from the other.
''' </summary>
Public Class Atendimento
    Public Property ProfId As Integer
    Public Property Nome As String
    Public Property Contacto As String
    Public Property Horario As String
    Public Property TemHorario As Boolean
End Class
End Namespace
