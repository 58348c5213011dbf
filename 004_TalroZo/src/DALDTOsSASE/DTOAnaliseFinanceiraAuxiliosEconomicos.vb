' Carries one row of economic-aid amounts that belongs to a parent financial analysis through
' FK_AnaliseFinanceira. Each row has an integer type code with its description, a free-text
' 'other' entry with its amount, one Double per school level and bracket, and a Total. The single
' constructor takes every value positionally and writes each into its backing field or
' auto-property, so every instance starts fully populated; after that each value can be replaced
' on its own through its property. DTOAnaliseFinanceiraVerso gathers these rows in a list. Nothing
' here computes or validates, so consistency between the amounts and Total rests with whoever
' builds the object.
Namespace DALDTOsSASE
Public Class DTOAnaliseFinanceiraAuxiliosEconomicos
    ''' <summary>
    ''' Primary key of this row; FK_AnaliseFinanceira below links it to the parent analysis, and
    ''' neither is checked for zero or negative values.
    ''' </summary>
    Private _PK_AnaliseFinanceiraAuxiliosEconomicos As Integer
    Private _FK_AnaliseFinanceira As Integer
    ''' <summary>
    ''' Integer type code kept next to its text in _DescricaoTipo; the two are written separately
    ''' and nothing here keeps them matching.
    ''' </summary>
    Private _Tipo As Integer
    Private _DescricaoTipo As String
    ''' <summary>
    ''' Text describing the 'other' entry whose amount sits in _Outras; it holds Nothing if the
    ''' caller passes Nothing.
    ''' </summary>
    Private _DescricaoOutras As String
    Private _Outras As Double
    Private _PreEscolar As Double
    Private _PrimeiroCicloEcalaoA As Double
    Private _PrimeiroCicloEcalaoB As Double
    Private _SegundoCicloEcalaoA As Double
    Private _SegundoCicloEcalaoB As Double
    Private _TerceiroCicloEcalaoA As Double
    Private _TerceiroCicloEcalaoB As Double
    Private _SecundarioEscalaoA As Double
    Private _SecundarioEscalaoB As Double
    Private _SecundarioEscalaoC As Double
    ''' <summary>
    ''' Stored exactly as supplied: no member adds up the bracket amounts, so changing PreEscolar
    ''' from 10 to 15 through its setter leaves Total at whatever it held before.
    ''' </summary>
    Private _Total As Double

    ''' <summary>
    ''' The two C-bracket amounts for the second and third cycles are auto-properties, not private
    ''' fields with hand-written properties, so their underscore-prefixed names are the public names
    ''' callers use.
    ''' </summary>
    Public Property _SegundoCicloEscalaoC As Double
    Public Property _TerceiroCicloEscalaoC As Double

    Public Property PK_AnaliseFinanceiraAuxiliosEconomicos As Integer
        Get
            Return _PK_AnaliseFinanceiraAuxiliosEconomicos
        End Get
        Set(ByVal value As Integer)
            _PK_AnaliseFinanceiraAuxiliosEconomicos = value
        End Set
    End Property

    Public Property FK_AnaliseFinanceira As Integer
        Get
            Return _FK_AnaliseFinanceira
        End Get
        Set(ByVal value As Integer)
            _FK_AnaliseFinanceira = value
        End Set
    End Property

    Public Property Tipo As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal value As Integer)
            _Tipo = value
        End Set
    End Property

    Public Property DescricaoTipo As String
        Get
            Return _DescricaoTipo
        End Get
        Set(ByVal value As String)
            _DescricaoTipo = value
        End Set
    End Property

    Public Property DescricaoOutras As String
        Get
            Return _DescricaoOutras
        End Get
        Set(ByVal value As String)
            _DescricaoOutras = value
        End Set
    End Property
    Public Property Outras As Double
        Get
            Return _Outras
        End Get
        Set(ByVal value As Double)
            _Outras = value
        End Set
    End Property
    Public Property PreEscolar As Double
        Get
            Return _PreEscolar
        End Get
        Set(ByVal value As Double)
            _PreEscolar = value
        End Set
    End Property

    Public Property PrimeiroCicloEcalaoA As Double
        Get
            Return _PrimeiroCicloEcalaoA
        End Get
        Set(ByVal value As Double)
            _PrimeiroCicloEcalaoA = value
        End Set
    End Property

    Public Property PrimeiroCicloEcalaoB As Double
        Get
            Return _PrimeiroCicloEcalaoB
        End Get
        Set(ByVal value As Double)
            _PrimeiroCicloEcalaoB = value
        End Set
    End Property

    Public Property SegundoCicloEcalaoA As Double
        Get
            Return _SegundoCicloEcalaoA
        End Get
        Set(ByVal value As Double)
            _SegundoCicloEcalaoA = value
        End Set
    End Property

    Public Property SegundoCicloEcalaoB As Double
        Get
            Return _SegundoCicloEcalaoB
        End Get
        Set(ByVal value As Double)
            _SegundoCicloEcalaoB = value
        End Set
    End Property

    Public Property TerceiroCicloEcalaoA As Double
        Get
            Return _TerceiroCicloEcalaoA
        End Get
        Set(ByVal value As Double)
            _TerceiroCicloEcalaoA = value
        End Set
    End Property

    Public Property TerceiroCicloEcalaoB As Double
        Get
            Return _TerceiroCicloEcalaoB
        End Get
        Set(ByVal value As Double)
            _TerceiroCicloEcalaoB = value
        End Set
    End Property

    Public Property SecundarioEscalaoA As Double
        Get
            Return _SecundarioEscalaoA
        End Get
        Set(ByVal value As Double)
            _SecundarioEscalaoA = value
        End Set
    End Property

    Public Property SecundarioEscalaoB As Double
        Get
            Return _SecundarioEscalaoB
        End Get
        Set(ByVal value As Double)
            _SecundarioEscalaoB = value
        End Set
    End Property

    Public Property SecundarioEscalaoC As Double
        Get
            Return _SecundarioEscalaoC
        End Get
        Set(ByVal value As Double)
            _SecundarioEscalaoC = value
        End Set
    End Property

    Public Property Total As Double
        Get
            Return _Total
        End Get
        Set(ByVal value As Double)
            _Total = value
        End Set
    End Property

    ''' <summary>
    ''' Only constructor, so there is no parameterless form. Arguments do not follow field order:
    ''' descricaoTipo comes after Total and the two C-bracket amounts come last, so a positional
    ''' caller must match this sequence exactly. Since most parameters are Doubles, two swapped
    ''' amounts still compile and end up in the wrong properties.
    ''' </summary>
    Public Sub New(PK_AnaliseFinanceiraAuxiliosEconomicos As Integer, FK_AnaliseFinanceira As Integer, Tipo As Integer, DescricaoOutras As String, Outras As Double, PreEscolar As Double, PrimeiroCicloEcalaoA As Double, PrimeiroCicloEcalaoB As Double, SegundoCicloEcalaoA As Double, SegundoCicloEcalaoB As Double, TerceiroCicloEcalaoA As Double, TerceiroCicloEcalaoB As Double, SecundarioEscalaoA As Double, SecundarioEscalaoB As Double, SecundarioEscalaoC As Double, Total As Double, descricaoTipo As String, SegundoCicloEscalaoC As Double, TerceiroCicloEscalaoC As Double)
        _PK_AnaliseFinanceiraAuxiliosEconomicos = PK_AnaliseFinanceiraAuxiliosEconomicos
        _FK_AnaliseFinanceira = FK_AnaliseFinanceira
        _Tipo = Tipo
        _DescricaoOutras = DescricaoOutras
        _Outras = Outras
        _PreEscolar = PreEscolar
        _PrimeiroCicloEcalaoA = PrimeiroCicloEcalaoA
        _PrimeiroCicloEcalaoB = PrimeiroCicloEcalaoB
        _SegundoCicloEcalaoA = SegundoCicloEcalaoA
        _SegundoCicloEcalaoB = SegundoCicloEcalaoB
        _TerceiroCicloEcalaoA = TerceiroCicloEcalaoA
        _TerceiroCicloEcalaoB = TerceiroCicloEcalaoB
        _SecundarioEscalaoA = SecundarioEscalaoA
        _SecundarioEscalaoB = SecundarioEscalaoB
        _SecundarioEscalaoC = SecundarioEscalaoC
        _Total = Total
        _DescricaoTipo = descricaoTipo
        ' These lines assign through the auto-properties; the parameters lack the leading
        ' underscore, so the names do not clash and no Me. qualifier is needed.
        _SegundoCicloEscalaoC = SegundoCicloEscalaoC
        _TerceiroCicloEscalaoC = TerceiroCicloEscalaoC
    End Sub
End Class
End Namespace
