' Holds one row's identifiers, a stored name and two Double quantities, all filled by one
' constructor. The properties wrap private fields, except FK_SaidaProduto, which is
' auto-implemented; in both cases a read returns exactly what was last assigned, with no
' conversion.
Namespace DALDTOsSASE
    Public Class DTOEntradaProdutoArmazem
        Private _PK_EntradaProdutoArmazem As Integer
        Private _FK_ProdutoEntrada As Integer
        Private _FK_Armazem As Integer
        Private _Nome_Armazem As String
        ''' <summary>
        ''' Quantidade and QuantidadeInicial are kept independently; nothing here derives one from
        ''' the other or keeps them in step when either is set later.
        ''' </summary>
        Private _Quantidade As Double
        Private _QuantidadeInicial As Double

        Public Property FK_SaidaProduto As Integer

        Public Property PK_EntradaProdutoArmazem() As Integer
            Get
                Return _PK_EntradaProdutoArmazem
            End Get
            Set(ByVal value As Integer)
                _PK_EntradaProdutoArmazem = value
            End Set
        End Property

        Public Property FK_ProdutoEntrada() As Integer
            Get
                Return _FK_ProdutoEntrada
            End Get
            Set(ByVal value As Integer)
                _FK_ProdutoEntrada = value
            End Set
        End Property

        Public Property FK_Armazem() As Integer
            Get
                Return _FK_Armazem
            End Get
            Set(ByVal value As Integer)
                _FK_Armazem = value
            End Set
        End Property

        Public Property Nome_Armazem() As String
            Get
                Return _Nome_Armazem
            End Get
            Set(ByVal value As String)
                _Nome_Armazem = value
            End Set
        End Property

        Public Property Quantidade() As Double
            Get
                Return _Quantidade
            End Get
            Set(ByVal value As Double)
                _Quantidade = value
            End Set
        End Property

        Public Property QuantidadeInicial() As Double
            Get
                Return _QuantidadeInicial
            End Get
            Set(ByVal value As Double)
                _QuantidadeInicial = value
            End Set
        End Property

        ''' <summary>
        ''' Argument order differs from property order, since IDArmazem comes second and
        ''' IDProdutoEntrada third, so New(1, 7, 3, 2.5, "A", 0, 2.5) yields FK_Armazem = 7 and
        ''' FK_ProdutoEntrada = 3.
        ''' </summary>
        Public Sub New(ByVal IDEntradaProdutoArmazem As Integer, ByVal IDArmazem As Integer, ByVal IDProdutoEntrada As Integer, ByVal QuatidadeEntrada As Double, ByVal DescricaoArmazem As String, ByVal idsaidaproduto As Integer, ByVal QuantInicial As Double)
            _PK_EntradaProdutoArmazem = IDEntradaProdutoArmazem
            _FK_Armazem = IDArmazem
            _FK_ProdutoEntrada = IDProdutoEntrada
            _Quantidade = QuatidadeEntrada
            _Nome_Armazem = DescricaoArmazem
            ' These last two are set through the public properties rather than the fields, which
            ' has the same effect with these plain setters.
            FK_SaidaProduto = idsaidaproduto
            QuantidadeInicial = QuantInicial
        End Sub
    End Class
End Namespace
