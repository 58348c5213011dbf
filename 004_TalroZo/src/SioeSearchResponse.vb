''' <summary>
''' One entity found by a search, and the response holding the page's items and total count.
''' </summary>
Public Class SioeEntityItem
    Public Property sioeCode As String
    Public Property name As String
    Public Property entityID As Integer
End Class

Public Class SioeSearchResponse
    Public Property items As List(Of SioeEntityItem)
    Public Property totalCount As Integer
End Class
