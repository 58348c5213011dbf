/*
 * Tests a file-based request protocol in which a Client writes marker files into a folder and a
 * Server, built from a watcher's Created event for one such file, reads the request back out of
 * it. Each test gets a fresh temporary folder from the field initializer and constructor, and
 * Dispose removes it. The Watched helpers wrap the folder's file in the event arguments a
 * FileSystemWatcher would raise, so no real watcher runs. The asserts pin down the file names,
 * which request kinds a marker yields, whether the server may delete the watched file, and how
 * failures surface as false or null.
 */
using System;
using System.IO;
using System.Linq;
using BelmeRex.API;
using MilaLia.Core.Shared;
using Xunit;

namespace BelmeRex.API.Tests
{
    /// <summary>The client writes a marker file in the app's folder; the server, built from the
    /// watcher's event for that file, reads it back.</summary>
    public class ProtocolTests : IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test works in its own uniquely named
        /// folder and never sees another test's markers.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "belmerex-" + Guid.NewGuid().ToString("N"));

        public ProtocolTests() { Directory.CreateDirectory(dir); }

        /// <summary>
        /// Deletes recursively, so files the test left behind, such as the version answer, go with
        /// the folder.
        /// </summary>
        public void Dispose() { Directory.Delete(dir, true); }

        private Client Client(AppItem app) { return new Client(dir, app); }

        // The one file the client wrote in the folder, as the updater's watcher reports it.
        private Server Watched() {
            // Single throws unless the folder holds exactly one file, so a client that wrote no
            // marker or several fails the test here.
            string name = Path.GetFileName(Directory.GetFiles(dir).Single());
            return Watched(name);
        }

        private Server Watched(string name) {
            // Builds the same Created event a watcher raises, from the folder and bare file name,
            // so the Server can be tested without a live FileSystemWatcher.
            return new Server(new FileSystemEventArgs(WatcherChangeTypes.Created, dir, name));
        }

        [Fact]
        public void UpdateRequest_ServerReadsTheAppFromTheFileName() {
            Assert.True(Client(AppItem.Recorrente).SetAppToUpdate());

            var server = Watched();
            // An update marker is named by the app's enum number followed by ".update".
            Assert.Equal(((int)AppItem.Recorrente) + ".update", Path.GetFileName(Directory.GetFiles(dir).Single()));
            Assert.Equal(AppItem.Recorrente, server.GetAppToUpdate());
            // An update marker answers no other request kind and may be removed once handled.
            Assert.Null(server.GetAppToReset());
            Assert.Null(server.GetSchoolData());
            Assert.True(server.CanDeleteWatchedFile);
        }

        [Fact]
        public void SchoolData_ServerReadsTheSameAppAndData() {
            // The five-string-field overload; the marker also records the client's app, which the
            // server reads back along with every field.
            Assert.True(Client(AppItem.Pessoal).SetSchoolData(new DTO.SchoolData {
                Name = "Escola Secundária", PrintName = "ESCOLA SECUNDÁRIA", NIF = "500000000",
                ClientCod = "C042", Email = "geral@escola.example"
            }));

            var data = Watched().GetSchoolData();
            Assert.Equal(AppItem.Pessoal, data.App);
            Assert.Equal("Escola Secundária", data.Name);
            Assert.Equal("ESCOLA SECUNDÁRIA", data.PrintName);
            Assert.Equal("500000000", data.NIF);
            Assert.Equal("C042", data.ClientCod);
            Assert.Equal("geral@escola.example", data.Email);
        }

        [Fact]
        public void ResetRequest_ServerReadsTheApp() {
            // A reset marker yields the app to reset and no update request.
            Assert.True(Client(AppItem.Sase).SetAppToReset());

            var server = Watched();
            Assert.Equal(AppItem.Sase, server.GetAppToReset());
            Assert.Null(server.GetAppToUpdate());
            Assert.True(server.CanDeleteWatchedFile);
        }

        [Fact]
        public void VersionRequest_ServerReadsTheApp_AndItsAnswerReachesTheClient() {
            var client = Client(AppItem.PAA);
            Assert.True(client.SetAppVersionToRefresh());
            var request = Watched();
            Assert.Equal(AppItem.PAA, request.GetAppVersionToRefresh());
            // The request marker is removed by hand so that the later Watched call finds only the
            // server's answer file.
            File.Delete(Directory.GetFiles(dir).Single());

            // The server writes its answer into the given folder: four version numbers and a log
            // URL.
            Assert.True(request.SetAppVersion(2, 7, 13, 1024, "https://updates.example/files/log.txt", dir));
            // The client reads the answer file the server just wrote.
            var v = client.GetAppVersion();
            Assert.Equal(new object[] { 2, 7, 13, 1024, "https://updates.example/files/log.txt" },
                new object[] { v.Major, v.Minor, v.Build, v.Revision, v.LogURL });

            // The version file stays for the client; the watcher's server reads no request in it.
            var versionFile = Watched();
            // The answer must stay for the client to read, so the server must not delete it.
            Assert.False(versionFile.CanDeleteWatchedFile);
            Assert.Null(versionFile.GetAppToUpdate());
            Assert.Null(versionFile.GetAppVersionToRefresh());
        }

        [Fact]
        public void MissingVersionFile_GivesAnEmptyVersion() {
            // No answer file exists, so the client gets zeros and a null LogURL rather than an
            // error.
            var v = Client(AppItem.PAA).GetAppVersion();

            Assert.Equal(new object[] { 0, 0, 0, 0, null }, new object[] { v.Major, v.Minor, v.Build, v.Revision, v.LogURL });
        }

        [Theory]
        [InlineData("manifest.update", false)]
        [InlineData("other.update", true)]
        public void MarkerOfAnotherName_ServerReadsNoRequest(string name, bool canDelete) {
            // The content "3" looks like an app number, but the names are not ones the server
            // reads as a request; manifest.update must be kept while other.update may be deleted.
            File.WriteAllText(Path.Combine(dir, name), "3");

            var server = Watched(name);
            Assert.Null(server.GetAppToUpdate());
            Assert.Null(server.GetAppToReset());
            Assert.Null(server.GetAppVersionToRefresh());
            Assert.Null(server.GetSchoolData());
            Assert.Equal(canDelete, server.CanDeleteWatchedFile);
        }

        [Fact]
        public void NegativeAppNumber_IsNoUpdateRequest() {
            // The name has the marker form, but a negative number yields no app.
            File.WriteAllText(Path.Combine(dir, "-1.update"), "");

            Assert.Null(Watched().GetAppToUpdate());
        }

        [Fact]
        public void ShortSchoolDataFile_GivesNoData() {
            // A school-data file with only an app line and a name is too short, so the server
            // returns null rather than partial data.
            File.WriteAllLines(Path.Combine(dir, "schooldatachanged.update"), new[] { "3", "Escola" });

            Assert.Null(Watched().GetSchoolData());
        }

        [Fact]
        public void ClientCannotWrite_ReportsFailure() {
            // The folder does not exist, so each write fails and every Set method reports false
            // instead of throwing.
            var client = new Client(Path.Combine(dir, "missing"), AppItem.Recorrente);

            Assert.False(client.SetAppToUpdate());
            Assert.False(client.SetAppToReset());
            Assert.False(client.SetAppVersionToRefresh());
            Assert.False(client.SetSchoolData("a", "b", "c", "d", "e"));
        }
    }
}
