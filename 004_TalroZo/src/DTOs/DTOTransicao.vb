' Holds three Boolean flags and three integer years, one pair for each of the suffixes 10, 11 and
' 12. All six are set by the only constructor and can be changed later through the properties. The
' constructor takes the years as strings and converts them, so that is where bad input fails.
Namespace DTOs
Public Class DTOTransicao

    ''' <summary>
    ''' No code ties a flag to its year, so a False flag can sit beside any year value.
    ''' </summary>
    Private _Transita10 As Boolean
    Private _Transita11 As Boolean
    Private _Transita12 As Boolean
    Private _AnoConclusao10 As Integer
    Private _AnoConclusao11 As Integer
    Private _AnoConclusao12 As Integer

    Public Property Transita10() As Boolean
        Get
            Return _Transita10
        End Get
        Set(ByVal value As Boolean)
            _Transita10 = value
        End Set
    End Property

    Public Property Transita11() As Boolean
        Get
            Return _Transita11
        End Get
        Set(ByVal value As Boolean)
            _Transita11 = value
        End Set
    End Property

    Public Property Transita12() As Boolean
        Get
            Return _Transita12
        End Get
        Set(ByVal value As Boolean)
            _Transita12 = value
        End Set
    End Property

    Public Property AnoConclusao10() As Integer
        Get
            Return _AnoConclusao10
        End Get
        Set(ByVal value As Integer)
            _AnoConclusao10 = value
        End Set
    End Property

    Public Property AnoConclusao11() As Integer
        Get
            Return _AnoConclusao11
        End Get
        Set(ByVal value As Integer)
            _AnoConclusao11 = value
        End Set
    End Property

    Public Property AnoConclusao12() As Integer
        Get
            Return _AnoConclusao12
        End Get
        Set(ByVal value As Integer)
            _AnoConclusao12 = value
        End Set
    End Property

    Public Sub New(transicao10 As Boolean, transicao11 As Boolean, transicao12 As Boolean, conclusao10 As String, conclusao11 As String, conclusao12 As String)
        _Transita10 = transicao10
        _Transita11 = transicao11
        _Transita12 = transicao12
        ' CInt parses with the current culture and throws InvalidCastException on non-numeric
        ' text. Fractional text rounds to the nearest even integer, so "2019.5" becomes 2020 and
        ' "2020.5" also becomes 2020.
        _AnoConclusao10 = CInt(conclusao10)
        _AnoConclusao11 = CInt(conclusao11)
        _AnoConclusao12 = CInt(conclusao12)
    End Sub
End Class
End Namespace
