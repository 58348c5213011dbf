' Links one incident (id, number, date and time) to one requisition (id, date, number) in a single
' flat row. Both dates are kept as strings, and each value is set through the constructor.
Namespace DALDTOsSASE
Public Class DTOSinistroRequisicao
    Private _IDSinistro As Integer
    Private _NSinistro As Integer
    ''' <summary>
    ''' Stored as a String; the class does no parsing, so the format is whatever the data source
    ''' produced.
    ''' </summary>
    Private _DataHoraSinistro As String
    Private _IDReqSinistro As Integer
    Private _DataReq As String
    Private _NReq As Integer

    Public Property IDSinistro() As Integer
        Get
            Return _IDSinistro
        End Get
        Set(ByVal value As Integer)
            _IDSinistro = value
        End Set
    End Property
    Public Property NSinistro() As Integer
        Get
            Return _NSinistro
        End Get
        Set(ByVal value As Integer)
            _NSinistro = value
        End Set
    End Property
    Public Property DataHoraSinistro() As String
        Get
            Return _DataHoraSinistro
        End Get
        Set(ByVal value As String)
            _DataHoraSinistro = value
        End Set
    End Property
    Public Property IDReqSinistro() As Integer
        Get
            Return _IDReqSinistro
        End Get
        Set(ByVal value As Integer)
            _IDReqSinistro = value
        End Set
    End Property
    Public Property DataReq() As String
        Get
            Return _DataReq
        End Get
        Set(ByVal value As String)
            _DataReq = value
        End Set
    End Property

    Public Property NReq() As Integer
        Get
            Return _NReq
        End Get
        Set(ByVal value As Integer)
            _NReq = value
        End Set
    End Property

    ''' <summary>
    ''' Order is incident id, incident number, incident date-time, requisition id, requisition date,
    ''' requisition number. The first two parameters are both Integer, so swapping the id and the
    ''' number compiles silently; the same holds for any two Integer arguments.
    ''' </summary>
    Public Sub New(ByVal idsinistro As Integer, ByVal nsinistro As Integer, ByVal datahorasinistro As String, ByVal idreqsinistro As Integer, ByVal datareq As String, ByVal nreq As Integer)
        _IDSinistro = idsinistro
        _NSinistro = nsinistro
        _DataHoraSinistro = datahorasinistro
        _IDReqSinistro = idreqsinistro
        _DataReq = datareq
        _NReq = nreq
    End Sub
End Class
End Namespace
