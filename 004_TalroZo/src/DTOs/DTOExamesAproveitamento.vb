' Bundles three lists given by the caller: numeric series, each itself a list of Double, plus the
' string lists ListaDeDisciplinas and ListaEixos. The constructor stores the references it
' receives, so later changes made to those lists by any holder show up here too.
Namespace DTOs
Public Class DTOExamesAproveitamento
    Private _ListaDeSeries As List(Of List(Of Double))


    Public Property ListaSeries() As List(Of List(Of Double))
        Get
            Return _ListaDeSeries
        End Get
        Set(ByVal value As List(Of List(Of Double)))
            _ListaDeSeries = value
        End Set
    End Property

    Private _ListaDeDisciplinas As List(Of String)

    Public Property ListaDeDisciplinas() As List(Of String)
        Get
            Return _ListaDeDisciplinas
        End Get
        Set(ByVal value As List(Of String))
            _ListaDeDisciplinas = value
        End Set
    End Property

    Private _ListaEixos As List(Of String)

    Public Property ListaEixos() As List(Of String)
        Get
            Return _ListaEixos
        End Get
        Set(ByVal value As List(Of String))
            _ListaEixos = value
        End Set
    End Property

    ''' <summary>
    ''' No check ties the number of series to either label list, and any of the three arguments may
    ''' be Nothing.
    ''' </summary>
    Public Sub New(lSeries As List(Of List(Of Double)), lDiscs As List(Of String), lEixos As List(Of String))
        _ListaDeSeries = lSeries
        _ListaDeDisciplinas = lDiscs
        _ListaEixos = lEixos
    End Sub
End Class
End Namespace
