// The updater service's part (the service that watches the folder is missing): plays the client of
// BelmeRex.API on a folder and an app number, then the server on each file the client wrote, as the
// service's FileSystemWatcher would report it, and prints what the server read.
using System;
using System.IO;
using System.Linq;
using BelmeRex.API;
using MilaLia.Core.Shared;

namespace BelmeRexUpdater
{
    internal static class Program
    {
        /// <summary>
        /// Set once in Main before any call to Serve, because the version-request branch of Serve
        /// answers with it.
        /// </summary>
        private static BelmeRex.API.DTO.Version installed;

        private static int Main(string[] args) {
            int app;
            System.Version given = new System.Version(1, 0, 0, 0);
            // Only two or three arguments are accepted. The app number must parse as an int and a
            // third argument as a System.Version; anything else prints the usage and exits with
            // code 2.
            if (args.Length < 2 || args.Length > 3 || !int.TryParse(args[1], out app)
                || (args.Length == 3 && !System.Version.TryParse(args[2], out given))) {
                Console.Error.WriteLine("usage: BelmeRexUpdater <folder> <app number> [installed version, default 1.0.0.0]");
                return 2;
            }
            string folder = Path.GetFullPath(args[0]);
            Directory.CreateDirectory(folder);
            // System.Version gives -1 for parts a string leaves out. For example, "2.5" has Build
            // -1 and Revision -1, which Math.Max turns into 0, so the answer is 2.5.0.0. The log
            // URL is the first canonical root followed by, for app 3, "log3.txt".
            installed = new BelmeRex.API.DTO.Version {
                Major = given.Major, Minor = given.Minor, Build = Math.Max(given.Build, 0), Revision = Math.Max(given.Revision, 0),
                LogURL = UpdaterConstants.CanonicalRootUrls[0] + "log" + app + ".txt"
            };

            // The app number is cast to AppItem without checking that it names a member.
            var client = new Client(folder, (AppItem)app);
            // Each request goes through Serve, so the files it writes are handled before the next
            // client call. The order is school data, update, version refresh, reset.
            Serve(folder, () => client.SetSchoolData("Escola Exemplo", "ESCOLA EXEMPLO", "500000000", "C001", "geral@escola.example"));
            Serve(folder, client.SetAppToUpdate);
            Serve(folder, client.SetAppVersionToRefresh);
            Serve(folder, client.SetAppToReset);

            // This runs after all four requests, so it sees what SetAppVersion wrote while the
            // version request was served.
            var v = client.GetAppVersion();
            Console.WriteLine("client reads version {0}.{1}.{2}.{3} ({4})", v.Major, v.Minor, v.Build, v.Revision, v.LogURL);
            return 0;
        }

        /// <summary>
        /// Value throws when app is null. The branches below call Name only after their own
        /// non-null check, except the school-data branch.
        /// </summary>
        private static string Name(AppItem? app) { return app.Value + " (" + (int)app.Value + ")"; }

        private static void Serve(string folder, Func<bool> clientCall) {
            // The snapshot taken before the call means only files that are new after it are
            // served. A file written over a name already present is not seen.
            var before = Directory.GetFiles(folder);
            if (!clientCall()) {
                Console.WriteLine("the client could not write in " + folder);
                return;
            }
            // Each new file is handed to Server as a Created event built by hand.
            foreach (string file in Directory.GetFiles(folder).Except(before)) {
                var server = new Server(new FileSystemEventArgs(WatcherChangeTypes.Created, folder, Path.GetFileName(file)));
                Console.Write(Path.GetFileName(file) + ": ");

                // The requests are tried in a fixed order, and the first kind the server
                // recognises decides the output line.
                var data = server.GetSchoolData();
                AppItem? app;
                if (data != null)
                    Console.WriteLine("school data of app {0}: {1} | {2} | {3} | {4} | {5}",
                        Name(data.App), data.Name, data.PrintName, data.NIF, data.ClientCod, data.Email);
                else if ((app = server.GetAppToUpdate()) != null)
                    Console.WriteLine("update app " + Name(app));
                else if ((app = server.GetAppToReset()) != null)
                    Console.WriteLine("reset app " + Name(app));
                else if ((app = server.GetAppVersionToRefresh()) != null) {
                    // The service answers with the installed version, in the version file the client reads.
                    server.SetAppVersion(installed, folder);
                    Console.WriteLine("version request of app {0}; answered {1}.{2}.{3}.{4}",
                        Name(app), installed.Major, installed.Minor, installed.Build, installed.Revision);
                } else
                    Console.WriteLine("no request");

                // A file the server does not let go stays in the folder. It is then part of the
                // next snapshot and is not served again.
                if (server.CanDeleteWatchedFile) File.Delete(file);
            }
        }
    }
}
