' Provides two IComparer implementations that order products by name with empty names first, plus
' several data carriers for a filter, a manual state, inventory movement lines and folio values
' grouped by period. The comparers can be handed to a sort such as List(Of T).Sort, which calls
' Compare repeatedly on pairs of items. The carriers only store what their constructors receive;
' none of them computes a total or checks a value. DTOFoliosPeriodos holds a list of
' DTOFolioValor, and each DTOFolioValor points at one DTOFolio, so a period's figures reach folio
' details through that chain.
Imports TalroZo.DALDTOsSASE

Namespace DALDTOsSASE
    Public Class ComparadorDTOListaProduto
        Implements IComparer(Of DTOProduto)

        ''' <summary>
        ''' Equal names return 0 first. Next, an empty name on either side decides the order. Only
        ''' after that does the string relation set by Option Compare apply. In Visual Basic a
        ''' Nothing string equals "" under =, so Nothing and empty names compare as equal and both
        ''' sort first; sorting "B", "", "A" gives "", "A", "B". Under Option Compare Binary,
        ''' "apple" sorts after "Banana" because lowercase character codes are higher. If x or y is
        ''' itself Nothing, reading Nome_Produto throws.
        ''' </summary>
        Public Function Compare(ByVal x As DTOProduto, ByVal y As DTOProduto) As Integer Implements System.Collections.Generic.IComparer(Of DTOProduto).Compare

            If (x.Nome_Produto = y.Nome_Produto) Then
                Return 0
            ElseIf (x.Nome_Produto = "") Then
                Return -1
            ElseIf (y.Nome_Produto = "") Then
                Return 1
            Else
                If (x.Nome_Produto > y.Nome_Produto) Then
                    Return 1
                ElseIf (x.Nome_Produto < y.Nome_Produto) Then
                    Return -1
                Else
                    Return 0

                End If
            End If

        End Function
    End Class

    Public Class ComparadorDTOListaProdutoExistencia
        Implements IComparer(Of DTOProdutoExistencia)

        ''' <summary>
        ''' Follows the same ordering as the comparer above, except that both names are first
        ''' upper-cased using the current culture. So "apple" and "APPLE" return 0, and "banana"
        ''' against "Apple" compares "BANANA" with "APPLE" and returns 1. Unlike the comparer above,
        ''' this one does not treat a Nothing name as empty: calling ToUpper on it throws
        ''' NullReferenceException during the sort.
        ''' </summary>
        Public Function Compare(ByVal x As DTOProdutoExistencia, ByVal y As DTOProdutoExistencia) As Integer Implements System.Collections.Generic.IComparer(Of DTOProdutoExistencia).Compare

            If (x.Nome_Produto.ToUpper() = y.Nome_Produto.ToUpper()) Then
                Return 0
            ElseIf (x.Nome_Produto.ToUpper() = "") Then
                Return -1
            ElseIf (y.Nome_Produto.ToUpper() = "") Then
                Return 1
            Else
                If (x.Nome_Produto.ToUpper() > y.Nome_Produto.ToUpper()) Then
                    Return 1
                ElseIf (x.Nome_Produto.ToUpper() < y.Nome_Produto.ToUpper()) Then
                    Return -1
                Else
                    Return 0

                End If
            End If

        End Function
    End Class



    ''' <summary>
    ''' Bundles a filter text with two independent flags; both flags can be True, or both False, and
    ''' nothing here defines what a given combination means.
    ''' </summary>
    Public Class DTODadosFiltro
        Private _TextoFiltro As String
        Private _Activo As Boolean
        Private _NaoActivo As Boolean

        Public Property TextoFiltro() As String
            Get
                Return _TextoFiltro
            End Get
            Set(ByVal value As String)
                _TextoFiltro = value
            End Set
        End Property

        Public Property Activo() As Boolean
            Get
                Return _Activo
            End Get
            Set(ByVal value As Boolean)
                _Activo = value
            End Set
        End Property
        Public Property NaoActivo() As Boolean
            Get
                Return _NaoActivo
            End Get
            Set(ByVal value As Boolean)
                _NaoActivo = value
            End Set
        End Property

        Public Sub New(ByVal txtFiltro As String, activo As Boolean, naoactivo As Boolean)
            _TextoFiltro = txtFiltro
            _Activo = activo
            _NaoActivo = naoactivo
        End Sub
    End Class

    Public Class DTOEstadoManual

        Private _IdEstado As Integer
        Private _Descricao As String
        Private _Activo As Boolean

        Public Property IdEstado() As Integer
            Get
                Return _IdEstado
            End Get
            Set(ByVal value As Integer)
                _IdEstado = value
            End Set
        End Property

        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property


        Public Property Activo() As Boolean
            Get
                Return _Activo
            End Get
            Set(ByVal value As Boolean)
                _Activo = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor writes the private fields directly, which is what stores descricao even
        ''' though that parameter hides the Descricao property here.
        ''' </summary>
        Public Sub New(ByVal idestado As Integer, descricao As String, activo As Boolean)

            _IdEstado = idestado
            _Descricao = descricao
            _Activo = activo


        End Sub
    End Class

    ''' <summary>
    ''' Carries every column of one movement line as caller-supplied values. ValorEntrada,
    ''' ValorSaida, CustoMedio and Total are not computed from the quantities or the price, so
    ''' changing QuantidadeEntrada later leaves them as they were.
    ''' </summary>
    Public Class DTOFichaInventario
        Private _Movimento_Entrada As Boolean
        Private _Data As DateTime
        Private _NumeroDocumento As String
        Private _NumeroFornecedor As String
        Private _Fornecedor As String
        Private _QuantidadeEmStok As Double
        Private _PrecoUnitarioEntrada As Double
        Private _ValorEntrada As Double
        Private _QuantidadeEntrada As Double
        Private _QuantidadeSaida As Double
        Private _TipoSaida As String
        Private _ValorSaida As Double
        Private _CustoMedio As Double
        Private _Total As Double
        ''' <summary>
        ''' VarPreco is a String rather than a number, so any formatting is done by whoever builds
        ''' the object.
        ''' </summary>
        Private _VarPreco As String
        Private _SaidaManual As Boolean
        Private _idSaidaProduto As Integer

        Public Property Movimento_Entrada() As Boolean
            Get
                Return _Movimento_Entrada
            End Get
            Set(ByVal value As Boolean)
                _Movimento_Entrada = value
            End Set
        End Property

        Public Property Data() As DateTime
            Get
                Return _Data
            End Get
            Set(ByVal value As DateTime)
                _Data = value
            End Set
        End Property


        Public Property NumeroDocumento() As String
            Get
                Return _NumeroDocumento
            End Get
            Set(ByVal value As String)
                _NumeroDocumento = value
            End Set
        End Property


        Public Property NumeroFornecedor() As String
            Get
                Return _NumeroFornecedor
            End Get
            Set(ByVal value As String)
                _NumeroFornecedor = value
            End Set
        End Property


        Public Property Fornecedor() As String
            Get
                Return _Fornecedor
            End Get
            Set(ByVal value As String)
                _Fornecedor = value
            End Set
        End Property


        Public Property QuantidadeEmStok() As Double
            Get
                Return _QuantidadeEmStok
            End Get
            Set(ByVal value As Double)
                _QuantidadeEmStok = value
            End Set
        End Property


        Public Property PrecoUnitarioEntrada() As Double
            Get
                Return _PrecoUnitarioEntrada
            End Get
            Set(ByVal value As Double)
                _PrecoUnitarioEntrada = value
            End Set
        End Property


        Public Property ValorEntrada() As Double
            Get
                Return _ValorEntrada
            End Get
            Set(ByVal value As Double)
                _ValorEntrada = value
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


        Public Property QuantidadeSaida() As Double
            Get
                Return _QuantidadeSaida
            End Get
            Set(ByVal value As Double)
                _QuantidadeSaida = value
            End Set
        End Property


        Public Property TipoSaida() As String
            Get
                Return _TipoSaida
            End Get
            Set(ByVal value As String)
                _TipoSaida = value
            End Set
        End Property


        Public Property ValorSaida() As Double
            Get
                Return _ValorSaida
            End Get
            Set(ByVal value As Double)
                _ValorSaida = value
            End Set
        End Property


        Public Property CustoMedio() As Double
            Get
                Return _CustoMedio
            End Get
            Set(ByVal value As Double)
                _CustoMedio = value
            End Set
        End Property


        Public Property Total() As Double
            Get
                Return _Total
            End Get
            Set(ByVal value As Double)
                _Total = value
            End Set
        End Property


        Public Property VarPreco() As String
            Get
                Return _VarPreco
            End Get
            Set(ByVal value As String)
                _VarPreco = value
            End Set
        End Property

        Public Property SaidaManual() As Boolean
            Get
                Return _SaidaManual
            End Get
            Set(ByVal value As Boolean)
                _SaidaManual = value
            End Set
        End Property

        Public Property idSaidaProduto() As Integer
            Get
                Return _idSaidaProduto
            End Get
            Set(ByVal value As Integer)
                _idSaidaProduto = value
            End Set
        End Property


        ''' <summary>
        ''' These two are auto-implemented and public despite the leading underscore, unlike the
        ''' field-backed properties above; the constructor sets them last.
        ''' </summary>
        Public Property _EntradaRelacaoNecessidades As Boolean
        Public Property _DescricaoMovimento As String

        ''' <summary>
        ''' Argument order does not follow field order: tipoSaida and valorsaida come right after
        ''' quantidadeEntrada, while the exit quantity qntSaida is passed later, after varPreco.
        ''' With several Double parameters in a row, a misordered positional call still compiles and
        ''' swaps the values.
        ''' </summary>
        Public Sub New(ByVal MovimentoEntrada As Boolean, ByVal data As DateTime, ByVal numeroDocumento As String, ByVal numeroFornecedor As String, ByVal fornecedor As String, ByVal quantidadeEmStok As Double, ByVal precoUnitarioEntrada As Double, ByVal valorEntrada As Double, ByVal quantidadeEntrada As Double, ByVal tipoSaida As String, ByVal valorsaida As Double _
                       , ByVal custoMedio As Double, ByVal total As Double, ByVal varPreco As String, ByVal qntSaida As Double, ByVal saidamanual As Boolean, ByVal idsaidaproduto As Integer, ByVal EntradaRelacaoNecessidades As Boolean, ByVal DescricaoMovimento As String)


            _Movimento_Entrada = MovimentoEntrada
            ' Parameters such as data and idsaidaproduto differ from the property names only by
            ' case, which Visual Basic ignores, so inside this constructor they hide the
            ' properties; writing the private fields is what stores the values.
            _Data = data
            _NumeroDocumento = numeroDocumento
            _NumeroFornecedor = numeroFornecedor
            _Fornecedor = fornecedor
            _QuantidadeEmStok = quantidadeEmStok
            _PrecoUnitarioEntrada = precoUnitarioEntrada
            _ValorEntrada = valorEntrada
            _QuantidadeEntrada = quantidadeEntrada
            _TipoSaida = tipoSaida
            _ValorSaida = valorsaida
            _CustoMedio = custoMedio
            _Total = total
            _VarPreco = varPreco
            _QuantidadeSaida = qntSaida
            _SaidaManual = saidamanual
            _idSaidaProduto = idsaidaproduto
            _EntradaRelacaoNecessidades = EntradaRelacaoNecessidades
            _DescricaoMovimento = DescricaoMovimento

        End Sub
    End Class

    ''' <summary>
    ''' Describes one folio through its classification strings and three linked ids, each stored
    ''' next to its description text; the constructor copies all twelve arguments in order.
    ''' </summary>
    Public Class DTOFolio

        Public Property PK_Folio As Integer                             'Id_Folio
        ''' <summary>
        ''' Tipo_Folio is a plain Integer, so values other than the two listed in its comment are
        ''' accepted without complaint.
        ''' </summary>
        Public Property Tipo_Folio As Integer                           '0-> Receita, 1-> Despesa
        Public Property Descricao_Folio As String
        Public Property Classificacao_Folio As String
        Public Property ClassifAlinea_Folio As String
        Public Property ClassifSubAlinea_Folio As String
        Public Property FK_Atividade As Integer
        Public Property Descricao_Atividade As String
        Public Property FK_FonteFinanciamento As Integer
        Public Property Descricao_FonteFinanciamento As String
        Public Property FK_ColunaCaixa As Integer
        Public Property Descricao_ColunaCaixa As String
        Public Sub New(PKFolio As Integer, TipoFolio As Integer, DescricaoFolio As String, ClassificacaoFolio As String, ClassifAlineaFolio As String, ClassifSubAlineaFolio As String, FKAtividade As Integer, DescricaoAtividade As String, FKFonteFinanciamento As Integer, DescricaoFonteFinanciamento As String, FKColunaCaixa As Integer, DescricaoColunaCaixa As String)
            Me.PK_Folio = PKFolio
            Me.Tipo_Folio = TipoFolio
            Me.Descricao_Folio = DescricaoFolio
            Me.Classificacao_Folio = ClassificacaoFolio
            Me.ClassifAlinea_Folio = ClassifAlineaFolio
            Me.ClassifSubAlinea_Folio = ClassifSubAlineaFolio
            Me.FK_Atividade = FKAtividade
            Me.Descricao_Atividade = DescricaoAtividade
            Me.FK_FonteFinanciamento = FKFonteFinanciamento
            Me.Descricao_FonteFinanciamento = DescricaoFonteFinanciamento
            Me.FK_ColunaCaixa = FKColunaCaixa
            Me.Descricao_ColunaCaixa = DescricaoColunaCaixa
        End Sub
    End Class

    ''' <summary>
    ''' Groups one period's number, a period value and that period's folio values. ValorPeriodo is
    ''' stored as passed and is not the sum of ListaFolios: with folios worth 10 and 15,
    ''' ValorPeriodo is still whatever the caller gave. The list is kept by reference, so later
    ''' changes made to the caller's list show up here.
    ''' </summary>
    Public Class DTOFoliosPeriodos
        Public Property Periodo As Integer
        Public Property ValorPeriodo As Double
        Public Property ListaFolios As List(Of DTOFolioValor)

        Public Sub New(Periodo As Integer, ValorPeriodo As Double, ListaFolios As List(Of DTOFolioValor))
            ' Me. is required because the parameters carry the same names as the properties.
            ' Without it, each line would assign a parameter to itself, leaving Periodo at 0,
            ' ValorPeriodo at 0 and ListaFolios as Nothing.
            Me.Periodo = Periodo
            Me.ValorPeriodo = ValorPeriodo
            Me.ListaFolios = ListaFolios
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a DTOFolio reference with FkClEconomica, its ClEconomica text and a Double amount. The
    ''' folio object is shared rather than copied, so several values can point at the same DTOFolio
    ''' and see each other's edits to it.
    ''' </summary>
    Public Class DTOFolioValor
        Public Property Folio As DTOFolio
        Public Property FkClEconomica As Integer
        Public Property ClEconomica As String
        Public Property Valor As Double
        Public Sub New(Folio As DTOFolio, FkClEconomica As Integer, ClEconomica As String, Valor As Double)
            ' As in DTOFoliosPeriodos, Me. is what makes these assignments reach the properties,
            ' since every parameter shares its property's name.
            Me.Folio = Folio
            Me.FkClEconomica = FkClEconomica
            Me.ClEconomica = ClEconomica
            Me.Valor = Valor
        End Sub
    End Class
End Namespace
