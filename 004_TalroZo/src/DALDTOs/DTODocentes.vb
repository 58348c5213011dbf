' Carries one teacher record: full and short names, process number, identity and tax numbers,
' email, phone, a teacher key and a reference to a professor. The nine-argument constructor stores
' each value directly, and the properties read and write the same fields with no checks or
' conversion.
Namespace DALDTOs
Public Class DTODocentes
    Private _Nome As String
    Private _NomeReduzido As String
    Private _Processo As Integer
    ''' <summary>
    ''' BI is text here, so leading zeros or letters are kept. NIF is an Integer and must fit its
    ''' range, which tops out at 2,147,483,647.
    ''' </summary>
    Private _BI As String
    Private _NIF As Integer
    Private _Email As String
    Private _Telefone As String
    Private _Pk_Docente As Integer
    Private _Fk_Professor As Integer

    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    Public Property NomeReduzido() As String
        Get
            Return _NomeReduzido
        End Get
        Set(ByVal value As String)
            _NomeReduzido = value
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

    Public Property BI() As String
        Get
            Return _BI
        End Get
        Set(ByVal value As String)
            _BI = value
        End Set
    End Property

    Public Property NIF() As Integer
        Get
            Return _NIF
        End Get
        Set(ByVal value As Integer)
            _NIF = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Public Property Telefone() As String
        Get
            Return _Telefone
        End Get
        Set(ByVal value As String)
            _Telefone = value
        End Set
    End Property

    Public Property Pk_Docente() As Integer
        Get
            Return _Pk_Docente
        End Get
        Set(ByVal value As Integer)
            _Pk_Docente = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named Fk_ProfessorIdent but reads and writes _Fk_Professor, which the
    ''' constructor's last argument fills.
    ''' </summary>
    Public Property Fk_ProfessorIdent() As Integer
        Get
            Return _Fk_Professor
        End Get
        Set(ByVal value As Integer)
            _Fk_Professor = value
        End Set
    End Property

    ''' <summary>
    ''' Pk_DocenteIdent, the eighth argument, goes into Pk_Docente, and Fk_Professor, the ninth,
    ''' goes into Fk_ProfessorIdent. Both are Integer, so swapping them compiles and silently
    ''' exchanges the two keys.
    ''' </summary>
    Public Sub New(ByVal Nome As String, ByVal NomeReduzido As String, ByVal Processo As Integer, ByVal BI As String, ByVal NIF As Integer, ByVal Email As String, ByVal Telefone As String, ByVal Pk_DocenteIdent As Integer, ByVal Fk_Professor As Integer)
        _Nome = Nome
        _NomeReduzido = NomeReduzido
        _Processo = Processo
        _BI = BI
        _NIF = NIF
        _Email = Email
        _Telefone = Telefone
        _Pk_Docente = Pk_DocenteIdent
        _Fk_Professor = Fk_Professor
    End Sub

End Class
End Namespace
