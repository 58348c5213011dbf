' Holds one row of support-lesson figures for a year, class and discipline, each given as an id
' plus a display name. It also carries the number of students in support, the lessons given as an
' integer and the lessons attended as a string. All nine values come in through the constructor in
' a fixed positional order. Plain read-write properties expose them, and nothing is computed here.
Namespace DALDTOs
Public Class DtoAssistidasDadasApoios
    Private _IDAno As Integer
    Private _nomeAno As String
    Private _IDTurma As Integer
    Private _nomeTurma As String
    Private _IDDisciplina As Integer
    Private _nomeDisciplina As String
    Private _numeroAlunosApoio As Integer
    Private _aulasDadas As Integer
    ''' <summary>
    ''' Attended lessons are kept as a String while lessons given are an Integer, so any arithmetic
    ''' or comparison between the two needs the caller to convert this value first.
    ''' </summary>
    Private _aulasAssistidas As String
    Public Property IDAno As Integer
        Get
            Return _IDAno
        End Get
        Set(value As Integer)
            _IDAno = value
        End Set
    End Property

    Public Property IDTurma As Integer
        Get
            Return _IDTurma
        End Get
        Set(value As Integer)
            _IDTurma = value
        End Set
    End Property

    Public Property NumeroAlunosApoio As Integer
        Get
            Return _numeroAlunosApoio
        End Get
        Set(value As Integer)
            _numeroAlunosApoio = value
        End Set
    End Property

    Public Property AulasDadas As Integer
        Get
            Return _aulasDadas
        End Get
        Set(value As Integer)
            _aulasDadas = value
        End Set
    End Property

    Public Property AulasAssistidas As String
        Get
            Return _aulasAssistidas
        End Get
        Set(value As String)
            _aulasAssistidas = value
        End Set
    End Property

    Public Property IDDisciplina As Integer
        Get
            Return _IDDisciplina
        End Get
        Set(value As Integer)
            _IDDisciplina = value
        End Set
    End Property

    Public Property NomeAno As String
        Get
            Return _nomeAno
        End Get
        Set(value As String)
            _nomeAno = value
        End Set
    End Property

    Public Property NomeTurma As String
        Get
            Return _nomeTurma
        End Get
        Set(value As String)
            _nomeTurma = value
        End Set
    End Property

    Public Property NomeDisciplina As String
        Get
            Return _nomeDisciplina
        End Get
        Set(value As String)
            _nomeDisciplina = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters pair each id with its name (year, class, discipline) before the three
    ''' figures. Many neighbouring parameters share a type, so swapped arguments still compile, and
    ''' callers must keep this exact order.
    ''' </summary>
    Public Sub New(iDAno As Integer, nomeAno As String, iDTurma As Integer, nomeTurma As String, iDDisciplina As Integer, nomeDisciplina As String, numeroAlunosApoio As Integer, aulasDadas As Integer, aulasAssistidas As String)
        _IDAno = iDAno
        _nomeAno = nomeAno
        _IDTurma = iDTurma
        _nomeTurma = nomeTurma
        _IDDisciplina = iDDisciplina
        _nomeDisciplina = nomeDisciplina
        _numeroAlunosApoio = numeroAlunosApoio
        _aulasDadas = aulasDadas
        _aulasAssistidas = aulasAssistidas
    End Sub
End Class
End Namespace
