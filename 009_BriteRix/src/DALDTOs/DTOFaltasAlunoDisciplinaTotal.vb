' Holds an absence total for one absence type: its id, its description and the count. The
' constructor takes the three values, and the properties expose them unchanged.
Namespace DALDTOs
Public Class DTOFaltasAlunoDisciplinaTotal
    Private _IDTipoFalta As Integer
    Public Property IDTipoFalta() As Integer
        Get
            Return _IDTipoFalta
        End Get
        Set(ByVal value As Integer)
            _IDTipoFalta = value
        End Set
    End Property

    Private _TipoFalta As String
    Public Property TipoFalta() As String
        Get
            Return _TipoFalta
        End Get
        Set(ByVal value As String)
            _TipoFalta = value
        End Set
    End Property

    Private _TotalFaltas As Integer
    Public Property TotalFaltas() As Integer
        Get
            Return _TotalFaltas
        End Get
        Set(ByVal value As Integer)
            _TotalFaltas = value
        End Set
    End Property

    ''' <summary>
    ''' Argument names differ from property names: PKTipoFalta fills IDTipoFalta, DescricaoFalta
    ''' fills TipoFalta and Total fills TotalFaltas.
    ''' </summary>
    Public Sub New(ByVal PKTipoFalta As Integer, ByVal DescricaoFalta As String, ByVal Total As Integer)
        _IDTipoFalta = PKTipoFalta
        _TipoFalta = DescricaoFalta
        _TotalFaltas = Total
    End Sub
End Class
End Namespace
