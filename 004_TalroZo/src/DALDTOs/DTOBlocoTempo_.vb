Namespace DALDTOs
''' <summary>
''' Class BlocoTempo_
''' </summary>
Public Class DTOBlocoTempo_


    Public Property IDBlocoTempo As Integer
    Public Property IDBloco As Integer
    Public Property Data As String
    Public Property HoraInicio As String
    Public Property HoraFim As String
    ''' <summary>
    ''' Stored as given next to the text fields Data and HoraInicio. Nothing here checks that they
    ''' describe the same moment.
    ''' </summary>
    Public Property DataComHoraInicio As Date

    ''' <summary>
    ''' Class Data Transfer Object (DTO), business value object for BlocoTempo_
    ''' </summary>
    ''' <param name="idBlocoTempo"></param>
    ''' <param name="idBloco"></param>
    ''' <param name="data"></param>
    ''' <param name="horaInicio"></param>
    ''' <param name="horaFim"></param>
    ''' <remarks>Automatic generated code</remarks>
    Public Sub New(idBlocoTempo As Integer, idBloco As Integer, data As String, horaInicio As String, horaFim As String, dataComHoraDeInicio As Date)

        Me.IDBlocoTempo = idBlocoTempo
        Me.IDBloco = idBloco
        Me.Data = data
        Me.HoraInicio = horaInicio
        Me.HoraFim = horaFim
        Me.DataComHoraInicio = dataComHoraDeInicio

    End Sub

End Class
End Namespace
