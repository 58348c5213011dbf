' Groups a domain, an objective and a descriptor, each with its id and text, together with a
' curricular distribution id, a month number and the day-planning entries for that month. Option
' Strict rejects implicit narrowing, so callers must pass values that are already Integer, String
' and List. Each property is a plain field wrapper with no checks.
Option Strict On
Option Explicit On

Namespace DALDTOs
Public Class DTODominiosObjetivosDescritoresDias

#Region "Properties"

    Private _IDDominio As Integer
    Public Property IDDominio() As Integer
        Get
            Return _IDDominio
        End Get
        Set(value As Integer)
            _IDDominio = value
        End Set
    End Property
    Private _IDObjetivo As Integer
    Public Property IDObjetivo() As Integer
        Get
            Return _IDObjetivo
        End Get
        Set(value As Integer)
            _IDObjetivo = value
        End Set
    End Property
    Private _IDDescritor As Integer
    Public Property IDDescritor() As Integer
        Get
            Return _IDDescritor
        End Get
        Set(value As Integer)
            _IDDescritor = value
        End Set
    End Property
    Private _Dominio As String
    Public Property Dominio() As String
        Get
            Return _Dominio
        End Get
        Set(value As String)
            _Dominio = value
        End Set
    End Property
    Private _Objetivo As String
    Public Property Objetivo() As String
        Get
            Return _Objetivo
        End Get
        Set(value As String)
            _Objetivo = value
        End Set
    End Property
    Private _Descritor As String
    Public Property Descritor() As String
        Get
            Return _Descritor
        End Get
        Set(value As String)
            _Descritor = value
        End Set
    End Property
    Private _IDDistribuicaoCurricular As Integer
    Public Property IDDistribuicaoCurricular() As Integer
        Get
            Return _IDDistribuicaoCurricular
        End Get
        Set(value As Integer)
            _IDDistribuicaoCurricular = value
        End Set
    End Property
    ''' <summary>
    ''' Month number. DtoDiasPlanificacaoSemanalMetas.IsDayInMonth compares a date's Month, which
    ''' runs from 1 to 12, to a value like this one, so a month outside that range matches no day.
    ''' </summary>
    Private _Mes As Integer
    Public Property Mes() As Integer
        Get
            Return _Mes
        End Get
        Set(value As Integer)
            _Mes = value
        End Set
    End Property
    ''' <summary>
    ''' The list is held by reference, not copied. Changes made by whoever built it show up here,
    ''' and the reverse is also true. It is Nothing if the caller passed Nothing.
    ''' </summary>
    Private _LPlanificaoDiaMeta As List(Of DtoDiasPlanificacaoSemanalMetas)
    Public Property LPlanificaoDiaMeta() As List(Of DtoDiasPlanificacaoSemanalMetas)
        Get
            Return _LPlanificaoDiaMeta
        End Get
        Set(value As List(Of DtoDiasPlanificacaoSemanalMetas))
            _LPlanificaoDiaMeta = value
        End Set
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The ids arrive in domain, objective, descriptor order, and the month comes last, after the
    ''' list. Nothing is validated, so a month of 0 or 13, or a Nothing list, is stored exactly as
    ''' given.
    ''' </summary>
    Public Sub New(idDominioMeta As Integer, idObjetivoMeta As Integer, idDescritorMetas As Integer, dominioMeta As String, objetivoMeta As String, descritorMetas As String,
                   idDistribuicaoCurricular As Integer, lPlanificaoMesMeta As List(Of DtoDiasPlanificacaoSemanalMetas), mes As Integer)
        _IDDominio = idDominioMeta
        _IDDescritor = idDescritorMetas
        _IDObjetivo = idObjetivoMeta
        _Dominio = dominioMeta
        _Objetivo = objetivoMeta
        _Descritor = descritorMetas
        _IDDistribuicaoCurricular = idDistribuicaoCurricular
        _Mes = mes
        _LPlanificaoDiaMeta = lPlanificaoMesMeta
    End Sub

#End Region

End Class
End Namespace
