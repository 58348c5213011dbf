' Links a team member record to a user over a start and end date, flagged as coordinator or not.
' The constructor sets every property except Nome, which stays Nothing until assigned.
Namespace DL54
    Public Class DL54_EquipaEMAEI
        Public Property Id As Integer
        Public Property IDUtilizador As Integer
        Public Property Nome As String
        Public Property Inicio As DateTime
        Public Property Termo As DateTime
        Public Sub New(id As Integer, idUser As Integer, inicio As Date, termo As Date, isCoordenador As Boolean)
            Me.Id = id
            Me.IDUtilizador = idUser
            Me.Inicio = inicio
            Me.Termo = termo
            Me.IsCoordenador = isCoordenador
        End Sub
        Public Property IsCoordenador As Boolean
    End Class
End Namespace
