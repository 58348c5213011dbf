Namespace DALDTOs
''' <summary>
''' A cost centre: its code and description.
''' </summary>
Public Class DTOCentroCustos

    Public Property Id As Integer
    Public Property Codigo As String
    Public Property Descricao As String

End Class

End Namespace
