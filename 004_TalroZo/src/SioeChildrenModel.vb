''' <summary>
''' Parâmetros de paginação para a API SIOE
''' </summary>
Public Class SioeChildrenPagination
    Public Property pageNumber As Integer
    Public Property pageSize As Integer
    Public Property sortOrder As Integer
End Class

''' <summary>
''' Pedido de entidades filhas à API SIOE
''' </summary>
Public Class SioeChildrenRequest
    ''' <summary>
    ''' Property names are serialized as written, so their casing, including classID, is the
    ''' JSON field name.
    ''' </summary>
    Public Property id As Integer
    Public Property sioeCode As String
    Public Property refDate As String
    Public Property classID As Integer
    Public Property pagination As SioeChildrenPagination
    Public Property all As Boolean
End Class
