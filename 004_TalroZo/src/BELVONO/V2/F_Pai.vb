' Like F_Mae, inherits the FiliacaoBase columns unchanged but maps them to a separate table.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2
Public Class F_Pai
    Inherits FiliacaoBase

End Class
End Namespace
