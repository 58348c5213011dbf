using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    /// <summary>One application's address.</summary>
    public class ApiEndPointEntry
    {
        public AppItem App { get; set; }
        public string URL { get; set; }
    }

    /// <summary>
    /// The address (base URL) of each of the maker's applications, one row per AppItem in the
    /// _ApiEndPoint table of the identification database, beside the model store.
    /// </summary>
    public class ApiEndPoint
    {
        private const BdItem Database = BdItem.Identificacao;
        private const string DataStoreName = "_ApiEndPoint";

        /// <summary>Shared, so the create-if-missing statement runs once per process.</summary>
        private static bool dataStoreCreated;

        private static void CreateDataStore()
        {
            if (dataStoreCreated) return;
            SQL.X(Database, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (App int primary key, URL varchar(1000))".FormatWith(DataStoreName), SQL.EmptyParam);
            dataStoreCreated = true;
        }

        /// <summary>Every stored address.</summary>
        public List<ApiEndPointEntry> Get()
        {
            CreateDataStore();
            return SQL.Q(Database, "select App, URL from _ApiEndPoint", SQL.EmptyParam).Rows.Cast<DataRow>()
                .Select(r => new ApiEndPointEntry { App = r.Try("App", AppItem.none), URL = r.Try("URL", "") })
                .ToList();
        }

        /// <summary>The application's address; "" when it has none.</summary>
        public string Get(AppItem app)
        {
            CreateDataStore();
            return SQL.Q(Database, "select URL from _ApiEndPoint where App = @app", SQL.Parameter("app", (int)app)).FirstCell("") ?? "";
        }

        /// <summary>Stores the application's address, replacing the one it had.</summary>
        public void Set(AppItem app, string url)
        {
            CreateDataStore();
            var updated = SQL.X(Database, "update _ApiEndPoint set URL = @url where App = @app", SQL.Parameter("app", (int)app), SQL.Parameter("url", url));
            if (updated == 0)
                SQL.X(Database, "insert into _ApiEndPoint (App, URL) values (@app, @url)", SQL.Parameter("app", (int)app), SQL.Parameter("url", url));
        }

        /// <summary>
        /// The addresses that are not valid, as given. Blank ones are valid (the application has
        /// no address); the others must be absolute http or https URLs with a host.
        /// </summary>
        public static List<string> ValidateUrls(List<string> urls)
        {
            return (urls ?? new List<string>()).Where(u => !IsValidUrl(u)).ToList();
        }

        private static bool IsValidUrl(string url)
        {
            if (string.IsNullOrWhiteSpace(url)) return true;
            Uri uri;
            return Uri.TryCreate(url.Trim(), UriKind.Absolute, out uri)
                   && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps)
                   && !string.IsNullOrEmpty(uri.Host);
        }

        /// <summary>
        /// The address as stored: trimmed and ending in one "/", so that API paths can be appended
        /// to it; "" for a blank one.
        /// </summary>
        public static string NormalizeURL(string url)
        {
            if (string.IsNullOrWhiteSpace(url)) return "";
            return url.Trim().TrimEnd('/') + "/";
        }
    }
}
