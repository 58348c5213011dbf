' Holds one student's row for a class list: an order number, a name, a process number and a key to
' an enrolment line. The constructor sets all four, and plain properties read or replace them
' afterwards.
Namespace DALDTOs
Public Class DTOAlunoTurmaParaPautas

#Region "Properties"
    Private _Numero_Ordem As Integer
    Public Property Numero_Ordem() As Integer
        Get
            Return _Numero_Ordem
        End Get
        Set(ByVal value As Integer)
            _Numero_Ordem = value
        End Set
    End Property
    Private _Nome As String
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property
    Private _Numero_Processo As Integer
    Public Property Numero_Processo() As Integer
        Get
            Return _Numero_Processo
        End Get
        Set(ByVal value As Integer)
            _Numero_Processo = value
        End Set
    End Property
    Private _FK_LinhaMatricula As Integer
    Public Property FK_LinhaMatricula() As Integer
        Get
            Return _FK_LinhaMatricula
        End Get
        Set(ByVal value As Integer)
            _FK_LinhaMatricula = value
        End Set
    End Property
#End Region

#Region "Overloads"

    ''' <summary>
    ''' This is the only constructor, so VB provides no parameterless one and every instance needs
    ''' all four values. The arguments go straight into the backing fields without checks.
    ''' </summary>
    Public Sub New(ByVal numOrdem As Integer, ByVal nome As String, ByVal numProcesso As Integer, ByVal fkLinhaMatricula As Integer)
        _Numero_Ordem = numOrdem
        _Nome = nome
        _Numero_Processo = numProcesso
        _FK_LinhaMatricula = fkLinhaMatricula
    End Sub

#End Region


End Class
End Namespace
