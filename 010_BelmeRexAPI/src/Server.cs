/*
 * Interprets one file reported by a FileSystemWatcher event, and writes the version file that
 * Client.GetAppVersion reads. The constructor splits the event path into the name without
 * extension and the directory. Each Get method first checks that name against its constant and
 * returns null otherwise, so a caller can try them in turn. With the parameterless constructor the
 * name is empty, so every Get method returns null.
 */
using MilaLia.Core.Extensions;
using MilaLia.Core.Shared;
using System;
using System.IO;

namespace BelmeRex.API
{
    public class Server
    {
        private string FILE_Path = "";
        private string FILE_FullPath = "";
        private string FILE_Name = "";
        private string FILE_NameExt = "";

        public Server() {
        }

        /// <summary>
        /// Example: FullPath C:\app\3.update with Name 3.update gives FILE_Name 3 and FILE_Path
        /// C:\app\.
        /// </summary>
        public Server(FileSystemEventArgs e) {
            FILE_FullPath = e.FullPath;
            FILE_Name = Path.GetFileNameWithoutExtension(e.FullPath);
            FILE_NameExt = e.Name;
            FILE_Path = FILE_FullPath.Replace(FILE_NameExt, "");

            if (FILE_Name == UpdaterConstants.VERSION || FILE_Name == UpdaterConstants.MANIFEST)
                CanDeleteWatchedFile = false;
            else
                CanDeleteWatchedFile = true;
        }

        /// <summary>
        /// Versão e Manifesto não podem ser eliminados, 
        /// somente sobrescritos. Portanto, neste sentido, são permanentes.
        /// </summary>
        public bool CanDeleteWatchedFile { get; private set; }

        /// <summary>
        /// Writes five lines in the order Client.GetAppVersion reads them.
        /// </summary>
        public bool SetAppVersion(int major, int minor, int build, int revision, string logURL, string appPath) {
            try {
                string[] lines = new string[5] {
                    major.ToString(), minor.ToString(), build.ToString(), revision.ToString(), logURL};

                File.WriteAllLines(appPath + "\\" + UpdaterConstants.VERSION + "." + UpdaterConstants.EXT, lines);

                return true;
            } catch {
                return false;
            }
        }

        public bool SetAppVersion(DTO.Version version, string appPath) {
            return SetAppVersion(
                version.Major,
                version.Minor,
                version.Build,
                version.Revision,
                version.LogURL,
                appPath);
        }

        public AppItem? GetAppToUpdate() {
            int v = -1;
            // Only files named by a number qualify: 3.update yields app 3, while reset.update
            // yields null.
            if (!int.TryParse(FILE_Name, out v)) return null;

            return GetApp(v);
        }

        /// <summary>
        /// Negative numbers map to null; other values are cast without checking that they are
        /// defined AppItem members.
        /// </summary>
        private AppItem? GetApp(int app) {
            if (app < 0) return null;

            return (AppItem)app;
        }

        public DTO.SchoolData GetSchoolData() {// schooldatachanged.update
            if (FILE_Name != UpdaterConstants.SCHOOL_DATA) return null;

            // Needs six lines; a shorter or unreadable file is caught and gives null.
            try {
                string[] lines = File.ReadAllLines(FILE_FullPath);

                AppItem? app = GetApp(lines[0].As<int>());
                if (!app.HasValue) return null;

                DTO.SchoolData data = new DTO.SchoolData() {
                    App = app.Value,
                    Name = lines[1],
                    PrintName = lines[2],
                    NIF = lines[3],
                    ClientCod = lines[4],
                    Email = lines[5]
                };

                return data;
            } catch {
                return null;
            }
        }

        public AppItem? GetAppToReset() {
            if (FILE_Name != UpdaterConstants.RESET) return null;

            // Unlike GetSchoolData, read errors here propagate to the caller.
            string app = File.ReadAllText(FILE_FullPath);
            return GetApp(app.As<int>());
        }

        public AppItem? GetAppVersionToRefresh() {
            if (FILE_Name != UpdaterConstants.FORCE_VERSION_INFO) return null;

            string app = File.ReadAllText(FILE_FullPath);
            return GetApp(app.As<int>());
        }

    }
}
