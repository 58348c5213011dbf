' Represents one ticket type with a key, a name, a unit price, a Carteira price and the
' Carteira_Activa flag, all set by the constructor.
Namespace DALDTOsSASE
Public Class DTOTipoBilhete
#Region "Vars"
    Private _PK_TipoBilhete As Integer
    Private _Tipo_Bilhete As String
    Private _Preco_Unitario As Double
    ''' <summary>
    ''' Independent of Preco_Unitario: nothing derives one price from the other, so a Carteira price
    ''' of 8.0 next to a unit price of 1.0 is kept as is.
    ''' </summary>
    Private _Preco_Carteira As Double
    ''' <summary>
    ''' Stored beside the price; the class does not clear or ignore Preco_Carteira when this flag is
    ''' False.
    ''' </summary>
    Private _Carteira_Activa As Boolean
#End Region

#Region "Gets/Sets"
    Public Property PK_TipoBilhete() As Integer
        Get
            Return _PK_TipoBilhete
        End Get
        Set(ByVal value As Integer)
            _PK_TipoBilhete = value
        End Set
    End Property
    Public Property Tipo_Bilhete() As String
        Get
            Return _Tipo_Bilhete
        End Get
        Set(ByVal value As String)
            _Tipo_Bilhete = value
        End Set
    End Property
    Public Property Preco_Unitario() As Double
        Get
            Return _Preco_Unitario
        End Get
        Set(ByVal value As Double)
            _Preco_Unitario = value
        End Set
    End Property
    Public Property Preco_Carteira() As Double
        Get
            Return _Preco_Carteira
        End Get
        Set(ByVal value As Double)
            _Preco_Carteira = value
        End Set
    End Property
    Public Property Carteira_Activa() As Boolean
        Get
            Return _Carteira_Activa
        End Get
        Set(ByVal value As Boolean)
            _Carteira_Activa = value
        End Set
    End Property
#End Region

#Region "Construtor"
    ''' <summary>
    ''' Both prices are Double and adjacent, so passing them in the wrong order compiles; the order
    ''' is unit price, then Carteira price.
    ''' </summary>
    Public Sub New(ByVal PKTipoBilhete As Integer, ByVal TipoBilhete As String, ByVal PrecoUnitario As Double, ByVal PrecoCarteira As Double, ByVal CarteiraActiva As Boolean)
        Me._PK_TipoBilhete = PKTipoBilhete
        Me._Tipo_Bilhete = TipoBilhete
        Me._Preco_Unitario = PrecoUnitario
        Me._Preco_Carteira = PrecoCarteira
        Me._Carteira_Activa = CarteiraActiva
    End Sub
#End Region
End Class
End Namespace
