' Municipality dimension row for teacher data, keyed by municipality code, with a display name and
' sort order.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_ConcelhoDocencia
  <PrimaryKey>
  Public Property IdConcelho As Int32
  <StringLength(255)>
  Public Property Concelho As String
  Public Property Ordem As Int32

End Class
End Namespace
