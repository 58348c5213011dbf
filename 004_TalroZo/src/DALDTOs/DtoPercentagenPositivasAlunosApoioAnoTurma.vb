' Carries percentages of positive results for students in support, first per year and class and
' then, in the derived class, per subject within that class. The base class stores a year name, a
' class name, a count of support students and three percentages. The derived class adds
' identifiers for year, class and subject, the subject name and an exam figure. No value is
' computed or range-checked here; each is stored exactly as passed in.
Namespace DALDTOs


    Public Class DtoPercentagenPositivasAlunosApoioAnoTurma

        Private _nomeAno As String
        Private _nomeTurma As String
        Private _numeroAlunosApoio As Integer
        ''' <summary>
        ''' The three percentages are Doubles stored as given; nothing here fixes whether they use a
        ''' 0–1 or a 0–100 scale, so readers must follow whatever the producer supplies.
        ''' </summary>
        Private _perecetagem1P As Double
        Private _perecetagem2P As Double
        Private _perecetagem3P As Double

        Public Property NumeroAlunosApoio() As Integer
            Get
                Return _numeroAlunosApoio
            End Get
            Set(ByVal value As Integer)
                _numeroAlunosApoio = value
            End Set
        End Property


        Public Property Perecetagem1P() As Double
            Get
                Return _perecetagem1P
            End Get
            Set(ByVal value As Double)
                _perecetagem1P = value
            End Set
        End Property

        Public Property Perecetagem2P() As Double
            Get
                Return _perecetagem2P
            End Get
            Set(ByVal value As Double)
                _perecetagem2P = value
            End Set
        End Property

        Public Property Perecetagem3P() As Double
            Get
                Return _perecetagem3P
            End Get
            Set(ByVal value As Double)
                _perecetagem3P = value
            End Set
        End Property

        Public Property NomeAno() As String
            Get
                Return _nomeAno
            End Get
            Set(ByVal value As String)
                _nomeAno = value
            End Set
        End Property


        Public Property NomeTurma() As String
            Get
                Return _nomeTurma
            End Get
            Set(ByVal value As String)
                _nomeTurma = value
            End Set
        End Property

        Public Sub New(nomeAno As String, nomeTurma As String, numeroAlunosApoio As Integer, perecetagem1P As Double, perecetagem2P As Double, perecetagem3P As Double)
            _nomeAno = nomeAno
            _nomeTurma = nomeTurma
            _numeroAlunosApoio = numeroAlunosApoio
            _perecetagem1P = perecetagem1P
            _perecetagem2P = perecetagem2P
            _perecetagem3P = perecetagem3P
        End Sub


    End Class

    ''' <summary>
    ''' Extends the base record so that code handling the base type can also take per-subject rows,
    ''' with the year and class names and the three percentages inherited.
    ''' </summary>
    Public Class DtoPercentagenPositivasAlunosApoioAnoTurmaDisciplina
        Inherits DtoPercentagenPositivasAlunosApoioAnoTurma

        Private _IDAno As Integer
        Private _IDTurma As Integer
        Private _IDDisciplina As Integer
        Private _disciplina As String
        ''' <summary>
        ''' Also a Double stored as given, like the inherited percentages.
        ''' </summary>
        Private _PositivasExame As Double

        Public Property PositivasExame() As Double
            Get
                Return _PositivasExame
            End Get
            Set(ByVal value As Double)
                _PositivasExame = value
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
        Public Property IDDisciplina() As Integer
            Get
                Return _IDDisciplina
            End Get
            Set(ByVal value As Integer)
                _IDDisciplina = value
            End Set
        End Property
        Public Property IDTurma() As Integer
            Get
                Return _IDTurma
            End Get
            Set(ByVal value As Integer)
                _IDTurma = value
            End Set
        End Property

        Public Property Disciplina() As String
            Get
                Return _disciplina
            End Get
            Set(ByVal value As String)
                _disciplina = value
            End Set
        End Property

        ''' <summary>
        ''' numeroTotal is passed to the base as numeroAlunosApoio, so NumeroAlunosApoio on a
        ''' per-subject row returns that value; the first six arguments keep the base order and the
        ''' five extra ones follow.
        ''' </summary>
        Public Sub New(nomeAno As String, nomeTurma As String, numeroTotal As Integer, percentegem1P As Double, percentegem2P As Double, percentegem3P As Double, disciplina As String, idAno As Integer, idDisciplina As Integer, idTurma As Integer, positivasExame As Double)
            ' In VB a call to MyBase.New must be the first statement of a derived constructor,
            ' which is why the extra fields are assigned after it.
            MyBase.New(nomeAno, nomeTurma, numeroTotal, percentegem1P, percentegem2P, percentegem3P)
            _disciplina = disciplina
            _IDAno = idAno
            _IDDisciplina = idDisciplina
            _IDTurma = idTurma
            _PositivasExame = positivasExame
        End Sub
    End Class


End Namespace
