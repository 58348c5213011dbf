' Carries one modular training entry as listed for a student: its key, code, UFCD, hours, class,
' start and end, the student's attendance count, a certification flag, and the teacher's key and
' name. The constructor's argument order differs from the field order: it takes the key first and
' the teacher name last. Every value is stored unchanged, and the properties expose the same
' fields for reading and editing.
Namespace DALDTOs
Public Class DTOFModularesMenuAlunos
    Private _Codigo As String
    Private _UFCD As String
    ''' <summary>
    ''' Horas, Inicio and Fim are held as text, so sorting compares characters unless the caller
    ''' parses them first. For example, "10" sorts before "9".
    ''' </summary>
    Private _Horas As String
    Private _Turma As String
    Private _Inicio As String
    Private _Fim As String
    Private _Fk_Professor As Integer
    Private _Pk_FormacaoModular As Integer
    Private _NomeDocente As String
    ''' <summary>
    ''' Presencas is an Integer count here, unlike the text attendance fields of
    ''' DTOAlunoParaFormacao.
    ''' </summary>
    Private _Presencas As Integer
    Private _Certificacao As Boolean

    Public Property NomeDocente() As String
        Get
            Return _NomeDocente
        End Get
        Set(ByVal value As String)
            _NomeDocente = value
        End Set
    End Property

    Public Property Pk_FormacaoModular() As Integer
        Get
            Return _Pk_FormacaoModular
        End Get
        Set(ByVal value As Integer)
            _Pk_FormacaoModular = value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
        End Set
    End Property

    Public Property UFCD() As String
        Get
            Return _UFCD
        End Get
        Set(ByVal value As String)
            _UFCD = value
        End Set
    End Property

    Public Property Horas() As String
        Get
            Return _Horas
        End Get
        Set(ByVal value As String)
            _Horas = value
        End Set
    End Property

    Public Property Turma() As String
        Get
            Return _Turma
        End Get
        Set(ByVal value As String)
            _Turma = value
        End Set
    End Property
    Public Property Inicio() As String
        Get
            Return _Inicio
        End Get
        Set(ByVal value As String)
            _Inicio = value
        End Set
    End Property

    Public Property Fim() As String
        Get
            Return _Fim
        End Get
        Set(ByVal value As String)
            _Fim = value
        End Set
    End Property

    Public Property Fk_Professor() As Integer
        Get
            Return _Fk_Professor
        End Get
        Set(ByVal value As Integer)
            _Fk_Professor = value
        End Set
    End Property

    Public Property Presencas() As Integer
        Get
            Return _Presencas
        End Get
        Set(ByVal value As Integer)
            _Presencas = value
        End Set
    End Property

    Public Property Certificacao() As Boolean
        Get
            Return _Certificacao
        End Get
        Set(ByVal value As Boolean)
            _Certificacao = value
        End Set
    End Property

    ''' <summary>
    ''' Positions matter. The first Integer is the module key, Presenca comes before Certificacao,
    ''' and FK_Professor is the Integer just before NomeDocente. Swapping the two Integer keys or
    ''' the attendance count compiles but puts the values in the wrong properties.
    ''' </summary>
    Public Sub New(ByVal Pk_FModulares As Integer, ByVal Codigo As String, ByVal UFCD As String, ByVal Horas As String, ByVal Turma As String, ByVal Inicio As String, ByVal Fim As String, ByVal Presenca As Integer, ByVal Certificacao As Boolean, ByVal FK_Professor As Integer, ByVal NomeDocente As String)
        _Codigo = Codigo
        _UFCD = UFCD
        _Horas = Horas
        _Turma = Turma
        _Inicio = Inicio
        _Fim = Fim
        _Fk_Professor = FK_Professor
        _Certificacao = Certificacao
        _Presencas = Presenca
        _Pk_FormacaoModular = Pk_FModulares
        _NomeDocente = NomeDocente
    End Sub

End Class
End Namespace
