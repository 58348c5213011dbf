' Models a student's monthly monitoring for one descriptor and school year, together with the
' per-day evaluations recorded under it. DtoMonitorizacao is the header and DtoMonitorizacaoDias
' is each day entry; the two are tied only by holding the same IdMonitorizacao value. Day dates
' are kept as text and turned into a day number through UtilService.CDateMinha from the imported
' GLOBAL_ namespace.
Imports TalroZo.GLOBAL_

Namespace DALDTOs
Public Class DtoMonitorizacao

#Region "Properties"

    ''' <summary>
    ''' The constructor does not set the day list, so it starts as Nothing. Callers must assign a
    ''' list before they iterate it or add to it.
    ''' </summary>
    Private _diasMonitorizacao As List(Of DtoMonitorizacaoDias)
    Public Property DiasMonitorizacao As List(Of DtoMonitorizacaoDias)
        Get
            Return _diasMonitorizacao
        End Get
        Set(value As List(Of DtoMonitorizacaoDias))
            _diasMonitorizacao = value
        End Set
    End Property
    Private _idMonitorizacao As Integer
    Public Property IdMonitorizacao As Integer
        Get
            Return _idMonitorizacao
        End Get
        Set(value As Integer)
            _idMonitorizacao = value
        End Set
    End Property
    Private _mes As Integer
    Public Property Mes As Integer
        Get
            Return _mes
        End Get
        Set(value As Integer)
            _mes = value
        End Set
    End Property
    Private _idAluno As Integer
    Public Property IdAluno As Integer
        Get
            Return _idAluno
        End Get
        Set(value As Integer)
            _idAluno = value
        End Set
    End Property
    Private _idDescritor As Integer
    Public Property IdDescritor As Integer
        Get
            Return _idDescritor
        End Get
        Set(value As Integer)
            _idDescritor = value
        End Set
    End Property
    Private _anoLectivo As Integer
    Public Property AnoLectivo As Integer
        Get
            Return _anoLectivo
        End Get
        Set(value As Integer)
            _anoLectivo = value
        End Set
    End Property
    Private _obs As String
    Public Property Obs As String
        Get
            Return _obs
        End Get
        Set(value As String)
            _obs = value
        End Set
    End Property

#End Region

#Region "constructor"

    ''' <summary>
    ''' Sets every field except the day list. The header can therefore exist with no days attached
    ''' until DiasMonitorizacao is assigned.
    ''' </summary>
    Public Sub New(idMonitorizacao As Integer, mes As Integer, idAluno As Integer,
                   idDescritor As Integer, anoLectivo As Integer, obs As String)
        _idMonitorizacao = idMonitorizacao
        _mes = mes
        _idAluno = idAluno
        _idDescritor = idDescritor
        _anoLectivo = anoLectivo
        _obs = obs
    End Sub

#End Region

End Class

Public Class DtoMonitorizacaoDias

#Region "Properties"

    Private _idMonitorizacaoDias As Integer
    Public Property IdMonitorizacaoDias As Integer
        Get
            Return _idMonitorizacaoDias
        End Get
        Set(value As Integer)
            _idMonitorizacaoDias = value
        End Set
    End Property
    ''' <summary>
    ''' Key of the parent header. Nothing in these classes checks that it matches the
    ''' IdMonitorizacao of any DtoMonitorizacao that holds this day.
    ''' </summary>
    Private _idMonitorizacao As Integer
    Public Property IdMonitorizacao As Integer
        Get
            Return _idMonitorizacao
        End Get
        Set(value As Integer)
            _idMonitorizacao = value
        End Set
    End Property
    Private _idAvaliacao As Integer
    Public Property IdAvaliacao As Integer
        Get
            Return _idAvaliacao
        End Get
        Set(value As Integer)
            _idAvaliacao = value
        End Set
    End Property

    Private _obsAvaliacao As String

    Public Property ObsAvaliacao() As String
        Get
            Return _obsAvaliacao
        End Get
        Set(ByVal value As String)
            _obsAvaliacao = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text. GetDayInteger is the only member here that parses it.
    ''' </summary>
    Private _data As String
    Public Property Data() As String
        Get
            Return _data
        End Get
        Set(value As String)
            _data = value
        End Set
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Parses _data with UtilService.CDateMinha on every call and keeps only the day of the month,
    ''' so a stored 14 March date yields 14. The parsed date is not cached.
    ''' </summary>
    Public Function GetDayInteger() As Integer
        Return UtilService.CDateMinha(_data).Day
    End Function

    ''' <summary>
    ''' The date comes before the observation, and both are String, so swapping them compiles and
    ''' stores the date text in the observation field.
    ''' </summary>
    Public Sub New(idMonitorizacaoDias As Integer, idMonitorizacao As Integer, idAvaliacao As Integer, data As String, obsAvaliacao As String)
        _idMonitorizacaoDias = idMonitorizacaoDias
        _idMonitorizacao = idMonitorizacao
        _idAvaliacao = idAvaliacao
        _data = data
        _obsAvaliacao = obsAvaliacao
    End Sub

#End Region

End Class
End Namespace
