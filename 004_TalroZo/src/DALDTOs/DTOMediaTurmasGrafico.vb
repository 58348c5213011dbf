' Carries one class's chart data: a class designation, three Double percentages of positive
' results, and an Integer class average. Everything is set once through the constructor and read
' back through plain properties, which apply no validation or conversion.
Namespace DALDTOs
''' <summary>
''' DTO que transporta os dados das Medias das Turmas para ser apresentado em grafico
''' </summary>
Public Class DTOMediaTurmasGrafico

    Private _DesignacaoTurma As String
    ''' <summary>
    ''' The suffixes 1P, 2P and 3P keep the three percentages apart. Nothing here limits their
    ''' range, so whether they are 0–1 fractions or 0–100 values depends on whoever builds the
    ''' object.
    ''' </summary>
    Private _PercentagemPositivas1P As Double
    Private _PercentagemPositivas2P As Double
    Private _PercentagemPositivas3P As Double
    ''' <summary>
    ''' This is an Integer, unlike the Double percentages, so any fractional average is converted
    ''' before it reaches the constructor. For example, CInt(12.5) yields 12, because VB rounds
    ''' halves to the even integer.
    ''' </summary>
    Private _MediaTurma As Integer

    Public Property DesignacaoTurma As String
        Get
            Return Me._DesignacaoTurma
        End Get
        Set(ByVal value As String)
            Me._DesignacaoTurma = value
        End Set
    End Property

    Public Property PercentagemPositivas1P As Double
        Get
            Return Me._PercentagemPositivas1P
        End Get
        Set(ByVal value As Double)
            Me._PercentagemPositivas1P = value
        End Set
    End Property

    Public Property PercentagemPositivas2P As Double
        Get
            Return Me._PercentagemPositivas2P
        End Get
        Set(ByVal value As Double)
            Me._PercentagemPositivas2P = value
        End Set
    End Property

    Public Property PercentagemPositivas3P As Double
        Get
            Return Me._PercentagemPositivas3P
        End Get
        Set(ByVal value As Double)
            Me._PercentagemPositivas3P = value
        End Set
    End Property

    Public Property MediaTurma() As Integer
        Get
            Return _MediaTurma
        End Get
        Set(ByVal Value As Integer)
            _MediaTurma = Value
        End Set
    End Property

    ''' <summary>
    ''' The parameter names differ from the properties: PercentagemPositivasPorTurmaNP fills
    ''' PercentagemPositivasNP, and Media fills MediaTurma. The arguments are written straight into
    ''' the backing fields in that positional order.
    ''' </summary>
    Public Sub New(ByVal DesignacaoTurma As String, _
                   ByVal PercentagemPositivasPorTurma1P As Double, _
                   ByVal PercentagemPositivasPorTurma2P As Double, _
                   ByVal PercentagemPositivasPorTurma3P As Double, _
                   ByVal Media As Integer)


        Me._DesignacaoTurma = DesignacaoTurma
        Me._PercentagemPositivas1P = PercentagemPositivasPorTurma1P
        Me._PercentagemPositivas2P = PercentagemPositivasPorTurma2P
        Me._PercentagemPositivas3P = PercentagemPositivasPorTurma3P
        Me._MediaTurma = Media

    End Sub

End Class
End Namespace
