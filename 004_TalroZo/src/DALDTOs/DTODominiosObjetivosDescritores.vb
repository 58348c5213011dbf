' Carries one row linking a Dominio, an Objetivo and a Descritor, each as an integer ID plus its
' text, together with an IDDistribuicaoCurricular and a list of DTOPlanificacaoPeriodoMetas. The
' only constructor takes all eight values, so an instance cannot be created without supplying
' them, and every property can be read and replaced afterwards. No value is checked: zeros,
' Nothing strings and a Nothing list are all stored as given.
Namespace DALDTOs
Public Class DTODominiosObjetivosDescritores
    Private _IDDominio As Integer
    Private _IDObjetivo As Integer
    Private _IDDescritor As Integer
    Private _Dominio As String
    Private _Objetivo As String
    Private _Descritor As String
    Private _IDDistribuicaoCurricular As Integer
    ''' <summary>
    ''' Holds the same List object the caller passed in, not a copy, so items added or removed
    ''' through either reference are seen by both; it is Nothing if the constructor was given
    ''' Nothing.
    ''' </summary>
    Private _LPlanificaoPeriodoMeta As List(Of DTOPlanificacaoPeriodoMetas)

    Public Property IDDominio() As Integer
        Get
            Return _IDDominio
        End Get
        Set(ByVal value As Integer)
            _IDDominio = value
        End Set
    End Property

    Public Property IDObjetivo() As Integer
        Get
            Return _IDObjetivo
        End Get
        Set(ByVal value As Integer)
            _IDObjetivo = value
        End Set
    End Property

    Public Property IDDescritor() As Integer
        Get
            Return _IDDescritor
        End Get
        Set(ByVal value As Integer)
            _IDDescritor = value
        End Set
    End Property

    Public Property Dominio() As String
        Get
            Return _Dominio
        End Get
        Set(ByVal value As String)
            _Dominio = value
        End Set
    End Property

    Public Property Objetivo() As String
        Get
            Return _Objetivo
        End Get
        Set(ByVal value As String)
            _Objetivo = value
        End Set
    End Property

    Public Property Descritor() As String
        Get
            Return _Descritor
        End Get
        Set(ByVal value As String)
            _Descritor = value
        End Set
    End Property

    Public Property IDDistribuicaoCurricular() As Integer
        Get
            Return _IDDistribuicaoCurricular
        End Get
        Set(ByVal value As Integer)
            _IDDistribuicaoCurricular = value
        End Set
    End Property

    Public Property LPlanificaoPeriodoMeta() As List(Of DTOPlanificacaoPeriodoMetas)
        Get
            Return _LPlanificaoPeriodoMeta
        End Get
        Set(ByVal value As List(Of DTOPlanificacaoPeriodoMetas))
            _LPlanificaoPeriodoMeta = value
        End Set
    End Property

    ''' <summary>
    ''' Callers must pass the three IDs in the order Dominio, Objetivo, Descritor, then the three
    ''' texts in the same order. The assignments below run in a different order, which has no effect
    ''' because each line writes a separate field.
    ''' </summary>
    Public Sub New(ByVal idDominioMeta As Integer, ByVal idObjetivoMeta As Integer, ByVal idDescritorMetas As Integer, ByVal dominioMeta As String, ByVal objetivoMeta As String, ByVal descritorMetas As String, ByVal idDistribuicaoCurricular As Integer, ByVal lPlanificacaoPeriodoMeta As List(Of DTOPlanificacaoPeriodoMetas))
        _IDDominio = idDominioMeta
        _IDDescritor = idDescritorMetas
        _IDObjetivo = idObjetivoMeta
        _Dominio = dominioMeta
        _Objetivo = objetivoMeta
        _Descritor = descritorMetas
        _IDDistribuicaoCurricular = idDistribuicaoCurricular
        _LPlanificaoPeriodoMeta = lPlanificacaoPeriodoMeta
    End Sub

End Class
End Namespace
