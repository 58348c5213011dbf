using System;
using System.Configuration;
using System.Linq;

namespace MilaLia.Core.Shared
{
    /// <summary>
    /// An application's licence as the licence service sends it. The text comes encrypted and
    /// this build holds no way to read it, so every licence reads as Unlicensed, version 0: a
    /// licence check refuses it. Nothing here issues or accepts a licence.
    /// </summary>
    public class LicenseWeb
    {
        /// <summary>The numbers of License.State in the parts; Valid is their Licensed.</summary>
        public enum State
        {
            Demo = 1,
            Unlicensed = 2,
            Valid = 3,
            Abandoned = 4
        }

        public int Version { get; private set; }
        public State LicenseState { get; set; } = State.Unlicensed;

        public LicenseWeb(string licence)
        {
        }

        /// <summary>The licence service's addresses, from appSettings "LicenseServiceUrls" (separated by ";" or ","); none when it is not set.</summary>
        public static string[] ServiceUrls()
        {
            var urls = ConfigurationManager.AppSettings["LicenseServiceUrls"] ?? "";
            return urls.Split(new[] { ';', ',' }, StringSplitOptions.RemoveEmptyEntries).Select(u => u.Trim()).Where(u => u != "").ToArray();
        }
    }
}
