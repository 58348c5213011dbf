Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.API.SIGEWeb.Models
Imports RestSharp

Namespace API.SIGEWeb.Client
    ''' <summary>
    ''' User calls of the SIGE API. TryGetAndUpdateIDSiga, which FiltrosService calls before rebuilding
    ''' its students' filter table, reads the SIGE id of each user (by its external id) and keeps them in a
    ''' table of the GLOBAL_ database beside L_FiltrosRegular. Rests on its name and caller; the table is
    ''' named after the model and created when missing, as ApiEndPoint does.
    ''' </summary>
    Public Class Utilizadores
        Inherits BaseInovarSigeApiClient

        Private Const BaseEndpoint As String = "/Utilizadores/"
        Private Const DataStoreName As String = "_UtilizadoresIDSiga"
        Private ReadOnly Endpoint As Object

        Public Sub New()
            MyBase.New()

            Endpoint = BaseUrl.TrimEnd("/"c) + BaseEndpoint
        End Sub

        ''' <summary>
        ''' One user's ids: the external id the exports send (ExternalID) and the id SIGE gave it.
        ''' </summary>
        Public Class ApiSigeIDSiga
            Public Property ExternalID As String
            Public Property IDSiga As Long
        End Class

        ''' <summary>
        ''' Replaces the stored ids with the ones SIGE returns; on a failed request nothing is changed and
        ''' the failure is returned.
        ''' </summary>
        Public Function TryGetAndUpdateIDSiga() As ApiSigeResult
            Dim request As IRestRequest = New RestSharp.RestRequest("GetIDsSiga", RestSharp.Method.GET)
            Dim res = TryMakeRequest(Of List(Of ApiSigeIDSiga))(request, Endpoint, Nothing)
            If Not res.Ok Then Return New ApiSigeResult(False, res.Message) With {.HttpStatusCode = res.HttpStatusCode}

            SQL.X(BdItem.GLOBAL_, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (ExternalID varchar(100) primary key, IDSiga bigint)".FormatWith(DataStoreName), SQL.EmptyParam)
            SQL.X(BdItem.GLOBAL_, "delete from dbo.{0}".FormatWith(DataStoreName), SQL.EmptyParam)
            For Each u In If(res.Value, New List(Of ApiSigeIDSiga)).Where(Function(x) Not String.IsNullOrEmpty(x.ExternalID)).GroupBy(Function(x) x.ExternalID).Select(Function(g) g.First())
                SQL.X(BdItem.GLOBAL_, "insert into dbo.{0} (ExternalID, IDSiga) values (@ExternalID, @IDSiga)".FormatWith(DataStoreName), SQL.Parameter("ExternalID", u.ExternalID), SQL.Parameter("IDSiga", u.IDSiga))
            Next
            Return New ApiSigeResult(True, "") With {.HttpStatusCode = res.HttpStatusCode}
        End Function

    End Class
End Namespace
