' Holds one pedagogical parallel entry as an id, a text code and a description, each read and
' written directly. The constructor gives 0 and empty strings, so nothing reads as Nothing on a
' fresh instance.
Namespace DALDTOs
    Public Class DTOParalelismoPedagogico
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        ''' <summary>
        ''' Code is text rather than a number, so leading zeros are kept as given.
        ''' </summary>
        Public Property Codigo() As String
            Get
                Return _Codigo
            End Get
            Set(ByVal value As String)
                _Codigo = value
            End Set
        End Property
        Private _Codigo As String

        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property
        Private _Descricao As String

        Public Sub New()
            Id = 0
            Codigo = ""
            Descricao = ""
        End Sub
    End Class
End Namespace
