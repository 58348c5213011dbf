' Mother's filiation row, with every column inherited from FiliacaoBase.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
  Public Class F_Mae
    Inherits FiliacaoBase

  End Class
End Namespace
