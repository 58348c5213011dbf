Namespace DALDTOs
    ''' <summary>
    ''' Student totals for one teaching level, with the same average-per-class rule as the
    ''' per-school row.
    ''' </summary>
    Public Class DtoNumeroDeAlunoPorNivelEnsino

        ''' <summary>
        ''' Backing fields are filled by the constructor and can later change only through the
        ''' matching public setters. No setter checks its value, so negative counts or a Nothing
        ''' level name are stored exactly as given.
        ''' </summary>
        Private _IDNivel As Integer
        Private _Nivel As String
        ''' <summary>
        ''' Divisor of the per-class average. Zero is the only value that GetMediaAlunosTurma treats
        ''' as a special case.
        ''' </summary>
        Private _TotalDeTurmas As Integer
        Private _TotalDeRepetentes As Integer
        Private _TotalMasculino As Integer
        Private _TotalFeminino As Integer
        ''' <summary>
        ''' These category totals take no part in any calculation in this class. They are only
        ''' carried for callers to read.
        ''' </summary>
        Private _TotalApoios As Integer
        Private _TotalNEE As Integer
        Private _TotalAse As Integer
        Private _TotalAM As Integer
        Private _TotalTR As Integer
        Private _TotalEF As Integer
        ''' <summary>
        ''' Numerator of the per-class average. Media keeps no stored value, so a later change
        ''' through TotalAlunos or TotalDeTurmas shows up on the next read of Media.
        ''' </summary>
        Private _TotalAlunos As Integer

        Public Property IDNivel() As Integer
            Get
                Return _IDNivel
            End Get
            Set(ByVal value As Integer)
                _IDNivel = value
            End Set
        End Property
        Public Property Nivel() As String
            Get
                Return _Nivel
            End Get
            Set(ByVal value As String)
                _Nivel = value
            End Set
        End Property
        ''' <summary>
        ''' Setting this to 0 after construction makes Media fall back to "0.0" instead of failing
        ''' or showing a non-numeric result.
        ''' </summary>
        Public Property TotalDeTurmas() As Integer
            Get
                Return _TotalDeTurmas
            End Get
            Set(ByVal value As Integer)
                _TotalDeTurmas = value
            End Set
        End Property
        Public Property TotalDeRepetentes() As Integer
            Get
                Return _TotalDeRepetentes
            End Get
            Set(ByVal value As Integer)
                _TotalDeRepetentes = value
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

        ''' <summary>
        ''' Not derived from the sex totals or the category totals. It is the only student count the
        ''' average uses.
        ''' </summary>
        Public Property TotalAlunos() As Integer
            Get
                Return _TotalAlunos
            End Get
            Set(ByVal value As Integer)
                _TotalAlunos = value
            End Set
        End Property

        ''' <summary>
        ''' One decimal in the current culture. For 130 students in 5 classes, this gives "26.0";
        ''' with 0 classes it gives "0.0".
        ''' </summary>
        ReadOnly Property Media() As String
            Get
                ' The custom format "0.0" rounds the Double to one decimal. For example, 7
                ' students in 2 classes give 3.5, shown as "3.5", and 10 students in 3 classes
                ' give 3.333…, shown as "3.3". With no access modifier, this property is Public,
                ' which is the Visual Basic default for class properties.
                Return GetMediaAlunosTurma.ToString("0.0")
            End Get
        End Property

        ''' <summary>
        ''' Called only by Media. It returns a Double so the average keeps its fraction instead of
        ''' being truncated to a whole number of students.
        ''' </summary>
        Private Function GetMediaAlunosTurma() As Double
            ' Without this guard, Integer "/" by zero would give Infinity or NaN, and the text
            ' would show that instead of 0.
            If _TotalDeTurmas = 0 Then
                ' Zero classes yield 0 whatever the student count, so 25 students with 0 classes
                ' still show as "0.0".
                Return 0
            Else
                ' Floating division: 61 / 3 gives 20.333…, which Media rounds to "20.3".
                Return _TotalAlunos / TotalDeTurmas
            End If
        End Function

        ''' <summary>
        ''' TotalRepetentes is last, but it fills _TotalDeRepetentes. TotalAlunos is stored as given
        ''' and not checked against TotalMasculino + TotalFeminino.
        ''' </summary>
        Public Sub New(IDNivel As Integer, Nivel As String, TotalDeTurmas As Integer, TotalMasculino As Integer, TotalFeminino As Integer, TotalAlunos As Integer, TotalApoios As Integer, TotalNEE As Integer, TotalAse As Integer, TotalAM As Integer, TotalTR As Integer, TotalEF As Integer, TotalRepetentes As Integer)

            ' Each argument is copied straight into its backing field. The parameter order differs
            ' from the field order: the sex totals come before TotalAlunos, and the repeaters come
            ' last. Positional callers must follow this signature, not the field layout.
            _IDNivel = IDNivel
            _Nivel = Nivel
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
            _TotalDeRepetentes = TotalRepetentes
        End Sub

    End Class
End Namespace
