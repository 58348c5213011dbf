' Carries one student's row for a training session: identifiers, process number, name, attendance
' and absence text, a certification flag, a link to the training and a flag for whether absences
' exist. The single constructor stores every value as given, and the read/write properties expose
' them. Callers must supply all eight values at once, and nothing is checked or converted on the
' way.
Namespace DALDTOs
Public Class DTOAlunoParaFormacao
    Private _Pk_Aluno, _Processo As Integer
    Private _Nome As String
    ''' <summary>
    ''' Presencas and Faltas are kept as text, not numbers, so any count or format is whatever the
    ''' caller put in, and a Nothing argument stays Nothing.
    ''' </summary>
    Private _Presencas As String
    Private _Faltas As String
    Private _Certificacao As Boolean
    Private _Fk_Formacao As Integer

    Public Property Pk_Aluno() As Integer
        Get
            Return _Pk_Aluno
        End Get
        Set(ByVal value As Integer)
            _Pk_Aluno = value
        End Set
    End Property

    Public Property Processo() As Integer
        Get
            Return _Processo
        End Get
        Set(ByVal value As Integer)
            _Processo = value
        End Set
    End Property

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    Public Property Presencas() As String
        Get
            Return _Presencas
        End Get
        Set(ByVal value As String)
            _Presencas = value
        End Set
    End Property

    Public Property Faltas() As String
        Get
            Return _Faltas
        End Get
        Set(ByVal value As String)
            _Faltas = value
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

    Public Property Fk_Formacao() As Integer
        Get
            Return _Fk_Formacao
        End Get
        Set(ByVal value As Integer)
            _Fk_Formacao = value
        End Set
    End Property

    ''' <summary>
    ''' The False initializer runs before the constructor body. The constructor then always
    ''' overwrites it with the temAusencias argument, so the default is never seen on an object
    ''' built through that constructor.
    ''' </summary>
    Public Property TemAusencias As Boolean = False
    Public Sub New(ByVal Pk_Aluno As Integer, ByVal Processo As Integer, ByVal Nome As String, ByVal Presencas As String, ByVal Faltas As String, ByVal Certificacao As Boolean, ByVal Fk_Formacao As Integer, ByVal temAusencias As Boolean)
        _Pk_Aluno = Pk_Aluno
        _Processo = Processo
        _Nome = Nome
        _Presencas = Presencas
        _Faltas = Faltas
        _Certificacao = Certificacao
        _Fk_Formacao = Fk_Formacao
        Me.TemAusencias = temAusencias
    End Sub

End Class
End Namespace
