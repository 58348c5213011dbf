' Carries one row of per-subject grade statistics for a given year and class: student count,
' positive and negative totals with their percentages, three separate counters, and a dictionary
' of integer counts keyed by string. Everything is set once through the positional constructor and
' can then be read or overwritten through plain get/set properties. Nothing here computes or
' checks the figures, so totals, percentages and the student count agree only if whoever builds
' the object made them agree.
Namespace DALDTOs
    Public Class DTOEstatisticaDisciplinas
        Private _Ano As String
        Private _Turma As String
        Private _Disciplina As String
        ''' <summary>
        ''' The totals are Double rather than Integer, so fractional values can be stored. The
        ''' percentages beside them are stored as given, with no scale enforced here.
        ''' </summary>
        Private _TotalPositivas As Double
        Private _PercentagemPositivas As Double
        Private _TotalNegativas As Double
        Private _PercentagemNegativas As Double
        Private _NumeroAlunos As Integer
        ''' <summary>
        ''' Held by reference: the constructor and the setter keep the caller's dictionary itself,
        ''' so later changes the caller makes to it show through this object. Nothing is also
        ''' accepted.
        ''' </summary>
        Private _DicionarioDeNotas As Dictionary(Of String, Integer)
        Private _countEF As Integer
        Private _countAM As Integer
        Private _countTR As Integer

        ''' <summary>
        ''' The argument order differs from the field order: nAlunos comes third, between turma and
        ''' disciplina, and the three counters come just before the dictionary. Several neighbouring
        ''' parameters share a type, such as the two Doubles in a row and the three Integers in a
        ''' row, so a swapped argument compiles silently.
        ''' </summary>
        Public Sub New(ano As String, turma As String, nAlunos As Integer, disciplina As String, totalPositivas As Double, percentagemPositivas As Double, totalNegativas As Double, percentagemNegativas As Double, nEF As Integer, nAM As Integer, nTR As Integer, dicionarioNotas As Dictionary(Of String, Integer))
            _countEF = nEF
            _countAM = nAM
            _countTR = nTR
            _Ano = ano
            _Turma = turma
            _Disciplina = disciplina
            _TotalPositivas = totalPositivas
            _PercentagemPositivas = percentagemPositivas
            _TotalNegativas = totalNegativas
            _PercentagemNegativas = percentagemNegativas
            _NumeroAlunos = nAlunos
            _DicionarioDeNotas = dicionarioNotas
        End Sub
        ''' <summary>
        ''' countTR, countEF and countAM are independent counters, and no code here ties them to
        ''' NumeroAlunos or to the dictionary.
        ''' </summary>
        Public Property countTR As Integer
            Get
                Return _countTR
            End Get
            Set(value As Integer)
                _countTR = value
            End Set
        End Property

        Public Property countEF As Integer
            Get
                Return _countEF
            End Get
            Set(value As Integer)
                _countEF = value
            End Set
        End Property

        Public Property countAM As Integer
            Get
                Return _countAM
            End Get
            Set(value As Integer)
                _countAM = value
            End Set
        End Property


        Public Property Ano As String
            Get
                Return _Ano
            End Get
            Set(value As String)
                _Ano = value
            End Set
        End Property
        Public Property Turma As String
            Get
                Return _Turma
            End Get
            Set(value As String)
                _Turma = value
            End Set
        End Property
        Public Property Disciplina As String
            Get
                Return _Disciplina
            End Get
            Set(value As String)
                _Disciplina = value
            End Set
        End Property
        Public Property TotalPositivas As Double
            Get
                Return _TotalPositivas
            End Get
            Set(value As Double)
                _TotalPositivas = value
            End Set
        End Property
        Public Property PercentagemPositivas As Double
            Get
                Return _PercentagemPositivas
            End Get
            Set(value As Double)
                _PercentagemPositivas = value
            End Set
        End Property
        Public Property TotalNegativas As Double
            Get
                Return _TotalNegativas
            End Get
            Set(value As Double)
                _TotalNegativas = value
            End Set
        End Property
        Public Property PercentagemNegativas As Double
            Get
                Return _PercentagemNegativas
            End Get
            Set(value As Double)
                _PercentagemNegativas = value
            End Set
        End Property
        Public Property NumeroAlunos As Integer
            Get
                Return _NumeroAlunos
            End Get
            Set(value As Integer)
                _NumeroAlunos = value
            End Set
        End Property
        Public Property DicionarioDeNotas As Dictionary(Of String, Integer)
            Get
                Return _DicionarioDeNotas
            End Get
            Set(value As Dictionary(Of String, Integer))
                _DicionarioDeNotas = value
            End Set
        End Property
    End Class

End Namespace
