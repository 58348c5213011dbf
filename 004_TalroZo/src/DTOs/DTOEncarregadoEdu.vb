' Collects one record's values as independent mutable properties: free-text strings such as Nome,
' Email, NIF and phone numbers, and integer fields prefixed Fk_. Nothing is set at construction,
' so an instance starts with every string as Nothing and every integer as 0, and is then filled
' through the setters one at a time. No property validates, trims or formats its input, and none
' depends on another, so the order of assignment does not matter.
Namespace DTOs
Public Class DTOEncarregadoEdu


    ''' <summary>
    ''' Tipo is a bare integer; the class gives no meaning to its values and accepts any of them,
    ''' including 0 when it is never assigned.
    ''' </summary>
    Private _Tipo As Integer

    Public Property Tipo() As Integer
        Get
            Return _Tipo
        End Get
        Set(ByVal value As Integer)
            _Tipo = value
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

    Private _Email As String

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Private _Fax As String

    Public Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property

    ''' <summary>
    ''' NIF is kept as a String rather than a number, so leading zeros and any formatting in the
    ''' input survive unchanged.
    ''' </summary>
    Private _NIF As String


    Public Property NIF() As String
        Get
            Return _NIF
        End Get
        Set(ByVal value As String)
            _NIF = value
        End Set
    End Property

    ''' <summary>
    ''' Each Fk_ field stays 0 until it is set, so a reader cannot tell an unassigned value from an
    ''' explicit 0.
    ''' </summary>
    Private _Fk_Nacionalidade As Integer

    Public Property Fk_Nacionalidade() As Integer
        Get
            Return _Fk_Nacionalidade
        End Get
        Set(ByVal value As Integer)
            _Fk_Nacionalidade = value
        End Set
    End Property

    Private _Fk_Naturalidade As Integer
    Public Property Fk_Naturalidade() As Integer
        Get
            Return _Fk_Naturalidade
        End Get
        Set(ByVal value As Integer)
            _Fk_Naturalidade = value
        End Set
    End Property

    Private _Fk_Freguesia As Integer
    Public Property Fk_Freguesia() As Integer
        Get
            Return _Fk_Freguesia
        End Get
        Set(ByVal value As Integer)
            _Fk_Freguesia = value
        End Set
    End Property

    Private _Fk_CodigoPostal As Integer

    Public Property Fk_CodigoPostal() As Integer
        Get
            Return _Fk_CodigoPostal
        End Get
        Set(ByVal value As Integer)
            _Fk_CodigoPostal = value
        End Set
    End Property

    ''' <summary>
    ''' Telefone and Telemovel are strings, so spaces, plus signs and leading zeros pass through
    ''' untouched.
    ''' </summary>
    Private _Telefone As String

    Public Property Telefone() As String
        Get
            Return _Telefone
        End Get
        Set(ByVal value As String)
            _Telefone = value
        End Set
    End Property

    Private _Telemovel As String

    Public Property Telemovel() As String
        Get
            Return _Telemovel
        End Get
        Set(ByVal value As String)
            _Telemovel = value
        End Set
    End Property

    Private _Residencia As String

    Public Property Residencia() As String
        Get
            Return _Residencia
        End Get
        Set(ByVal value As String)
            _Residencia = value
        End Set
    End Property

    Private _Fk_SituacaoEmprego As Integer

    Public Property Fk_SituacaoEmprego() As Integer
        Get
            Return _Fk_SituacaoEmprego
        End Get
        Set(ByVal value As Integer)
            _Fk_SituacaoEmprego = value
        End Set
    End Property

    Private _Fk_Profissao As Integer

    Public Property Fk_Profissao() As Integer
        Get
            Return _Fk_Profissao
        End Get
        Set(ByVal value As Integer)
            _Fk_Profissao = value
        End Set
    End Property

    Private _Fk_FormacaoProfissional As Integer

    Public Property Fk_FormacaoProfissional() As Integer
        Get
            Return _Fk_FormacaoProfissional
        End Get
        Set(ByVal value As Integer)
            _Fk_FormacaoProfissional = value
        End Set
    End Property

    ''' <summary>
    ''' The empty constructor leaves every field at its default, so callers must assign each
    ''' property they need afterwards.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
