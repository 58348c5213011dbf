' Pairs a year label with a Double share of positive results, and the constructor fills both. The
' label parameter is named Ano but is a string, and it is stored as NomeDoAno.
Namespace DALDTOs
Public Class DTOAnaliseDosAnos


#Region "Construtor"

    Public Sub New(ByVal Ano As String, ByVal Percentagem As Double)
        _NomeDoAno = Ano
        _PercentagemPositivas = Percentagem
    End Sub


#End Region

    Private _NomeDoAno As String
    Public Property NomeDoAno() As String
        Get
            Return _NomeDoAno
        End Get
        Set(ByVal value As String)
            _NomeDoAno = value
        End Set
    End Property

    Private _PercentagemPositivas As Double
    Public Property PercentagemPositivas() As Double
        Get
            Return _PercentagemPositivas
        End Get
        Set(ByVal value As Double)
            _PercentagemPositivas = value
        End Set
    End Property

End Class
End Namespace
