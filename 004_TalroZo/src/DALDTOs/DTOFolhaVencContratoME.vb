' Holds one line of a payslip for a contract: staff id, name, hourly value, gross total and
' amounts for meal allowance, Christmas, holidays, social security, CGA, a religious fund and
' insurance. Every amount is a Double read and written unchanged, and nothing here adds them up or
' derives one from another. The empty constructor sets nothing, so numbers start at 0 and Nome
' starts as Nothing.
Namespace DALDTOs
    Public Class DTOFolhaVencContratoME
        Public Property IdFuncionario() As Integer
            Get
                Return _IdFuncionario
            End Get
            Set(ByVal value As Integer)
                _IdFuncionario = value
            End Set
        End Property
        Private _IdFuncionario As Integer

        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property
        Private _Nome As String

        ''' <summary>
        ''' Hourly value; TotalIliquido is stored on its own and is not computed from it here.
        ''' </summary>
        Public Property ValorHora() As Double
            Get
                Return _ValorHora
            End Get
            Set(ByVal value As Double)
                _ValorHora = value
            End Set
        End Property
        Private _ValorHora As Double

        ''' <summary>
        ''' All amounts use Double, so binary rounding applies; values such as 0.1 are not exact and
        ''' sums should be rounded before display or comparison.
        ''' </summary>
        Public Property TotalIliquido() As Double
            Get
                Return _TotalIliquido
            End Get
            Set(ByVal value As Double)
                _TotalIliquido = value
            End Set
        End Property
        Private _TotalIliquido As Double


        Public Property Refeicao() As Double
            Get
                Return _Refeicao
            End Get
            Set(ByVal value As Double)
                _Refeicao = value
            End Set
        End Property
        Private _Refeicao As Double

        Public Property Natal() As Double
            Get
                Return _Natal
            End Get
            Set(ByVal value As Double)
                _Natal = value
            End Set
        End Property
        Private _Natal As Double

        Public Property Ferias() As Double
            Get
                Return _Ferias
            End Get
            Set(ByVal value As Double)
                _Ferias = value
            End Set
        End Property
        Private _Ferias As Double

        ''' <summary>
        ''' The deduction amounts are separate fields; no net total is kept, so a caller must
        ''' subtract them itself.
        ''' </summary>
        Public Property SegurancaSocial() As Double
            Get
                Return _SegurancaSocial
            End Get
            Set(ByVal value As Double)
                _SegurancaSocial = value
            End Set
        End Property
        Private _SegurancaSocial As Double

        Public Property CGA() As Double
            Get
                Return _CGA
            End Get
            Set(ByVal value As Double)
                _CGA = value
            End Set
        End Property
        Private _CGA As Double

        Public Property CaixaReligiosa() As Double
            Get
                Return _CaixaReligiosa
            End Get
            Set(ByVal value As Double)
                _CaixaReligiosa = value
            End Set
        End Property
        Private _CaixaReligiosa As Double

        Public Property Seguro() As Double
            Get
                Return _Seguro
            End Get
            Set(ByVal value As Double)
                _Seguro = value
            End Set
        End Property
        Private _Seguro As Double

        ''' <summary>
        ''' Leaves every field at its type default; unlike most other DTOs here, the name is not set
        ''' to "", so readers must allow Nothing.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class
End Namespace
