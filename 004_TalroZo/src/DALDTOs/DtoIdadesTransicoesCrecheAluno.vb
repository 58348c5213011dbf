' Holds per-student data for an IdDominio and an IdTansicao: a Descricao, DataConclusao as text,
' an age range, a current age in months and an Editavel flag. The constructor sets seven of the
' nine fields. IdadeActualEmMeses and Editavel are left at their type defaults and must be
' assigned through their properties afterwards.
Namespace DALDTOs
Public Class DtoIdadesTransicoesCrecheAluno
    Private _idDominio As Integer
    Private _descricao As String
    Private _dataConclusao As String
    Private _idAluno As Integer
    Private _idTansicao As Integer
    ''' <summary>
    ''' Stays False after construction until the property is set, since the constructor does not
    ''' take it.
    ''' </summary>
    Private _editavel As Boolean
    ''' <summary>
    ''' Starts at 0 because the constructor does not set it, so code that reads it before assignment
    ''' sees 0 rather than a real age.
    ''' </summary>
    Private _idadeActualEmMeses As Integer
    Private _idadeMin As Integer
    Private _idadeMax As Integer

    Public Property IdadeMin() As Integer
        Get
            Return _idadeMin
        End Get
        Set(ByVal value As Integer)
            _idadeMin = value
        End Set
    End Property
    Public Property IdadeMax() As Integer
        Get
            Return _idadeMax
        End Get
        Set(ByVal value As Integer)
            _idadeMax = value
        End Set
    End Property

    Public Property IdadeActualEmMeses() As Integer
        Get
            Return _idadeActualEmMeses
        End Get
        Set(ByVal value As Integer)
            _idadeActualEmMeses = value
        End Set
    End Property

    Public Property Editavel() As Boolean
        Get
            Return _editavel
        End Get
        Set(ByVal value As Boolean)
            _editavel = value
        End Set
    End Property

    Public Property IdTansicao() As Integer
        Get
            Return _idTansicao
        End Get
        Set(ByVal value As Integer)
            _idTansicao = value
        End Set
    End Property

    Public Property IdAluno() As Integer
        Get
            Return _idAluno
        End Get
        Set(ByVal value As Integer)
            _idAluno = value
        End Set
    End Property

    Public Property IdDominio() As Integer
        Get
            Return _idDominio
        End Get
        Set(ByVal value As Integer)
            _idDominio = value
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
    ''' Parameter and property names differ here: idTransicao is stored in _idTansicao and exposed
    ''' as IdTansicao, while idadeMinima and idadeMaxima go to the IdadeMin and IdadeMax properties.
    ''' </summary>
    Public Sub New(ByVal idDominio As Integer, ByVal descricao As String, ByVal dataDeConclusao As String, ByVal idAluno As Integer, ByVal idTransicao As Integer, ByVal idadeMinima As Integer, ByVal idadeMaxima As Integer)
        _idDominio = idDominio
        _descricao = descricao
        _dataConclusao = dataDeConclusao
        _idAluno = idAluno
        _idTansicao = idTransicao
        _idadeMin = idadeMinima
        _idadeMax = idadeMaxima
    End Sub
End Class
End Namespace
