' Carries one student's line in a lesson summary: absence, student and summary keys, process
' number, name, an attendance count and absence text. The constructor takes the three keys first,
' in the order absence, student, summary, then the rest, and stores each one as given. The
' properties allow later edits.
Namespace DALDTOs
Public Class DTOAlunosSumarios
    ''' <summary>
    ''' Four Integer fields share one declaration, and each one is 0 until the constructor assigns
    ''' it.
    ''' </summary>
    Private _Pk_Aluno, _Processo, _Pk_Sumario, _Pk_Ausencia As Integer
    Private _Nome As String
    ''' <summary>
    ''' Presencas is numeric here while Ausencias is text, so the two cannot be compared or summed
    ''' until Ausencias is converted.
    ''' </summary>
    Private _Presencas As Integer
    Private _Ausencias As String

    Public Property Pk_Ausencia() As Integer
        Get
            Return _Pk_Ausencia
        End Get
        Set(ByVal value As Integer)
            _Pk_Ausencia = value
        End Set
    End Property
    Public Property Pk_Sumario() As Integer
        Get
            Return _Pk_Sumario
        End Get
        Set(ByVal value As Integer)
            _Pk_Sumario = value
        End Set
    End Property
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

    Public Property Presencas() As Integer
        Get
            Return _Presencas
        End Get
        Set(ByVal value As Integer)
            _Presencas = value
        End Set
    End Property

    Public Property Ausencias() As String
        Get
            Return _Ausencias
        End Get
        Set(ByVal value As String)
            _Ausencias = value
        End Set
    End Property

    Public Sub New(ByVal Pk_Ausencia As Integer, ByVal Pk_Aluno As Integer, ByVal Pk_Sumario As Integer, ByVal Processo As Integer, ByVal Nome As String, ByVal Presencas As Integer, ByVal Ausencias As String)
        _Pk_Ausencia = Pk_Ausencia
        _Pk_Aluno = Pk_Aluno
        _Pk_Sumario = Pk_Sumario
        _Processo = Processo
        _Nome = Nome
        _Presencas = Presencas
        _Ausencias = Ausencias
    End Sub
End Class
End Namespace
