' Holds an IdDominio with a Descricao, a DataConclusao and an age range given by IdadeMinima and
' IdadeMaxima, all set by the constructor and replaceable through properties.
Namespace DALDTOs
Public Class DtoIdadesCreche
    Private _idDominio As Integer
    Private _descricao As String
    ''' <summary>
    ''' Kept as a String rather than a Date, so no parsing or format check happens here. Whatever
    ''' text the caller supplies, including an empty string or Nothing, is returned unchanged.
    ''' </summary>
    Private _dataConclusao As String
    Private _idadeMinima As Integer
    Private _idadeMaxima As Integer

    Public Property IdDominio() As Integer
        Get
            Return _idDominio
        End Get
        Set(ByVal value As Integer)
            _idDominio = value
        End Set
    End Property

    Public Property IdadeMaxima() As Integer
        Get
            Return _idadeMaxima
        End Get
        Set(ByVal value As Integer)
            _idadeMaxima = value
        End Set
    End Property

    Public Property IdadeMinima() As Integer
        Get
            Return _idadeMinima
        End Get
        Set(ByVal value As Integer)
            _idadeMinima = value
        End Set
    End Property


    Public Property Descricao() As String
        Get
            Return _descricao
        End Get
        Set(ByVal value As String)
            _descricao = value
        End Set
    End Property
    Public Property DataConclusao() As String
        Get
            Return _dataConclusao
        End Get
        Set(ByVal value As String)
            _dataConclusao = value
        End Set
    End Property

    ''' <summary>
    ''' Ages are stored as given, with no check that idadeMinima does not exceed idadeMaxima.
    ''' </summary>
    Public Sub New(ByVal idDominio As Integer, ByVal descricao As String, ByVal dataDeConclusao As String, ByVal idadeMinima As Integer, ByVal idadeMaxima As Integer)
        _idDominio = idDominio
        _descricao = descricao
        _dataConclusao = dataDeConclusao
        _idadeMinima = idadeMinima
        _idadeMaxima = idadeMaxima
    End Sub
End Class
End Namespace
