' Counts grades on a 1 to 5 scale for one named group and turns the counts into whole-number
' percentages. AddNota filters and counts single grades, and JoinWith merges another tally into
' this one. Every percentage property divides by the shared running total and returns 0 while that
' total is zero. The average, period and year properties only store values; nothing here computes
' them.
Namespace DALDTOs
Public Class DTOAnalise

#Region "Construtor"

    Public Sub New(ByVal nomeAno As String)
        notas(0) = 0
        notas(1) = 0
        notas(2) = 0
        notas(3) = 0
        notas(4) = 0
        _Designacao = nomeAno
    End Sub

#End Region

#Region "Métodos"

    ''' <summary>
    ''' Grades outside 1 to 5 are dropped silently and never reach the total. A grade of 3
    ''' increments notas(2).
    ''' </summary>
    Public Sub AddNota(ByVal nota As Integer)
        If Not CertificarNotaValida(nota) Then Return
        Dim posicaoNotas As Integer = nota - 1
        Me.total += 1       'Incrementa numero total
        notas(posicaoNotas) += 1        'Incrementa numero relativo à nota
    End Sub

    ''' <summary>
    ''' Adds only x's counts and total. Designation, period, year and averages keep their values,
    ''' and passing this same instance doubles every count.
    ''' </summary>
    Public Sub JoinWith(ByVal x As DTOAnalise)
        notas(0) += x.notas(0)
        notas(1) += x.notas(1)
        notas(2) += x.notas(2)
        notas(3) += x.notas(3)
        notas(4) += x.notas(4)
        total += x.total
    End Sub



#End Region

#Region "Propriedades"

    Private _MediaPositivas As Int32
    Public Property MediaPositivas() As Int32
        Get
            Return _MediaPositivas
        End Get
        Set(ByVal value As Int32)
            _MediaPositivas = value
        End Set
    End Property
    Private _MediaNegativas As Int32
    Public Property MediaNegativas() As Int32
        Get
            Return _MediaNegativas
        End Get
        Set(ByVal value As Int32)
            _MediaNegativas = value
        End Set
    End Property
    Private _MediaGlobal As Int32
    Public Property MediaGlobal() As Int32
        Get
            Return _MediaGlobal
        End Get
        Set(ByVal value As Int32)
            _MediaGlobal = value
        End Set
    End Property
    Private _Designacao As String
    Public ReadOnly Property Designacao() As String
        Get
            Return _Designacao
        End Get
        
    End Property
    Private _Periodo As Int32
    Public Property Periodo() As Int32
        Get
            Return _Periodo
        End Get
        Set(ByVal value As Int32)
            _Periodo = value
        End Set
    End Property
    Private _Ano As Int32
    Public Property Ano() As Int32
        Get
            Return _Ano
        End Get
        Set(ByVal value As Int32)
            _Ano = value
        End Set
    End Property

    Private total As Integer
    ''' <summary>
    ''' Indices 0 to 4 hold the counts for grades 1 to 5. The total equals their sum as long as
    ''' counts change only through AddNota and JoinWith.
    ''' </summary>
    Private notas(5) As Integer
    ''' <summary>
    ''' As the default property, analise(n) reads the share for grade n. Integer / Integer gives a
    ''' Double in VB, and Math.Round then rounds halves to even, so 1 of 8 gives 12.5 and returns
    ''' 12. Each share is rounded on its own, so three grades at 1 of 3 each give 33 apiece, which
    ''' sums to 99.
    ''' </summary>
    Default Public ReadOnly Property PercentagemNota(ByVal nota As Integer) As Integer
        Get
            If Not CertificarNotaValida(nota) Then Return 0
            Dim posicaoNotas As Integer = nota - 1
            If total = 0 Then Return 0
            Return CInt(Math.Round(notas(posicaoNotas) / total * 100, 0))
        End Get
    End Property

    ''' <summary>
    ''' Grades 1 and 2 count as negative, grades 3 to 5 as positive, and 4 and 5 as four-or-above.
    ''' </summary>
    Public ReadOnly Property PercentagemNegativas() As Integer
        Get
            If total = 0 Then Return 0
            Return CInt(Math.Round((notas(0) + notas(1)) / total * 100, 0))
        End Get
    End Property

    Public ReadOnly Property PercentagemPositivas() As Integer
        Get
            If total = 0 Then Return 0
            Return CInt(Math.Round((notas(2) + notas(3) + notas(4)) / total * 100, 0))
        End Get
    End Property

    Public ReadOnly Property PercentagemMaiorQuatro() As Integer
        Get
            If total = 0 Then Return 0
            Return CInt(Math.Round((notas(3) + notas(4)) / total * 100, 0))
        End Get
    End Property

#End Region

    Private Function CertificarNotaValida(ByVal nota As Integer) As Boolean
        If nota < 1 Then Return False
        If nota > 5 Then Return False
        Return True
    End Function

End Class
End Namespace
