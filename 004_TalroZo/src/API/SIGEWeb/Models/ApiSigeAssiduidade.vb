' Two logic-free data holders: an access record tagged with an external user ID and a school code,
' and a request giving external IDs and a De–Ate date range.
Imports MilaLia.Core

Namespace API.SIGEWeb.Models

    Public Class ApiSigeAssiduidade

        Public Property Data As DateTime
        Public Property PontoAcesso As String
        Public Property ID As Long
        Public Property Local As String
        Public Property Sentido As String
        Public Property Resultado As String
        Public Property Autorizado As Boolean
        Public Property UtilizadorExternalID As String
        Public Property CodigoEscolaMISI As Integer

    End Class

    Public Class ApiSigeAssiduidadeRequest

        ''' <summary>
        ''' These IDs are Integer, while UtilizadorExternalID is a String, so matching them needs a
        ''' conversion.
        ''' </summary>
        Public Property ExternalIDS As List(Of Integer)
        Public Property De As Date
        Public Property Ate As Date

    End Class

End Namespace
