' Carries enrolment counts for one school year (Ano) together with the per-class (Turma) counts
' behind it, as two plain data holders. DtoNumeroALunosPorAno stores year-level totals and a list
' of DtoNumeroAlunosPorTurma rows. Each row holds the same kinds of counters for one class, plus
' course and school identifiers. Neither class computes or checks anything: every value arrives
' through a constructor or a property setter and is returned unchanged. Keeping the year totals
' consistent with the rows in the list is therefore up to the code that fills them.
Namespace DALDTOs
    ''' <summary>
    ''' Year-level record whose Total* counters are stored as given and are not derived from
    ''' LDtoNumeroAlunosPorTurma, so a year with two classes of 20 and 25 students only shows
    ''' TotalAlunos = 45 if the caller passes 45.
    ''' </summary>
    Public Class DtoNumeroALunosPorAno

        ''' <summary>
        ''' Holds the caller's list object itself rather than a copy, since List is a reference
        ''' type, so rows added to the original list later also appear through this property; it
        ''' stays Nothing if the constructor receives Nothing.
        ''' </summary>
        Private _LDtoNumeroAlunosPorTurma As List(Of DtoNumeroAlunosPorTurma)
        Private _IDAno As Integer
        Private _TotalRepetentes As Integer
        Private _Ano As String
        Private _TotalDeTurmas As Integer
        Private _TotalMasculino As Integer
        Private _TotalFeminino As Integer
        Private _TotalApoios As Integer
        Private _TotalNEE As Integer
        Private _TotalAse As Integer
        Private _TotalAM As Integer
        Private _TotalTR As Integer
        Private _TotalEF As Integer
        Private _TotalAlunos As Integer

        ''' <summary>
        ''' Every property here is a plain read/write pass-through to its backing field, so any
        ''' total can be overwritten after construction without touching the other totals.
        ''' </summary>
        Public Property LDtoNumeroAlunosPorTurma() As List(Of DtoNumeroAlunosPorTurma)
            Get
                Return _LDtoNumeroAlunosPorTurma
            End Get
            Set(ByVal value As List(Of DtoNumeroAlunosPorTurma))
                _LDtoNumeroAlunosPorTurma = value
            End Set
        End Property
        Public Property IDAno() As Integer
            Get
                Return _IDAno
            End Get
            Set(ByVal value As Integer)
                _IDAno = value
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
        Public Property Ano() As String
            Get
                Return _Ano
            End Get
            Set(ByVal value As String)
                _Ano = value
            End Set
        End Property

        ''' <summary>
        ''' Number of classes as supplied by the caller; it is not taken from the list's Count, so
        ''' it can differ from LDtoNumeroAlunosPorTurma.Count.
        ''' </summary>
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
        ''' Apart from Ano and the list, every argument is an Integer, so swapping two counters
        ''' compiles without any warning; note that TotalAlunos comes after TotalFeminino but before
        ''' TotalApoios, unlike the field order, and totalRepetentes is the last parameter.
        ''' </summary>
        Public Sub New(IDAno As Integer, Ano As String, TotalDeTurmas As Integer, TotalMasculino As Integer, TotalFeminino As Integer, TotalAlunos As Integer, TotalApoios As Integer, TotalNEE As Integer, TotalAse As Integer, TotalAM As Integer, TotalTR As Integer, TotalEF As Integer, lDtoTurma As List(Of DtoNumeroAlunosPorTurma), IDCurriculo As Integer, totalRepetentes As Integer)
            _LDtoNumeroAlunosPorTurma = lDtoTurma
            _IDAno = IDAno
            _Ano = Ano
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

    ''' <summary>
    ''' Per-class record used as the rows of DtoNumeroALunosPorAno.LDtoNumeroAlunosPorTurma; it
    ''' carries no year identifier or class count of its own, so its year is known only from which
    ''' list holds it, while IDCurso and IDEscola tie it to a course and a school.
    ''' </summary>
    Public Class DtoNumeroAlunosPorTurma
        Private _Turma As String
        Private _TotalMasculino As Integer
        Private _TotalRepetentes As Integer
        Private _TotalFeminino As Integer
        Private _TotalApoios As Integer
        Private _TotalNEE As Integer
        Private _TotalAse As Integer
        Private _TotalAM As Integer
        Private _TotalTR As Integer
        Private _TotalEF As Integer
        Private _TotalAlunos As Integer
        Private _IDCurso As Integer
        Private _IDEscola As Integer

        ''' <summary>
        ''' Class label as text; nothing here enforces uniqueness, so two rows with the same Turma
        ''' can sit in one year's list.
        ''' </summary>
        Public Property Turma() As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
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

        ''' <summary>
        ''' Like the year-level TotalAlunos, this is not computed from TotalMasculino and
        ''' TotalFeminino; 12 and 13 give 25 only if the caller supplies 25.
        ''' </summary>
        Public Property TotalAlunos() As Integer
            Get
                Return _TotalAlunos
            End Get
            Set(ByVal value As Integer)
                _TotalAlunos = value
            End Set
        End Property

        Public Property IDCurso() As Integer
            Get
                Return _IDCurso
            End Get
            Set(ByVal value As Integer)
                _IDCurso = value
            End Set
        End Property

        Public Property IDEscola() As Integer
            Get
                Return _IDEscola
            End Get
            Set(ByVal value As Integer)
                _IDEscola = value
            End Set
        End Property


        ''' <summary>
        ''' Parameter order differs from the year constructor: there is no year ID or class count,
        ''' idCurso and idEscola follow TotalEF, and TotalRepetentes comes last; every argument
        ''' except Turma is an Integer, so a misplaced argument is not caught at compile time.
        ''' </summary>
        Public Sub New(Turma As String, TotalMasculino As Integer, TotalFeminino As Integer, TotalAlunos As Integer, TotalApoios As Integer, TotalNEE As Integer, TotalAse As Integer, TotalAM As Integer, TotalTR As Integer, TotalEF As Integer, idCurso As Integer, idEscola As Integer, TotalRepetentes As Integer)
            _Turma = Turma
            _TotalMasculino = TotalMasculino
            _TotalFeminino = TotalFeminino
            _TotalAlunos = TotalAlunos
            _TotalApoios = TotalApoios
            _TotalNEE = TotalNEE
            _TotalAse = TotalAse
            _TotalAM = TotalAM
            _TotalTR = TotalTR
            _TotalEF = TotalEF
            _IDCurso = idCurso
            _IDEscola = idEscola
            _TotalRepetentes = TotalRepetentes
        End Sub


    End Class
End Namespace
