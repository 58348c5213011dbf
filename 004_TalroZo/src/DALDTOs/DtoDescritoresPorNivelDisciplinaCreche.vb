' Holds a descriptor with its observation texts, the chosen observation, and one evaluation with
' its date. The constructor takes every value as given except the date, which arrives as a string
' and is converted once. IdNivel has no constructor argument. All properties are plain getters and
' setters with no checks.
Namespace DALDTOs
Public Class DtoDescritoresPorNivelDisciplinaCreche

    Private _idTextoObs As Integer
    Private _textoObsPorDominio As String
    Private _textoObsPorDescritor As String
    Private _textoObsPorConteudo As String
    Private _idConteudo As Integer
    Private _idDominio As Integer
    Private _idDescritor As Integer
    Private _textoDescritor As String
    Private _idNivel As Integer
    Private _obsEscolhidas As String
    ''' <summary>
    ''' Stored as a Date rather than the string the constructor receives, so callers read an already
    ''' parsed value. The setter takes a Date directly and does no parsing.
    ''' </summary>
    Private _dataAvaliacao As Date
    Private _avaliacao As String

    Property Avaliacao As String
        Get
            Return _avaliacao
        End Get
        Set(value As String)
            _avaliacao = value
        End Set
    End Property

    Property DataAvaliacao As Date
        Get
            Return _dataAvaliacao
        End Get
        Set(value As Date)
            _dataAvaliacao = value
        End Set
    End Property

    Property TextoObsPorConteudo As String
        Get
            Return _textoObsPorConteudo
        End Get
        Set(value As String)
            _textoObsPorConteudo = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the constructor argument obsSelecionada.
    ''' </summary>
    Property ObsEscolhidas As String
        Get
            Return _obsEscolhidas
        End Get
        Set(value As String)
            _obsEscolhidas = value
        End Set
    End Property

    Property TextoObsPorDominio As String
        Get
            Return _textoObsPorDominio
        End Get
        Set(value As String)
            _textoObsPorDominio = value
        End Set
    End Property

    Property TextoObsPorDescritor As String
        Get
            Return _textoObsPorDescritor
        End Get
        Set(value As String)
            _textoObsPorDescritor = value
        End Set
    End Property

    Property IdTextoObs As Integer
        Get
            Return _idTextoObs
        End Get
        Set(value As Integer)
            _idTextoObs = value
        End Set
    End Property

    Property IdDescritor As Integer
        Get
            Return _idDescritor
        End Get
        Set(value As Integer)
            _idDescritor = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor has no level argument, so this is 0 unless assigned after construction.
    ''' </summary>
    Property IdNivel As Integer
        Get
            Return _idNivel
        End Get
        Set(value As Integer)
            _idNivel = value
        End Set
    End Property

    Property IdConteudo As Integer
        Get
            Return _idConteudo
        End Get
        Set(value As Integer)
            _idConteudo = value
        End Set
    End Property

    Property TextoDescritor As String
        Get
            Return _textoDescritor
        End Get
        Set(value As String)
            _textoDescritor = value
        End Set
    End Property

    ''' <summary>
    ''' dataAvaliacao is turned into a Date with CDate, which follows the current culture's date
    ''' format. A string that CDate cannot read as a date makes the constructor throw
    ''' InvalidCastException, so no object is built. The same numeric text can give a different day
    ''' and month, or fail, on machines with different regional settings.
    ''' </summary>
    Public Sub New(ByVal idDescritor As Integer, idConteudo As Integer, idDominio As Integer,
                   ByVal idTextoObs As Integer, ByVal textoObsPorDominio As String, ByVal textoDescritor As String, ByVal textoObsPorDescritor As String,
                   ByVal textoObsPorConteudo As String, ByVal obsSelecionada As String, avaliacao As String, dataAvaliacao As String)
        _idDescritor = idDescritor
        _idConteudo = idConteudo
        _idDominio = idDominio
        _textoDescritor = textoDescritor
        _idTextoObs = idTextoObs
        _textoObsPorDominio = textoObsPorDominio
        _textoObsPorDescritor = textoObsPorDescritor
        _obsEscolhidas = obsSelecionada
        _textoObsPorConteudo = textoObsPorConteudo
        _avaliacao = avaliacao
        _dataAvaliacao = CDate(dataAvaliacao)
    End Sub

End Class
End Namespace
