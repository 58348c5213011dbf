' Carries a registered student's summary: name, an inscription key, identity number, phone,
' whether an RVCC process is under way, training hours and the registration date. The constructor
' sets all seven values once, and the properties allow later changes; nothing is parsed or
' validated.
Namespace DALDTOs
Public Class DTOAlunosInscrito

    Private _Nome As String
    Private _Pk_Inscrico As Integer
    Private _BI As Integer
    Private _Telefone As String
    Private _EstaEmProcessoRVCC As Boolean
    Private _HorasDeFormacao As Integer
    ''' <summary>
    ''' The registration date is kept as text, so its format is whatever the caller supplied, and
    ''' date arithmetic needs parsing first.
    ''' </summary>
    Private _DataDeInscricao As String
    Public Property Nome() As String
        Get
            Return _Nome
        End Get
        Set(ByVal value As String)
            _Nome = value
        End Set
    End Property

    Public Property Pk_Inscrico() As Integer
        Get
            Return _Pk_Inscrico
        End Get
        Set(ByVal value As Integer)
            _Pk_Inscrico = value
        End Set
    End Property

    Public Property BI() As Integer
        Get
            Return _BI
        End Get
        Set(ByVal value As Integer)
            _BI = value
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

    Public Property EstaEmProcessoRVCC() As Boolean
        Get
            Return _EstaEmProcessoRVCC
        End Get
        Set(ByVal value As Boolean)
            _EstaEmProcessoRVCC = value
        End Set
    End Property
''' <summary>
''' The property is named HoraDeFormacao while its field is _HorasDeFormacao, so callers reading
''' hours must use this singular name.
''' </summary>
Public Property HoraDeFormacao() As Integer
        Get
            Return _HorasDeFormacao
        End Get
        Set(ByVal value As Integer)
            _HorasDeFormacao = value
        End Set
    End Property

    Public Property DataDeInscricao() As String
        Get
            Return _DataDeInscricao
        End Get
        Set(ByVal value As String)
            _DataDeInscricao = value
        End Set
    End Property
    ''' <summary>
    ''' The second argument, named Pk_Aluno, is stored as Pk_Inscrico, so whatever key the caller
    ''' passes there is what Pk_Inscrico returns.
    ''' </summary>
    Public Sub New(ByVal Nome As String, ByVal Pk_Aluno As Integer, ByVal BI As Integer, ByVal Telefone As String, ByVal EstaEmProcessoRVCC As Boolean, ByVal HoraDeFormacao As Integer, ByVal DataDeInscricao As String)
        _Nome = Nome
        _Pk_Inscrico = Pk_Aluno
        _BI = BI
        _Telefone = Telefone
        _EstaEmProcessoRVCC = EstaEmProcessoRVCC
        _HorasDeFormacao = HoraDeFormacao
        _DataDeInscricao = DataDeInscricao
    End Sub
End Class
End Namespace
