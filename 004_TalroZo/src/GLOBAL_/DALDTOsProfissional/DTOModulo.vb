' Plain holder for one id and two texts; NumeroModulo is a string.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOModulo
    Public Property idModulo As Integer
    Public Property NumeroModulo As String
    Public Property Modulo As String
End Class
End Namespace
