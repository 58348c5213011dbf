// Stand-in for SisoDb.Sql2005: the connection info and factory of a SisoDb database on SQL Server 2005 or later.
namespace SisoDb.Sql2005
{
    public class Sql2005ConnectionInfo
    {
        public string ConnectionString { get; }

        public Sql2005ConnectionInfo(string connectionString) { ConnectionString = connectionString; }
    }

    public class Sql2005DbFactory
    {
        public ISisoDatabase CreateDatabase(Sql2005ConnectionInfo connectionInfo) => new SisoDatabase(connectionInfo.ConnectionString);

        /// <summary>storageProviderFactory: only SisoDb's default (null) storage provider is stood in for.</summary>
        public ISisoDatabase CreateDatabase(Sql2005ConnectionInfo connectionInfo, object storageProviderFactory)
        {
            if (storageProviderFactory != null) throw new System.NotSupportedException("Only the default storage provider is stood in for.");
            return CreateDatabase(connectionInfo);
        }
    }
}
