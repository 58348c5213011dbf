' Holds a label, a list of Double values and a System.Drawing.Color, all set together by the
' constructor.
Namespace DALDTOs
Public Class DTOAnaliseEscaloes


#Region "Construtor"

    ''' <summary>
    ''' The list is kept by reference, so changes the caller makes to it later show through
    ''' ListaDeValores. Color is a structure and is copied.
    ''' </summary>
    Public Sub New(ByVal Desig As String, ByVal Lista As List(Of Double), ByVal cor As System.Drawing.Color)
        _Desginacao = Desig
        _ListaDeValores = Lista
        _Color = cor
    End Sub

#End Region

    Private _Desginacao As String
    Public Property Designacao() As String
        Get
            Return _Desginacao
        End Get
        Set(ByVal value As String)
            _Desginacao = value
        End Set
    End Property

    Private _ListaDeValores As List(Of Double)
    Public Property ListaDeValores() As List(Of Double)
        Get
            Return _ListaDeValores
        End Get
        Set(ByVal value As List(Of Double))
            _ListaDeValores = value
        End Set
    End Property


    Private _Color As System.Drawing.Color
    Public Property Color() As System.Drawing.Color
        Get
            Return _Color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _Color = value
        End Set
    End Property

End Class
End Namespace
