' Plain data holder for an absence-request fault type, filled once through the constructor with
' key, article and description.
Namespace DALDTOsPESSOAL
Public Class DTOTipoFaltaPedidoAusencia

    'Método: Construtor para criar objectos DTO. 
    Public Sub New(PK As String, Artigo As String, Descricao As String)
        _PK = PK
        _Artigo = Artigo
        _Descricao = Descricao
    End Sub

    Public Property _PK As String

    Public Property _Artigo As String

    Public Property _Descricao As String

End Class
End Namespace
