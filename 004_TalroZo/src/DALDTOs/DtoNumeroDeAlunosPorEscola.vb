' Holds enrolment counts for one school and derives the average class size from them. Several
' schools can be merged by calling Sum on one instance with each of the others. After that, Media
' reflects the combined totals, because it is recomputed on every read. Only the counters are
' merged; the identity fields keep the values of the receiving object.
Namespace DALDTOs
    Public Class DtoNumeroDeAlunosPorEscola
        Private _IDEscola As Integer
        Private _Escola As String
        Private _TotalDeTurmas As Integer
        Private _TotalMasculino As Integer
        Private _TotalRepetentes As Integer
        Private _TotalFeminino As Integer
        Private _TotalApoios As Integer
        Private _TotalNEE As Integer
        Private _TotalAse As Integer
        Private _TotalAM As Integer
        Private _TotalTR As Integer
        Private _TotalEF As Integer
        ''' <summary>
        ''' TotalAlunos and TotalDeTurmas are the two fields the Media average is computed from.
        ''' </summary>
        Private _TotalAlunos As Integer

        Public Property IDEscola() As Integer
            Get
                Return _IDEscola
            End Get
            Set(ByVal value As Integer)
                _IDEscola = value
            End Set
        End Property

        Public Property Escola() As String
            Get
                Return _Escola
            End Get
            Set(ByVal value As String)
                _Escola = value
            End Set
        End Property

        Public Property TotalDeTurmas() As Integer
            Get
                Return _TotalDeTurmas
            End Get
            Set(ByVal value As Integer)
                _TotalDeTurmas = value
            End Set
        End Property

        Public Property TotalMasculino() As Integer
            Get
                Return _TotalMasculino
            End Get
            Set(ByVal value As Integer)
                _TotalMasculino = value
            End Set
        End Property
        Public Property TotalRepetentes() As Integer
            Get
                Return _TotalRepetentes
            End Get
            Set(ByVal value As Integer)
                _TotalRepetentes = value
            End Set
        End Property
        Public Property TotalFeminino() As Integer
            Get
                Return _TotalFeminino
            End Get
            Set(ByVal value As Integer)
                _TotalFeminino = value
            End Set
        End Property

        Public Property TotalApoios() As Integer
            Get
                Return _TotalApoios
            End Get
            Set(ByVal value As Integer)
                _TotalApoios = value
            End Set
        End Property

        Public Property TotalNEE() As Integer
            Get
                Return _TotalNEE
            End Get
            Set(ByVal value As Integer)
                _TotalNEE = value
            End Set
        End Property

        Public Property TotalAse() As Integer
            Get
                Return _TotalAse
            End Get
            Set(ByVal value As Integer)
                _TotalAse = value
            End Set
        End Property

        Public Property TotalAM() As Integer
            Get
                Return _TotalAM
            End Get
            Set(ByVal value As Integer)
                _TotalAM = value
            End Set
        End Property

        Public Property TotalTR() As Integer
            Get
                Return _TotalTR
            End Get
            Set(ByVal value As Integer)
                _TotalTR = value
            End Set
        End Property

        Public Property TotalEF() As Integer
            Get
                Return _TotalEF
            End Get
            Set(ByVal value As Integer)
                _TotalEF = value
            End Set
        End Property

        Public Property TotalAlunos() As Integer
            Get
                Return _TotalAlunos
            End Get
            Set(ByVal value As Integer)
                _TotalAlunos = value
            End Set
        End Property

        ''' <summary>
        ''' Formats the average with one decimal place using the current culture, so 47 students in
        ''' 2 classes reads "23.5" (or "23,5" under a comma-decimal culture) and 50 in 3 reads
        ''' "16.7".
        ''' </summary>
        ReadOnly Property Media() As String
            Get
                Return GetMediaAlunosTurma.ToString("0.0")
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 instead of dividing when there are no classes, so a school with TotalDeTurmas
        ''' = 0 shows Media as "0.0" rather than NaN or Infinity.
        ''' </summary>
        Private Function GetMediaAlunosTurma() As Double
            If _TotalDeTurmas = 0 Then
                Return 0
            Else
                ' The VB / operator converts both Integers to Double, so the fraction is kept: 7 /
                ' 2 gives 3.5, not 3.
                Return _TotalAlunos / TotalDeTurmas
            End If
        End Function

        ''' <summary>
        ''' Adds each counter of Dto into this instance in place and leaves Dto untouched; IDEscola
        ''' and Escola are not changed, so the result keeps this school's identity. For example, if
        ''' this has 2 classes and 47 students and Dto has 1 class and 28, afterwards this has 3 and
        ''' 75 and Media gives "25.0". Dto must not be Nothing, and Integer addition raises
        ''' OverflowException past Integer.MaxValue unless overflow checks are turned off.
        ''' </summary>
        Public Sub Sum(Dto As DtoNumeroDeAlunosPorEscola)
            Me.TotalDeTurmas = Me.TotalDeTurmas + Dto.TotalDeTurmas
            Me.TotalMasculino = Me.TotalMasculino + Dto.TotalMasculino
            Me.TotalFeminino = Me.TotalFeminino + Dto.TotalFeminino
            Me.TotalAlunos = Me.TotalAlunos + Dto.TotalAlunos
            Me.TotalApoios = Me.TotalApoios + Dto.TotalApoios
            Me.TotalNEE = Me.TotalNEE + Dto.TotalNEE
            Me.TotalAse = Me.TotalAse + Dto.TotalAse
            Me.TotalAM = Me.TotalAM + Dto.TotalAM
            Me.TotalTR = Me.TotalTR + Dto.TotalTR
            Me.TotalEF = Me.TotalEF + Dto.TotalEF
            Me.TotalRepetentes = Me.TotalRepetentes + Dto.TotalRepetentes
        End Sub

        ''' <summary>
        ''' Argument order puts TotalAlunos between TotalFeminino and TotalApoios and
        ''' totalRepetentes last; the Integer arguments cannot be told apart by type, so ordering
        ''' mistakes still compile.
        ''' </summary>
        Public Sub New(idEscola As Integer, escola As String, TotalDeTurmas As Integer, TotalMasculino As Integer, TotalFeminino As Integer, TotalAlunos As Integer, TotalApoios As Integer, TotalNEE As Integer, TotalAse As Integer, TotalAM As Integer, TotalTR As Integer, TotalEF As Integer, totalRepetentes As Integer)
            _IDEscola = idEscola
            _Escola = escola
            _TotalDeTurmas = TotalDeTurmas
            _TotalMasculino = TotalMasculino
            _TotalFeminino = TotalFeminino
            _TotalAlunos = TotalAlunos
            _TotalApoios = TotalApoios
            _TotalNEE = TotalNEE
            _TotalAse = TotalAse
            _TotalAM = TotalAM
            _TotalTR = TotalTR
            _TotalEF = TotalEF
            _TotalRepetentes = totalRepetentes
        End Sub


    End Class
End Namespace
