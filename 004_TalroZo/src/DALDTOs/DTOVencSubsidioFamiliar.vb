' Holds one family-allowance breakdown tied to a pay record through FK_Vencimento. It keeps the
' escalão, child counts per group with matching amounts, single amounts for monoparental,
' additional and bolsa, and retroactive sums for the current and earlier years. No total is
' computed and no value is checked. Callers fill the whole object through the positional
' constructor, whose argument order differs from the order the properties are declared in.
Namespace DALDTOs
Public Class DTOVencSubsidioFamiliar
    Private _PK_VencSubsidioFamiliar As Integer
    Public Property PK_VencSubsidioFamiliar() As Integer
        Get
            Return _PK_VencSubsidioFamiliar
        End Get
        Set(ByVal value As Integer)
            _PK_VencSubsidioFamiliar = value
        End Set
    End Property

    Private _FK_Vencimento As Integer
    Public Property FK_Vencimento() As Integer
        Get
            Return _FK_Vencimento
        End Get
        Set(ByVal value As Integer)
            _FK_Vencimento = value
        End Set
    End Property

    ''' <summary>
    ''' Escalao_Abono is a bare Integer, and no range is enforced here.
    ''' </summary>
    Private _Escalao_Abono As Integer
    Public Property Escalao_Abono() As Integer
        Get
            Return _Escalao_Abono
        End Get
        Set(ByVal value As Integer)
            _Escalao_Abono = value
        End Set
    End Property

    Private _Valor_Gravidez As Double
    Public Property Valor_Gravidez() As Double
        Get
            Return _Valor_Gravidez
        End Get
        Set(ByVal value As Double)
            _Valor_Gravidez = value
        End Set
    End Property

    ''' <summary>
    ''' Counts and amounts come in pairs such as Filhos_Menor12Meses with Valor_FilhosMenor12.
    ''' Nothing multiplies or cross-checks them, so 2 children with a value of 0.0 is stored as
    ''' given.
    ''' </summary>
    Private _Filhos_Menor12Meses As Integer
    Public Property Filhos_Menor12Meses() As Integer
        Get
            Return _Filhos_Menor12Meses
        End Get
        Set(ByVal value As Integer)
            _Filhos_Menor12Meses = value
        End Set
    End Property

    Private _Valor_FilhosMenor12 As Double
    Public Property Valor_FilhosMenor12() As Double
        Get
            Return _Valor_FilhosMenor12
        End Get
        Set(ByVal value As Double)
            _Valor_FilhosMenor12 = value
        End Set
    End Property

    ''' <summary>
    ''' Maior12Menor36 is declared before Maior12Meses here, but the constructor takes the
    ''' Maior12Meses pair first.
    ''' </summary>
    Private _Filhos_Maior12Menor36 As Integer
    Public Property Filhos_Maior12Menor36() As Integer
        Get
            Return _Filhos_Maior12Menor36
        End Get
        Set(ByVal value As Integer)
            _Filhos_Maior12Menor36 = value
        End Set
    End Property

    Private _Valor_Maior12Menor36 As Double
    Public Property Valor_Maior12Menor36() As Double
        Get
            Return _Valor_Maior12Menor36
        End Get
        Set(ByVal value As Double)
            _Valor_Maior12Menor36 = value
        End Set
    End Property

    Private _Filhos_Maior12Meses As Integer
    Public Property Filhos_Maior12Meses() As Integer
        Get
            Return _Filhos_Maior12Meses
        End Get
        Set(ByVal value As Integer)
            _Filhos_Maior12Meses = value
        End Set
    End Property

    Private _Valor_FilhosMaior12 As Double
    Public Property Valor_FilhosMaior12() As Double
        Get
            Return _Valor_FilhosMaior12
        End Get
        Set(ByVal value As Double)
            _Valor_FilhosMaior12 = value
        End Set
    End Property

    ''' <summary>
    ''' Filhos_Def and Valor_FilhosDef form another count/amount pair that is stored without any
    ''' link between the two.
    ''' </summary>
    Private _Filhos_Def As Integer
    Public Property Filhos_Def() As Integer
        Get
            Return _Filhos_Def
        End Get
        Set(ByVal value As Integer)
            _Filhos_Def = value
        End Set
    End Property

    Private _Valor_FilhosDef As Double
    Public Property Valor_FilhosDef() As Double
        Get
            Return _Valor_FilhosDef
        End Get
        Set(ByVal value As Double)
            _Valor_FilhosDef = value
        End Set
    End Property

    ''' <summary>
    ''' Valor_RegimeMonoparental, Montante_Adicional and Valor_Bolsa are single amounts that are not
    ''' tied to any child count.
    ''' </summary>
    Private _Valor_RegimeMonoparental As Double
    Public Property Valor_RegimeMonoparental() As Double
        Get
            Return _Valor_RegimeMonoparental
        End Get
        Set(ByVal value As Double)
            _Valor_RegimeMonoparental = value
        End Set
    End Property

    ''' <summary>
    ''' Amounts are Double, so sums may carry binary rounding; for example, 0.1 + 0.2 gives
    ''' 0.30000000000000004. This class does no rounding.
    ''' </summary>
    Private _Montante_Adicional As Double
    Public Property Montante_Adicional() As Double
        Get
            Return _Montante_Adicional
        End Get
        Set(ByVal value As Double)
            _Montante_Adicional = value
        End Set
    End Property

    Private _Valor_Bolsa As Double
    Public Property Valor_Bolsa() As Double
        Get
            Return _Valor_Bolsa
        End Get
        Set(ByVal value As Double)
            _Valor_Bolsa = value
        End Set
    End Property

    ''' <summary>
    ''' Retroactivo_Ano and Retroactivo_AnosAnteriores are kept apart, and nothing here adds them to
    ''' the other amounts.
    ''' </summary>
    Private _Retroactivo_Ano As Double
    Public Property Retroactivo_Ano() As Double
        Get
            Return _Retroactivo_Ano
        End Get
        Set(ByVal value As Double)
            _Retroactivo_Ano = value
        End Set
    End Property

    Private _Retroactivo_AnosAnteriores As Double
    Public Property Retroactivo_AnosAnteriores() As Double
        Get
            Return _Retroactivo_AnosAnteriores
        End Get
        Set(ByVal value As Double)
            _Retroactivo_AnosAnteriores = value
        End Set
    End Property


    ''' <summary>
    ''' The parameters run FilhosMaior12Meses, ValorFilhosMaior12, then FilhosMaior12Menor36,
    ''' ValorFilhosMaior12Menor36, each pair being Integer and Double. A positional call written in
    ''' property order still compiles but swaps the groups: passing 1, 30.0, 2, 50.0 meaning
    ''' Maior12Menor36 first puts 1 and 30.0 into Filhos_Maior12Meses. Named arguments avoid this.
    ''' </summary>
    Public Sub New(ByVal PKVencSubsidioFamiliar As Integer, ByVal FKVencimento As Integer, ByVal EscalaoAbono As Integer, ByVal ValorGravidez As Double, ByVal FilhosMenor12Meses As Integer, ByVal ValorFilhosMenor12 As Double, ByVal FilhosMaior12Meses As Integer, ByVal ValorFilhosMaior12 As Double, ByVal FilhosMaior12Menor36 As Integer, _
                   ByVal ValorFilhosMaior12Menor36 As Double, ByVal FilhosDef As Integer, ByVal ValorFilhosDef As Double, ByVal ValorRegimeMonoparental As Double, ByVal MontanteAdicional As Double, ByVal ValorBolsa As Double, _
                   ByVal RetroactivoAno As Double, ByVal RetroactivoAnosAnteriores As Double)

        ' Each line writes a backing field directly, bypassing the setters.
        _PK_VencSubsidioFamiliar = PKVencSubsidioFamiliar
        _FK_Vencimento = FKVencimento
        _Escalao_Abono = EscalaoAbono
        _Valor_Gravidez = ValorGravidez
        _Filhos_Menor12Meses = FilhosMenor12Meses
        _Valor_FilhosMenor12 = ValorFilhosMenor12
        ' Assignments follow property order, not parameter order, yet each field still receives
        ' its own matching parameter.
        _Filhos_Maior12Menor36 = FilhosMaior12Menor36
        _Valor_Maior12Menor36 = ValorFilhosMaior12Menor36
        _Filhos_Maior12Meses = FilhosMaior12Meses
        _Valor_FilhosMaior12 = ValorFilhosMaior12
        _Filhos_Def = FilhosDef
        _Valor_FilhosDef = ValorFilhosDef
        _Valor_RegimeMonoparental = ValorRegimeMonoparental
        _Montante_Adicional = MontanteAdicional
        _Valor_Bolsa = ValorBolsa
        _Retroactivo_Ano = RetroactivoAno
        _Retroactivo_AnosAnteriores = RetroactivoAnosAnteriores
    End Sub
End Class
End Namespace
