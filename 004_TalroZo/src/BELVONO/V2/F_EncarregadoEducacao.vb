' Adds IdParentesco, which declares no foreign key, and IdFreguesiaResidencia, which references
' D_Freguesia, to the inherited FiliacaoBase columns.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2
Public Class F_EncarregadoEducacao
    Inherits FiliacaoBase

    Public Property IdParentesco As Integer
    <References(GetType(D_Freguesia))>
    Public Property IdFreguesiaResidencia As Integer
End Class
End Namespace
