' Holds one row of day figures for a parentalidade Vencimento: a subsidy type, a day count and
' four amounts. All eight properties pass straight through to their fields, and the constructor
' fills them through the setters. Nothing is computed here, so no formula ties the amounts to one
' another.
Namespace DALDTOs
    Public Class DTOParentalidadeDias
        Private _PK_ParentalidadeDias As Integer
        Private _FK_VencimentoParentalidade As Integer
        ''' <summary>
        ''' Tipo_Subsidio is a bare Integer code, and any value is accepted without being checked
        ''' against a list.
        ''' </summary>
        Private _Tipo_Subsidio As Integer
        ''' <summary>
        ''' Numero_Dias holds whole days only.
        ''' </summary>
        Private _Numero_Dias As Integer
        ''' <summary>
        ''' The four amounts are stored independently, and Valor_Iliquido is not derived from
        ''' Valor_Bruto, Valor_Vencimento, Numero_Dias or Taxa_Subsidio. For example, a bruto of 100
        ''' and a taxa of 0.8 leave Valor_Iliquido at whatever the caller passed, not 80.
        ''' </summary>
        Private _Valor_Bruto As Double
        Private _Valor_Vencimento As Double
        Private _Taxa_Subsidio As Double
        Private _Valor_Iliquido As Double

        ''' <summary>
        ''' PK_ParentalidadeDias
        ''' </summary>
        Public Property PK_ParentalidadeDias() As Integer
            Get
                Return _PK_ParentalidadeDias
            End Get
            Set(ByVal value As Integer)
                _PK_ParentalidadeDias = value
            End Set
        End Property

        ''' <summary>
        ''' FK_VencimentoParentalidade
        ''' </summary>
        Public Property FK_VencimentoParentalidade() As Integer
            Get
                Return _FK_VencimentoParentalidade
            End Get
            Set(ByVal value As Integer)
                _FK_VencimentoParentalidade = value
            End Set
        End Property

        ''' <summary>
        ''' Tipo_Subsidio
        ''' </summary>
        Public Property Tipo_Subsidio() As Integer
            Get
                Return _Tipo_Subsidio
            End Get
            Set(ByVal value As Integer)
                _Tipo_Subsidio = value
            End Set
        End Property

        ''' <summary>
        ''' Numero_Dias
        ''' </summary>
        Public Property Numero_Dias() As Integer
            Get
                Return _Numero_Dias
            End Get
            Set(ByVal value As Integer)
                _Numero_Dias = value
            End Set
        End Property

        ''' <summary>
        ''' Valor_Bruto
        ''' </summary>
        Public Property Valor_Bruto() As Double
            Get
                Return _Valor_Bruto
            End Get
            Set(ByVal value As Double)
                _Valor_Bruto = value
            End Set
        End Property

        ''' <summary>
        ''' Valor_Vencimento
        ''' </summary>
        Public Property Valor_Vencimento() As Double
            Get
                Return _Valor_Vencimento
            End Get
            Set(ByVal value As Double)
                _Valor_Vencimento = value
            End Set
        End Property

        ''' <summary>
        ''' Taxa_Subsidio
        ''' </summary>
        Public Property Taxa_Subsidio() As Double
            Get
                ' The rate is returned exactly as stored, with no scaling applied.
                Return _Taxa_Subsidio
            End Get
            Set(ByVal value As Double)
                _Taxa_Subsidio = value
            End Set
        End Property

        ''' <summary>
        ''' Valor_Iliquido
        ''' </summary>
        Public Property Valor_Iliquido() As Double
            Get
                Return _Valor_Iliquido
            End Get
            Set(ByVal value As Double)
                _Valor_Iliquido = value
            End Set
        End Property

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="PKParentalidadeDias">PKParentalidadeDias</param>
        ''' <param name="FKVencimentoParentalidade">FKVencimentoParentalidade</param>
        ''' <param name="TipoSubsidio">TipoSubsidio</param>
        ''' <param name="NumeroDias">NumeroDias</param>
        ''' <param name="ValorBruto">ValorBruto</param>
        ''' <param name="ValorVencimento">ValorVencimento</param>
        ''' <param name="TaxaSubsidio">Percentagem do Subsidio</param>
        ''' <param name="ValorIliquido">ValorIliquido</param>
        ''' <remarks>Construtor da classe</remarks>
        Public Sub New(ByVal PKParentalidadeDias As Integer, ByVal FKVencimentoParentalidade As Integer, ByVal TipoSubsidio As Integer, ByVal NumeroDias As Integer, ByVal ValorBruto As Double, ByVal ValorVencimento As Double, ByVal TaxaSubsidio As Double, ByVal ValorIliquido As Double)
            ' The constructor assigns through the properties rather than the fields, so any check
            ' added to a setter also applies to constructed rows. It is the only constructor, so
            ' every instance needs all eight arguments.
            Me.PK_ParentalidadeDias = PKParentalidadeDias
            Me.FK_VencimentoParentalidade = FKVencimentoParentalidade
            Me.Tipo_Subsidio = TipoSubsidio
            Me.Numero_Dias = NumeroDias
            ' The four Double arguments are positional and adjacent, so a swapped pair compiles
            ' without warning.
            Me.Valor_Bruto = ValorBruto
            Me.Valor_Vencimento = ValorVencimento
            Me.Taxa_Subsidio = TaxaSubsidio
            Me.Valor_Iliquido = ValorIliquido

        End Sub
    End Class
End Namespace
