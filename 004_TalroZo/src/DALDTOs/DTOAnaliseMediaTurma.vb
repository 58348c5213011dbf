' Carries eight whole-number figures: five numbered 1 to 5, then a negative, a positive and a
' four-or-above figure. The constructor fills them all, and the properties allow later
' replacement. Nothing here computes, rounds or cross-checks the values, so whoever builds the
' object is responsible for keeping them consistent with each other.
Namespace DALDTOs
Public Class DTOAnaliseMediaTurma
    Private _MediaPercentagem1 As Int32
    Public Property MediaPercentagem1() As Int32
        Get
            Return _MediaPercentagem1
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagem1 = value
        End Set
    End Property
    Private _MediaPercentagem2 As Int32
    Public Property MediaPercentagem2() As Int32
        Get
            Return _MediaPercentagem2
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagem2 = value
        End Set
    End Property
    Private _MediaPercentagem3 As Int32
    Public Property MediaPercentagem3() As Int32
        Get
            Return _MediaPercentagem3
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagem3 = value
        End Set
    End Property
    Private _MediaPercentagem4 As Int32
    Public Property MediaPercentagem4() As Int32
        Get
            Return _MediaPercentagem4
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagem4 = value
        End Set
    End Property
    Private _MediaPercentagem5 As Int32
    Public Property MediaPercentagem5() As Int32
        Get
            Return _MediaPercentagem5
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagem5 = value
        End Set
    End Property
    Private _MediaPercentagemNegativas As Int32
    Public Property MediaPercentagemNegativas() As Int32
        Get
            Return _MediaPercentagemNegativas
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagemNegativas = value
        End Set
    End Property
    Private _MediaPercentagemPositivas As Int32
    Public Property MediaPercentagemPositivas() As Int32
        Get
            Return _MediaPercentagemPositivas
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagemPositivas = value
        End Set
    End Property
    ''' <summary>
    ''' Every figure is an Int32, so any rounding of averages must happen before the value gets
    ''' here.
    ''' </summary>
    Private _MediaPercentagemMaiorOuIgual4 As Int32
    Public Property MediaPercentagemMaiorOuIgual4() As Int32
        Get
            Return _MediaPercentagemMaiorOuIgual4
        End Get
        Set(ByVal value As Int32)
            _MediaPercentagemMaiorOuIgual4 = value
        End Set
    End Property


#Region "Construtor"

    ''' <summary>
    ''' All eight parameters are Int32 and positional, so swapping two arguments compiles without
    ''' complaint. The order is the five numbered values, then negative, positive and four-or-above.
    ''' As the only constructor, it also removes VB's implicit parameterless one.
    ''' </summary>
    Public Sub New(ByVal Media1 As Int32, _
                   ByVal Media2 As Int32, _
                   ByVal Media3 As Int32, _
                   ByVal Media4 As Int32, _
                   ByVal Media5 As Int32, _
                   ByVal MediaNegativas As Int32, _
                   ByVal MediaPositivas As Int32, _
                   ByVal MediaMaiorIgual4 As Int32)
        _MediaPercentagem1 = Media1
        _MediaPercentagem2 = Media2
        _MediaPercentagem3 = Media3
        _MediaPercentagem4 = Media4
        _MediaPercentagem5 = Media5
        _MediaPercentagemNegativas = MediaNegativas
        _MediaPercentagemPositivas = MediaPositivas
        _MediaPercentagemMaiorOuIgual4 = MediaMaiorIgual4
    End Sub


#End Region

End Class
End Namespace
