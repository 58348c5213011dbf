' Holds one time slot of a block: the slot id, the block id, and the date and start time, both
' kept as text, in private fields behind plain get/set properties.
Namespace DALDTOs
Public Class DTOBlocoTempo
    Private _IDBlocoTempo As Integer
    Private _IDBloco As Integer
    Private _Data As String
    Private _HoraInicio As String

    Public Property IDBlocoTempo As Integer
        Get
            Return _IDBlocoTempo
        End Get
        Set(value As Integer)
            _IDBlocoTempo = value
        End Set
    End Property

    Public Property IDBloco As Integer
        Get
            Return _IDBloco
        End Get
        Set(value As Integer)
            _IDBloco = value
        End Set
    End Property

    Public Property Data As String
        Get
            Return _Data
        End Get
        Set(value As String)
            _Data = value
        End Set
    End Property

    Public Property HoraInicio As String
        Get
            Return _HoraInicio
        End Get
        Set(value As String)
            _HoraInicio = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly and stores Data and horaInicio exactly as given. No
    ''' format check is done here, so an empty or malformed date or time string is accepted as is.
    ''' </summary>
    Public Sub New(IDBlocoTempo As Integer, _
                   IDBloco As Integer, _
                   Data As String, _
                   horaInicio As String)
        Me._IDBlocoTempo = IDBlocoTempo
        Me._IDBloco = IDBloco
        Me._Data = Data
        Me._HoraInicio = horaInicio
    End Sub

End Class
End Namespace
