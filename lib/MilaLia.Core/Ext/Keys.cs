using System.Configuration;

namespace MilaLia.Core.Ext
{
    /// <summary>The keys the programs encrypt with, read from the running program's config (appSettings); none is built in.</summary>
    public static class Keys
    {
        /// <summary>The key of the users' stored passwords: appSettings "MembershipPasswordHash".</summary>
        public static string MembershipPasswordHash
        {
            get
            {
                var key = ConfigurationManager.AppSettings["MembershipPasswordHash"];
                if (string.IsNullOrEmpty(key))
                    throw new ConfigurationErrorsException("No MembershipPasswordHash key in the configuration's appSettings.");
                return key;
            }
        }
    }
}
