// Stand-in for SisoDb's DbClient and its ADO driver: the client a session talks to the database through,
// whose driver sets the timeout of the commands the session runs.
using System.Data.SqlClient;
using System.Runtime.CompilerServices;

namespace SisoDb
{
    public interface IAdoDriver
    {
        /// <summary>Seconds a command of the session may run (SqlCommand's default, 30, until set).</summary>
        int CommandTimeout { get; set; }
    }

    public interface IDbClient
    {
        IAdoDriver Driver { get; }
    }

    internal class AdoDriver : IAdoDriver
    {
        private static readonly ConditionalWeakTable<SqlConnection, AdoDriver> ByConnection = new ConditionalWeakTable<SqlConnection, AdoDriver>();

        public int CommandTimeout { get; set; } = 30;

        /// <summary>Makes the commands run on that connection take this driver's timeout.</summary>
        internal void Attach(SqlConnection cn) => ByConnection.Add(cn, this);

        /// <summary>The timeout for a command on the connection: its session driver's, else the default.</summary>
        internal static int TimeoutFor(SqlConnection cn) => ByConnection.TryGetValue(cn, out var d) ? d.CommandTimeout : 30;
    }

    internal class DbClient : IDbClient
    {
        public DbClient(AdoDriver driver) { Driver = driver; }
        public IAdoDriver Driver { get; }
    }
}
