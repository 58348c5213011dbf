/*
 * Passes requests to an updater by writing small marker files in the app folder, named from a
 * constant or from the app's number plus the update extension, which Server reads back from
 * watcher events. GetAppVersion reads the version file that Server writes, and GetOnlineVersion
 * reads the published XML version list.
 */
using MilaLia.Core.Extensions;
using MilaLia.Core.Shared;
using BelmeRex.API.DTO;
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BelmeRex.API
{
    public class Client
    {
        public Client(string appFullPath, AppItem appID) {
            AppPath = appFullPath;
            App = appID;
        }

        private AppItem App;
        private string AppPath = "";

        /// <summary>
        /// Reads five lines in order: major, minor, build, revision and log URL. Any exception
        /// stops parsing but keeps the fields already set, so a three-line file yields Major, Minor
        /// and Build, with Revision 0 and LogURL null.
        /// </summary>
        public BelmeRex.API.DTO.Version GetAppVersion() {
            DTO.Version v = new DTO.Version();

            try {
                string[] version = File.ReadAllLines(AppPath + "\\" + UpdaterConstants.VERSION + "." + UpdaterConstants.EXT);

                v.Major = version[0].As<int>();
                v.Minor = version[1].As<int>();
                v.Build = version[2].As<int>();
                v.Revision = version[3].As<int>();
                v.LogURL = version[4];
            } catch {
                // not important
                // emptyversion returned
            }
            return v;
        }

        /// <summary>
        /// Writes the app's number into versionrequest.update, which Server.GetAppVersionToRefresh
        /// reads back.
        /// </summary>
        public bool SetAppVersionToRefresh() {

            try {
                File.WriteAllText(AppPath + "\\" + UpdaterConstants.FORCE_VERSION_INFO + "." + UpdaterConstants.EXT,
                    ((int)App).ToString());
                return true;
            } catch {
                return false;
            }
        }

        public bool SetAppToUpdate() {

            try {
                // The file name itself carries the app: app 3 gives an empty 3.update, whose name
                // Server.GetAppToUpdate parses.
                File.WriteAllText(AppPath + "\\" + ((int)App).ToString() + "." + UpdaterConstants.EXT, "");
                return true;
            } catch {
                return false;
            }
        }

        /// <summary>
        /// The DTO's App property is not passed on; the client's own App is written instead.
        /// </summary>
        public bool SetSchoolData(DTO.SchoolData data) {
            return SetSchoolData(
                data.Name,
                data.PrintName,
                data.NIF,
                data.ClientCod,
                data.Email);
        }

        public bool SetSchoolData(string name, string printName, string nif, string cod, string email) {
            try {
                // Line order must match the indexes Server.GetSchoolData reads: 0 is the app
                // number, then name, print name, NIF, client code and email.
                string[] lines = new string[] {
                    ((int)App).ToString(),
                    name, printName, nif, cod, email
                };
                File.WriteAllLines(AppPath + "\\" + UpdaterConstants.SCHOOL_DATA + "." + UpdaterConstants.EXT, lines);
                return true;
            } catch {
                return false;
            }
        }

        public bool SetAppToReset() {
            try {
                File.WriteAllText(AppPath + "\\" + UpdaterConstants.RESET + "." + UpdaterConstants.EXT,
                    ((int)App).ToString());
                return true;
            } catch {
                return false;
            }
        }

        public BelmeRex.API.DTO.Version GetOnlineVersion() {
            string CANONICAL_ROOT = UpdaterConstants.CanonicalRootUrls.First(u => u.StartsWith("https://", StringComparison.OrdinalIgnoreCase));
            string dropboxRoot = "https://files.example/u/00000000/";

            DTO.Version version = new DTO.Version();
            string app = ((int)App).ToString();

            var remoteFile = CANONICAL_ROOT + "BelmeRex".ToLower() + "/" + UpdaterConstants.WEB_VersionsFile;
            XDocument xDoc = XDocument.Load(remoteFile);

            // Elements without a value attribute or an Assembly child are skipped. The first
            // element whose value equals the app number decides the result, and with no match the
            // all-zero Version is returned.
            foreach (var xEle in xDoc.Root.Elements()) {
                if (!xEle.Attributes("value").Any()) continue;
                if (!xEle.Elements("Assembly").Any()) continue;

                if (xEle.Attribute("value").Value != app) continue;

                var assemblyVersion = xEle.Element("Assembly").Value.As("0.0.0.0").Split('.');

                version.Major = assemblyVersion[0].As<int>();
                version.Minor = assemblyVersion[1].As<int>();
                version.Build = assemblyVersion[2].As<int>();
                version.Revision = assemblyVersion[3].As<int>();

                // Rewrites the log link's dropboxRoot prefix to the canonical root.
                if (xEle.Elements("Log").Any())
                    version.LogURL = xEle.Element("Log").Value.As("").Replace(dropboxRoot, CANONICAL_ROOT);

                return version;
            }

            return version;
        }
    }
}
