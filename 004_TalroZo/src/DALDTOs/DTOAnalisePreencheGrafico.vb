' Holds a label and three Double values numbered for periods 1 to 3, all set together by the
' constructor.
Namespace DALDTOs
Public Class DTOAnalisePreencheGrafico

    Private _Designacao As String
    Public Property Designacao() As String
        Get
            Return _Designacao
        End Get
        Set(ByVal value As String)
            _Designacao = value
        End Set
    End Property
    Private _Valor1Periodo As Double
    Public Property Valor1Periodo() As Double
        Get
            Return _Valor1Periodo
        End Get
        Set(ByVal value As Double)
            _Valor1Periodo = value
        End Set
    End Property
    Private _Valor2Periodo As Double
    Public Property Valor2Periodo() As Double
        Get
            Return _Valor2Periodo
        End Get
        Set(ByVal value As Double)
            _Valor2Periodo = value
        End Set
    End Property
    Private _Valor3Periodo As Double
    Public Property Valor3Periodo() As Double
        Get
            Return _Valor3Periodo
        End Get
        Set(ByVal value As Double)
            _Valor3Periodo = value
        End Set
    End Property


    ''' <summary>
    ''' The parameters share the property names and hide them inside this constructor. Assigning to
    ''' the underscored fields makes the targets unambiguous.
    ''' </summary>
    Public Sub New(ByVal Designacao As String, ByVal Valor1Periodo As Double, ByVal Valor2Periodo As Double, ByVal Valor3Periodo As Double)
        _Designacao = Designacao
        _Valor1Periodo = Valor1Periodo
        _Valor2Periodo = Valor2Periodo
        _Valor3Periodo = Valor3Periodo
    End Sub

End Class
End Namespace
