' Holds a descriptor id and text together with the id and name of its domain, all writable after
' construction. The class also declares the non-generic IComparer interface.
Namespace DALDTOs
Public Class DtoDescritoresComDominio
    Implements IComparer

    Private _idDominio As Integer
    Private _idDescritor As Integer
    Private _dominio As String
    Private _descritor As String

    Property IdDescritor As Integer


        Get
            Return _idDescritor
        End Get
        Set(value As Integer)
            _idDescritor = value
        End Set
    End Property
    Property IdDominio As Integer
        Get
            Return _idDominio
        End Get
        Set(value As Integer)
            _idDominio = value
        End Set
    End Property
    Property Descritor As String
        Get
            Return _descritor
        End Get
        Set(value As String)
            _descritor = value
        End Set
    End Property
    Property Dominio As String
        Get
            Return _dominio
        End Get
        Set(value As String)
            _dominio = value
        End Set
    End Property
    ''' <summary>
    ''' The descriptor id comes first and the domain id second, the reverse of the field declaration
    ''' order. They are followed by the descriptor text and then the domain name; both are strings,
    ''' so swapping them still compiles.
    ''' </summary>
    Public Sub New(ByVal idDescritor As Integer, ByVal idDominio As Integer, ByVal descritor As String, ByVal dominio As String)
        _idDominio = idDominio
        _idDescritor = idDescritor
        _dominio = dominio
        _descritor = descritor
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

    End Function
End Class
End Namespace
