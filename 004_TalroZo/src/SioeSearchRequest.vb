''' <summary>
''' Search request body combining paging options with a reference date, universe and class ids, and
''' an entity NIPC filter.
''' </summary>
Public Class SioeSearchRequest
    Public Property pagination As SioeSearchPagination
    Public Property refDate As String
    Public Property universeTypeId As Integer
    Public Property classId As Integer
    Public Property nipc As String
End Class

''' <summary>
''' Page number, size and sort settings nested in the request.
''' </summary>
Public Class SioeSearchPagination
    Public Property pageNumber As Integer
    Public Property pageSize As Integer
    Public Property sortOrder As Integer
    Public Property sortField As String
End Class
