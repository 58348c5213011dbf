' Lookup row that F_Docencia.IdConcelho references; its key has no AutoIncrement, so callers must
' assign IdConcelho themselves.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2
Public Class D_ConcelhoDocencia
    <PrimaryKey()>
    Public Property IdConcelho As Integer
    <StringLength(255)>
    Public Property Concelho As String
    Public Property Ordem As Integer
End Class
End Namespace
