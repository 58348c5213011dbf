using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Net;
using System.Runtime.CompilerServices;
using System.Text;
using System.Web.Script.Serialization;

[assembly: InternalsVisibleTo("MilaLia.Libraries.Tests")]

namespace MilaLia.Utilizadores.AuthHub
{
    /// <summary>
    /// Sign-in through the central identity server (AuthHub) instead of the local user tables. The
    /// server is named in the program's config: appSettings "AuthHub.Url" (its address) and
    /// "AuthHub.ClientId" / "AuthHub.ClientSecret" (this application's credentials). A user is
    /// valid when the server grants a token for the login and password (OAuth 2.0 password grant).
    /// </summary>
    public static class AuthHubClient
    {
        public static bool IsConfigured()
        {
            return !string.IsNullOrWhiteSpace(ConfigurationManager.AppSettings["AuthHub.Url"]);
        }

        /// <summary>False when the server refuses the credentials or cannot be reached.</summary>
        public static bool ValidateUser(string login, string password)
        {
            if (!IsConfigured() || string.IsNullOrEmpty(login) || string.IsNullOrEmpty(password)) return false;
            var corpo = new Dictionary<string, string>
            {
                { "grant_type", "password" },
                { "username", login },
                { "password", password },
                { "client_id", ConfigurationManager.AppSettings["AuthHub.ClientId"] ?? "" },
                { "client_secret", ConfigurationManager.AppSettings["AuthHub.ClientSecret"] ?? "" },
            };
            var pedido = (HttpWebRequest)WebRequest.Create(ConfigurationManager.AppSettings["AuthHub.Url"].TrimEnd('/') + "/connect/token");
            pedido.Method = "POST";
            pedido.ContentType = "application/x-www-form-urlencoded";
            var bytes = Encoding.UTF8.GetBytes(string.Join("&", FormEncode(corpo)));
            try
            {
                using (var stream = pedido.GetRequestStream()) stream.Write(bytes, 0, bytes.Length);
                using (var resposta = (HttpWebResponse)pedido.GetResponse())
                using (var leitor = new StreamReader(resposta.GetResponseStream()))
                    return TokenConcedido(leitor.ReadToEnd());
            }
            catch (WebException)
            {
                return false;
            }
        }

        /// <summary>Whether a token reply holds an access token.</summary>
        internal static bool TokenConcedido(string json)
        {
            try
            {
                var campos = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>(json);
                return campos != null && campos.TryGetValue("access_token", out var token) && !string.IsNullOrEmpty(token as string);
            }
            catch (Exception e) when (e is ArgumentException || e is InvalidOperationException)
            {
                return false;
            }
        }

        private static IEnumerable<string> FormEncode(Dictionary<string, string> campos)
        {
            foreach (var campo in campos) yield return Uri.EscapeDataString(campo.Key) + "=" + Uri.EscapeDataString(campo.Value);
        }
    }
}
