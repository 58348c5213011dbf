' Holds one event entry: a date, a lesson period id, a main text, a type from
' DAL.UtilService.ClassesEventos and an extra text. The five-argument constructor fills every
' field, and the properties read and write them with no validation.
Namespace DALDTOs
Public Class DTOEvento
    Private _Data As Date
    Public Property Data() As Date
        Get
            Return _Data
        End Get
        Set(ByVal value As Date)
            _Data = value
        End Set
    End Property

    ''' <summary>
    ''' The period is held only as an Integer id, so this object carries no period details of its
    ''' own.
    ''' </summary>
    Private _FK_TempoLectivo As Integer
    Public Property FK_TempoLectivo() As Integer
        Get
            Return _FK_TempoLectivo
        End Get
        Set(ByVal value As Integer)
            _FK_TempoLectivo = value
        End Set
    End Property

    Private _Texto As String
    Public Property Texto() As String
        Get
            Return _Texto
        End Get
        Set(ByVal value As String)
            _Texto = value
        End Set
    End Property

    Private _Tipo As DAL.UtilService.ClassesEventos
    Public Property Tipo() As DAL.UtilService.ClassesEventos
        Get
            Return _Tipo
        End Get
        Set(ByVal value As DAL.UtilService.ClassesEventos)
            _Tipo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored next to Texto with no rule linking the two. Either stays Nothing if the caller passes
    ''' Nothing.
    ''' </summary>
    Private _TextoAdicional As String
    Public Property TextoAdicional() As String
        Get
            Return _TextoAdicional
        End Get
        Set(ByVal value As String)
            _TextoAdicional = value
        End Set
    End Property

    Public Sub New(ByVal data As Date, ByVal fkTempoLectivo As Integer, ByVal texto As String, ByVal tipo As DAL.UtilService.ClassesEventos, ByVal textoAdicional As String)
        _Data = data
        _FK_TempoLectivo = fkTempoLectivo
        _Texto = texto
        _Tipo = tipo
        _TextoAdicional = textoAdicional
    End Sub
End Class
End Namespace
