/*
 * Checks the version a Client reads from the online versions list by routing the list's https
 * address to a temporary XML file. The static constructor registers that route once for the class,
 * and each instance constructor writes a fresh list and points LocalList.Path at it. xUnit builds
 * a new instance for each test and calls Dispose after it, so each test reads only its own file.
 */
using System;
using System.IO;
using System.Net;
using MilaLia.Core.Shared;
using Xunit;

namespace BelmeRex.API.Tests
{
    /// <summary>GetOnlineVersion loads the versions list from the canonical https root; the
    /// framework's WebRequest prefix registry hands that address a local file here.</summary>
    public class OnlineVersionTests : IDisposable
    {
        private class LocalList : IWebRequestCreate
        {
            /// <summary>
            /// Static because one creator instance serves the whole process; each test's
            /// constructor overwrites it before that test runs.
            /// </summary>
            public static string Path;
            /// <summary>
            /// The uri asked for is ignored and answered with a file request for Path, so nothing
            /// under the registered prefix reaches the network.
            /// </summary>
            public WebRequest Create(Uri uri) { return WebRequest.Create(new Uri(Path)); }
        }

        static OnlineVersionTests() {
            // RegisterPrefix is process-wide, so it is done once, before the first test instance
            // is built.
            WebRequest.RegisterPrefix("https://updates.example/", new LocalList());
        }

        public OnlineVersionTests() {
            // A new GUID in the name keeps the file of each test instance apart from any other in
            // the temp folder.
            LocalList.Path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "versao64-" + Guid.NewGuid().ToString("N") + ".xml");
            int app = (int)AppItem.Recorrente;
            File.WriteAllText(LocalList.Path,
                "<Versoes>" +
                "<App><Assembly>9.9.9.9</Assembly></App>" +
                "<App value=\"" + app + "\"><Log>https://files.example/u/00000000/skipped.txt</Log></App>" +
                "<App value=\"" + (app + 1) + "\"><Assembly>4.4.4.4</Assembly></App>" +
                "<App value=\"" + app + "\"><Assembly>5.6.7.8</Assembly><Log>https://files.example/u/00000000/log3.txt</Log></App>" +
                "</Versoes>");
        }

        public void Dispose() { File.Delete(LocalList.Path); }

        [Fact]
        public void OnlineVersion_IsTheAppsAssemblyVersion_WithTheLogUnderTheCanonicalRoot() {
            var v = new Client("", AppItem.Recorrente).GetOnlineVersion();

            // The expected LogURL keeps only the name log3.txt, placed under the updates root's
            // files folder instead of the files.example address written in the list.
            Assert.Equal(new object[] { 5, 6, 7, 8, "https://updates.example/files/log3.txt" },
                new object[] { v.Major, v.Minor, v.Build, v.Revision, v.LogURL });
        }

        [Fact]
        public void AppNotInTheList_GivesZeros() {
            var v = new Client("", AppItem.Pessoal).GetOnlineVersion();

            // For this app the expected result is zero in every part and a null LogURL.
            Assert.Equal(new object[] { 0, 0, 0, 0, null }, new object[] { v.Major, v.Minor, v.Build, v.Revision, v.LogURL });
        }
    }
}
