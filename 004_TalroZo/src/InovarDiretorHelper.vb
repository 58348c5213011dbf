Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces

Public Class InovarDiretorHelper

   Public Shared Function LoggedFromDiretor(context As IContext) As Boolean
      ' In VB, a Nothing string compares equal to "", so a missing argument counts as absent, the
      ' same as an empty one.
      Return (context.Arguments("tk") <> "")
   End Function

   Public Shared Function GetTokenFromDiretor(context As IContext) As String
      Return context.Arguments("tk")
   End Function

   Public Shared Function IsFromDiretor(context As IContext) As Boolean
      Return (context.Arguments("fromdiretor") <> "")
   End Function

   Public Shared Sub SetSession_FromDiretor(fromDiretor As Boolean)
      System.Web.HttpContext.Current.Session("from_diretor") = fromDiretor
   End Sub

   Public Shared Function IgnoreLoggedFromDiretor() As Boolean
      Dim val = System.Web.HttpContext.Current.Session("ignore_logged_from_diretor")
      ' The session holds a boxed Boolean whose ToString gives "True" or "False"; a key that was
      ' never set yields Nothing and so False.
      Return val IsNot Nothing AndAlso val.ToString() = "True"
   End Function

   Public Shared Sub SetSession_IgnoreLoggedFromDiretor(ignoreLoggedFromDiretor As Boolean)
      System.Web.HttpContext.Current.Session("ignore_logged_from_diretor") = ignoreLoggedFromDiretor
   End Sub

   Public Shared Function GetSource(context As IContext) As String
      Return context.Arguments("redirect_to")
   End Function

   Private Shared Function GetSourceFormatted(source As String, nifEscola As String, tk As String) As String
      ' An empty result tells RedirectToInovarDiretor not to redirect at all.
      If String.IsNullOrEmpty(source) Then Return ""
      ' The source arrives URL-encoded and must be decoded before parsing; New Uri throws on a
      ' relative or malformed URL.
      source = Web.HttpUtility.UrlDecode(source)
      Dim argumentsToAdd As New Dictionary(Of String, String)
      argumentsToAdd("nif") = nifEscola
      argumentsToAdd("bearer") = tk
      Dim uriSource = New Uri(source)
      If Not IsDiretorHost(uriSource) Then Return ""
      Dim uri = uriSource.AddOrUpdateParameters(argumentsToAdd)
      ' Keeps the scheme, host, port and path of the decoded source and takes only the query from
      ' the updated URI, so any fragment is dropped.
      Return uriSource.GetLeftPart(UriPartial.Path) & uri.Query
   End Function

   ' The user, and the token with them, go on only to the director application's host: the one named in
   ' appSettings "InovarDiretor.Url", or this application's own host when none is set.
   Private Shared Function IsDiretorHost(uriSource As Uri) As Boolean
      Dim diretorUrl = System.Configuration.ConfigurationManager.AppSettings("InovarDiretor.Url")
      Dim host = If(Not String.IsNullOrEmpty(diretorUrl), New Uri(diretorUrl).Host, If(System.Web.HttpContext.Current Is Nothing, "", System.Web.HttpContext.Current.Request.Url.Host))
      Return host <> "" AndAlso String.Equals(uriSource.Host, host, StringComparison.OrdinalIgnoreCase)
   End Function

   Private Shared Sub RedirectToInovarDiretor(context As IContext, source As String)
      If Not String.IsNullOrEmpty(source) Then
         context.Redirect(source)
      End If
   End Sub

   Public Shared Sub CreateSessionToInovarDiretor(context As IContext, idUser As Integer, login As String, nifEscola As String)

      Dim source = GetSource(context)
      ' Without a redirect target or access rights, no token is created and the user stays here.
      If String.IsNullOrEmpty(source) OrElse (Not TalroZo.InovarDiretor.InovarDiretorService.PodeAceder(idUser)) Then
         Return
      End If

      ' The token receives the source as read from the arguments, before it is decoded.
      Dim tk = InovarDiretorApi.TokenManager.CreateToken(idUser, nifEscola, source, 1)
      Dim finalUri = GetSourceFormatted(source, nifEscola, tk)
      RedirectToInovarDiretor(context, finalUri)
   End Sub

   Public Shared Function IsLogout(context As IContext) As Boolean
      Return context.Arguments("logout") <> ""
   End Function

   Private Shared Function GetToken(context As IContext) As String
      Return context.Arguments("tk")
   End Function

   Public Shared Function IsValidToken(context As IContext) As Boolean
      Dim tk = GetToken(context)
      ' Blank tokens are rejected without calling the token manager.
      If String.IsNullOrWhiteSpace(tk) Then
         Return False
      End If
      ' A Nothing result from ValidateToken marks the token as invalid.
      Return InovarDiretorApi.TokenManager.ValidateToken(tk, False) IsNot Nothing
   End Function

   ''' <summary>
   ''' Overload for a token that GetTokenInfo has already validated.
   ''' </summary>
   Public Shared Function IsValidToken(tokenInfo As InovarDiretorApi.TokenManager.DiretorIdentityToken) As Boolean
      Return tokenInfo IsNot Nothing
   End Function

   Public Shared Function GetTokenInfo(token As String) As InovarDiretorApi.TokenManager.DiretorIdentityToken
      If String.IsNullOrWhiteSpace(token) Then
         Return Nothing
      End If
      Return InovarDiretorApi.TokenManager.ValidateToken(token, False)
   End Function

   Public Shared Sub RedirectToInicial(context As IContext)
      Dim baseUrl = GetBaseURL()
      If Not baseUrl.EndsWith("/") Then
         baseUrl &= "/"
      End If
      Dim urlRedirect = baseUrl & "Inicial.Wgx"
      context.Redirect(urlRedirect)
   End Sub

   Public Class Mensagens
      Public Shared SemPermissaoParaAcederInovarDiretor As String = $"Este utilizador não tem permissão para aceder ao InovarDiretor.{Environment.NewLine}O acesso a essa aplicação é dado pelo diretor da unidade orgânica."
      Public Shared InformacaoLoginInovarDiretor As String = "Para iniciar sessão no InovarDiretor, por favor autentique-se aqui, no InovarAlunos."
   End Class

   Public Shared Sub RedirectToDiretor(context As IContext, source As String)
      If String.IsNullOrEmpty(source) Then Return
      ' Empty nif and bearer values go to the parameter merge, so no token is sent, but the host
      ' check still applies.
      Dim finalUri = GetSourceFormatted(source, "", "")
      RedirectToInovarDiretor(context, finalUri)
   End Sub

   Private Shared Function GetBaseURL() As String
      ' With no HTTP context, RedirectToInicial ends up redirecting to "/Inicial.Wgx".
      If System.Web.HttpContext.Current Is Nothing Then Return ""
      Dim BasePath As String
      Dim Path = System.Web.HttpContext.Current.Request.Url.OriginalString.ToLower()
      BasePath = Path

      ' The markers are tried in order: "route", then "inicial.wgx", then "api". If none matches,
      ' the whole URL is returned.
      If Path.Contains("route") Then
         BasePath = Split(Path, "route")(0)
      ElseIf Path.Contains("inicial.wgx") Then
         BasePath = Split(Path, "inicial.wgx")(0)
      ElseIf Path.Contains("api") Then
         BasePath = Split(Path, "api")(0)
      End If

      Return BasePath
   End Function

End Class
