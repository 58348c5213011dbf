' Plain property bag with no logic: one record of timestamp, access point, ID, location,
' direction, result, authorization flag and a note.
Imports MilaLia.Core

Namespace API.SIGEWeb.Models

    Public Class ApiSigeAcessos

        Public Property Data As DateTime
        Public Property PontoAcesso As String
        Public Property ID As Long
        Public Property Local As String
        Public Property Sentido As String
        Public Property Resultado As String
        Public Property Autorizado As Boolean
        Public Property Obs As String

    End Class

End Namespace
