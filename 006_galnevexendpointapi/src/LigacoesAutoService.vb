Imports MilaLia
Imports MilaLia.Core.Extensions
Public Class LigacoesAutoService

    ''' <summary>
    ''' Returns the key that toApp's list holds for fromApp; reading through GetEnderecos can create
    ''' and store keys on first access.
    ''' </summary>
    Public Shared Function GetMyKeyToSend(fromApp As Core.Shared.AppItem, toApp As Core.Shared.AppItem) As String
        Dim oLigacoes = GetEnderecos(toApp)
        Dim oEndereco = oLigacoes.lEnderecos.Find(Function(x) x.AppId = fromApp)
        ' GetEnderecos adds an entry for every AppItem value, so this empty result is only reached
        ' for a fromApp outside the enum.
        If oEndereco Is Nothing Then Return ""
        Return oEndereco.Chave
    End Function

    ''' <summary>
    ''' True when the key matches the Chave of any entry in myApp's list, whichever app that entry
    ''' belongs to.
    ''' </summary>
    Public Shared Function ValidaKeyToMyApp(myApp As Core.Shared.AppItem, key As String) As Boolean
        Dim oLigacoes = GetEnderecos(myApp)
        If oLigacoes.lEnderecos.Select(Function(x) x.Chave).Contains(key) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the app's list so it holds exactly one entry per AppItem value, with URLs taken
    ''' from the endpoint registry and new GUID keys for apps that had none.
    ''' </summary>
    Public Shared Function GetEnderecos(app As Core.Shared.AppItem) As LigacoesAutomaticas
        'lista toda a lista de enderecos do EndPoint API
        Dim api = New Core.ApiEndPoint
        Dim lApi = api.Get
        Dim mp = New Core.ModelPersistence
        Dim lig = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LigacoesAutomaticas)(mp.Get(BuildKey(app)))
        'como pode não existir adicionar
        Dim lEnderecos As New List(Of Endereco)
        ' A stored value that deserializes to Nothing leaves an empty list, so every app gets a
        ' new key below.
        If lig IsNot Nothing Then lEnderecos = lig.lEnderecos

        Dim lAppId As New List(Of Int32)
        Dim bNovaChave As Boolean = False
        For Each itemApp As Core.Shared.AppItem In [Enum].GetValues(GetType(Core.Shared.AppItem))
            lAppId.Add(itemApp)

            Dim url As String = ""
            Dim ApiFromList = lApi.FirstOrDefault(Function(x) x.App = itemApp)
            If ApiFromList IsNot Nothing Then
                url = ApiFromList.URL

            End If

            Dim newEnd = lEnderecos.FirstOrDefault(Function(x) x.AppId = itemApp)
            If newEnd Is Nothing Then
                bNovaChave = True
                lEnderecos.Add(New Endereco() With {
                    .AppId = itemApp,
                    .AppName = itemApp.GetDescription,
                    .URL = url,
                    .Chave = Guid.NewGuid.ToString
                })
            Else
                ' Existing keys are kept, while URL and name are refreshed from the registry and
                ' the enum on every read.
                newEnd.URL = url
                newEnd.AppName = itemApp.GetDescription
            End If
        Next
        'vamos remover todos que nao existir
        lEnderecos.RemoveAll(Function(x) Not lAppId.Contains(x.AppId))
        'criamos o update Object
        Dim lig2 = New LigacoesAutomaticas With {
            .lEnderecos = lEnderecos
        }
        ' Only a new key triggers a write; URL, name and removal changes alone are returned
        ' without being stored.
        If bNovaChave Then mp.Set(BuildKey(app), Newtonsoft.Json.JsonConvert.SerializeObject(lig2))

        Return lig2
    End Function

    <Obsolete("Usar SaveEnderecosWithValidation")>
    Public Shared Sub SaveEnderecos(app As Core.Shared.AppItem, lig As LigacoesAutomaticas)
        Dim api = New Core.ApiEndPoint
        Dim mp = New Core.ModelPersistence
        For Each item In lig.lEnderecos
            api.Set(item.AppId, If(item.URL Is Nothing, "", item.URL))
        Next
        mp.Set(BuildKey(app), Newtonsoft.Json.JsonConvert.SerializeObject(lig))
    End Sub
    ''' <summary>
    ''' Saves only if is a valid Url
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="lig"></param>
    ''' <returns></returns>
    Public Shared Function SaveEnderecosWithValidation(app As Core.Shared.AppItem, lig As LigacoesAutomaticas) As List(Of String)
        Dim api = New Core.ApiEndPoint
        Dim mp = New Core.ModelPersistence
        ' All URLs are validated before any write, so one bad URL leaves both the registry and the
        ' stored list unchanged.
        Dim lInvalid = Core.ApiEndPoint.ValidateUrls(lig.lEnderecos.Select(Function(x) x.URL).ToList)
        If lInvalid IsNot Nothing AndAlso lInvalid.Any Then Return lInvalid
        For Each item In lig.lEnderecos
            ' The registry gets each URL normalized, with Nothing stored as empty, while the
            ' serialized list below keeps the URLs as received.
            api.Set(item.AppId, Core.ApiEndPoint.NormalizeURL(If(item.URL Is Nothing, "", item.URL)))
        Next
        mp.Set(BuildKey(app), Newtonsoft.Json.JsonConvert.SerializeObject(lig))
        ' On success this is Nothing or an empty list, which the caller treats as no errors.
        Return lInvalid
    End Function

    Public Shared Function BuildKey(app As Core.Shared.AppItem) As String
        ' Each app's list is stored under a fixed prefix plus the app's description.
        Return "i9.endepoint.api::2018::" & app.GetDescription
    End Function

End Class
