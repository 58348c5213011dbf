' Carries one row of totals per teacher, discipline and year: counts of students, passing grades,
' passing exam grades and transitions, each beside a percentage. The class only stores values and
' computes no percentage from the counts, so whoever fills it keeps each total and percentage
' consistent. Every property is a plain get/set over a private field, and the constructor assigns
' the fields directly.
Namespace DALDTOs

Public Class DtoTotalAlunoPorDocenteDiscipliaAno
    Private _idProfessorApoio As Integer
    Private _nomeProfessorApoio As String
    Private _idDisciplina As Integer
    Private _nomeDisciplina As String
    Private _idAno As Integer
    Private _nomeAno As String
    Private _numeroAlunos As Integer
    Private _TotalPositivas As Integer
    Private _PercetagemPositivas As Double
    Private _TotalPositivasExame As Integer
    Private _PercetagemPositivasExame As Double
    ''' <summary>
    ''' Typed Double even though the other totals are Integer, so a fractional value is accepted
    ''' here.
    ''' </summary>
    Private _ToltalTransita As Double
    Private _PercetagemTransita As Double

    Public Property IDProfessorApoio() As Integer
        Get
            Return _idProfessorApoio
        End Get
        Set(value As Integer)
            _idProfessorApoio = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as NomeProfessor although the field and the constructor parameter are named
    ''' nomeProfessorApoio.
    ''' </summary>
    Public Property NomeProfessor() As String
        Get
            Return _nomeProfessorApoio
        End Get
        Set(value As String)
            _nomeProfessorApoio = value
        End Set
    End Property


    Public Property IDDisciplina() As Integer
        Get
            Return _idDisciplina
        End Get
        Set(value As Integer)
            _idDisciplina = value
        End Set
    End Property

    Public Property NomeDisciplina() As String
        Get
            Return _nomeDisciplina
        End Get
        Set(value As String)
            _nomeDisciplina = value
        End Set
    End Property

    Public Property IDAno() As Integer
        Get
            Return _idAno
        End Get
        Set(value As Integer)
            _idAno = value
        End Set
    End Property

    Public Property NomeAno() As String
        Get
            Return _nomeAno
        End Get
        Set(value As String)
            _nomeAno = value
        End Set
    End Property

    Public Property NumeroAlunos() As Integer
        Get
            Return _numeroAlunos
        End Get
        Set(value As Integer)
            _numeroAlunos = value
        End Set
    End Property
    Public Property TotalPositivas() As Integer
        Get
            Return _TotalPositivas
        End Get
        Set(value As Integer)
            _TotalPositivas = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as passed and no scale is enforced: a caller with 18 positives out of 24
    ''' students could pass 75 or 0.75, and this class would keep either.
    ''' </summary>
    Public Property PercetagemPositivas() As Double
        Get
            Return _PercetagemPositivas
        End Get
        Set(value As Double)
            _PercetagemPositivas = value
        End Set
    End Property


    Public Property TotalPositivasExame() As Integer
        Get
            Return _TotalPositivasExame
        End Get
        Set(value As Integer)
            _TotalPositivasExame = value
        End Set
    End Property

    Public Property PercetagemPositivasExame() As Double
        Get
            Return _PercetagemPositivasExame
        End Get
        Set(value As Double)
            _PercetagemPositivasExame = value
        End Set
    End Property

    Public Property ToltalTransita() As Double
        Get
            Return _ToltalTransita
        End Get
        Set(value As Double)
            _ToltalTransita = value
        End Set
    End Property

    Public Property PercetagemTransita() As Double
        Get
            Return _PercetagemTransita
        End Get
        Set(value As Double)
            _PercetagemTransita = value
        End Set
    End Property

    ''' <summary>
    ''' Argument order differs from property order: the transition percentage comes before its
    ''' total, the positives percentage before its count, and the exam count before its percentage,
    ''' so positional calls must follow this signature rather than the field list.
    ''' </summary>
    Public Sub New(idProfessorApoio As Integer, nomeProfessorApoio As String, idDisciplina As Integer, nomeDisciplina As String, idAno As Integer, nomeAno As String, numeroAlunos As Integer, percetagemTransita As Double, toltalTransita As Double, percetagemPositivas As Double, totalPositivas As Integer, TotalPositivasExame As Integer, percetagemPositivasExame As Double)

        _idProfessorApoio = idProfessorApoio
        _nomeProfessorApoio = nomeProfessorApoio
        _idDisciplina = idDisciplina
        _nomeDisciplina = nomeDisciplina
        _idAno = idAno
        _nomeAno = nomeAno
        _numeroAlunos = numeroAlunos
        _PercetagemTransita = percetagemTransita
        _ToltalTransita = toltalTransita
        _PercetagemPositivas = percetagemPositivas
        _TotalPositivas = totalPositivas
        ' Here TotalPositivasExame names the parameter, which hides the property of the same name
        ' because VB names are case-insensitive, so the field receives the argument.
        _TotalPositivasExame = TotalPositivasExame
        _PercetagemPositivasExame = percetagemPositivasExame
    End Sub

End Class
End Namespace
