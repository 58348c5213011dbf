/*
 * Holds the names shared by Client and Server: the marker file names, which all take the update
 * extension, plus the web roots and versions file used for the online check.
 */
using System.Collections.Generic;

namespace BelmeRex.API {
    public class UpdaterConstants {
        public const string EXT = "update";

        #region FILES

        internal const string VERSION = "version";
        internal const string SCHOOL_DATA = "schooldatachanged";
        internal const string RESET = "reset";
        internal const string FORCE_VERSION_INFO = "versionrequest";
        internal const string MANIFEST = "manifest";

        #endregion

        #region WEB

        public static List<string> CanonicalRootUrls = new List<string> {
            "https://updates.example/files/",
            "http://updates.example/files/"
        };

        public const string WEB_VersionsFile = "versao64.xml";

        public const string APPLICATION_NAME = "BelmeRex";

        #endregion
    } 
}
