' Adds no members; maps the FiliacaoBase columns unchanged to its own table.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2
Public Class F_Mae
    Inherits FiliacaoBase

End Class
End Namespace
