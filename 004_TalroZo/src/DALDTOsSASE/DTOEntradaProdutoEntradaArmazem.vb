' Groups one entry record's scalar values with a list of DTOEntradaProdutoArmazem rows, so a
' caller can pass an entry and its per-row breakdown as one object. Every property is a plain
' field wrapper, and the single constructor fills all seven fields. Nothing here computes
' QuantidadeEntrada from the list or checks it against the rows' quantities.
Namespace DALDTOsSASE
    Public Class DTOEntradaProdutoEntradaArmazem
        Private _Pk_EntradaProduto As Integer
        Private _Fk_Produto As Integer
        Private _NomeProduto As String
        Private _FK_EncargoProduto As Integer
        Private _QuantidadeEntrada As Double
        ''' <summary>
        ''' Holds whatever reference is supplied: the list is not copied, so adds or removes made
        ''' through the caller's reference show up here, and a Nothing argument leaves this property
        ''' Nothing.
        ''' </summary>
        Private _EntradasProdutoArmazem As List(Of DTOEntradaProdutoArmazem)
        ''' <summary>
        ''' DateTime is a structure, so this can never be Nothing; a caller that has no date must
        ''' still pass some DateTime value.
        ''' </summary>
        Private _DataEntrada As DateTime

        Public Property Pk_EntradaProduto() As Integer
            Get
                Return _Pk_EntradaProduto
            End Get
            Set(ByVal value As Integer)
                _Pk_EntradaProduto = value
            End Set
        End Property

        Public Property Fk_Produto() As Integer
            Get
                Return _Fk_Produto
            End Get
            Set(ByVal value As Integer)
                _Fk_Produto = value
            End Set
        End Property

        Public Property NomeProduto() As String
            Get
                Return _NomeProduto
            End Get
            Set(ByVal value As String)
                _NomeProduto = value
            End Set
        End Property

        Public Property FK_EncargoProduto() As Integer
            Get
                Return _FK_EncargoProduto
            End Get
            Set(ByVal value As Integer)
                _FK_EncargoProduto = value
            End Set
        End Property

        Public Property QuantidadeEntrada() As Double
            Get
                Return _QuantidadeEntrada
            End Get
            Set(ByVal value As Double)
                _QuantidadeEntrada = value
            End Set
        End Property

        Public Property EntradasProdutoArmazem() As List(Of DTOEntradaProdutoArmazem)
            Get
                Return _EntradasProdutoArmazem
            End Get
            Set(ByVal value As List(Of DTOEntradaProdutoArmazem))
                _EntradasProdutoArmazem = value
            End Set
        End Property

        Public Property DataEntrada() As DateTime
            Get
                Return _DataEntrada
            End Get
            Set(ByVal value As DateTime)
                _DataEntrada = value
            End Set
        End Property


        ''' <summary>
        ''' The parameter order is id, product id, name, quantity, IDEncargoProduto, date, list.
        ''' This does not follow the field declaration order, so positional callers must match this
        ''' signature exactly.
        ''' </summary>
        Public Sub New(ByVal IDEntradaProduto As Integer, ByVal IDProduto As Integer, ByVal Produto As String, ByVal QuantidadeProdutoEntrada As Double, ByVal IDEncargoProduto As Integer, ByVal DataRDF As DateTime, ByVal EntradasArmazens As List(Of DTOEntradaProdutoArmazem))
            _Pk_EntradaProduto = IDEntradaProduto
            _Fk_Produto = IDProduto
            _NomeProduto = Produto
            _QuantidadeEntrada = QuantidadeProdutoEntrada
            _EntradasProdutoArmazem = EntradasArmazens
            _FK_EncargoProduto = IDEncargoProduto
            _DataEntrada = DataRDF

        End Sub
    End Class
End Namespace
