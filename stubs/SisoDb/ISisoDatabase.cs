// Stand-in for SisoDb's ISisoDatabase: one document store in a SQL Server database; sessions and maintenance.
using System.Data.SqlClient;
using SisoDb.Maintenance;

namespace SisoDb
{
    public interface ISisoDatabase
    {
        ISisoDatabaseMaintenance Maintenance { get; }
        /// <summary>Opens the existing database once, so that a wrong connection fails here.</summary>
        void InitializeExisting();
        ISession BeginSession();
    }

    internal class SisoDatabase : ISisoDatabase
    {
        internal string ConnectionString { get; }

        public SisoDatabase(string connectionString)
        {
            ConnectionString = connectionString;
            Maintenance = new SisoDatabaseMaintenance(this);
        }

        public ISisoDatabaseMaintenance Maintenance { get; }

        public void InitializeExisting()
        {
            using (var cn = Open()) { }
        }

        public ISession BeginSession() => new Session(this);

        internal SqlConnection Open()
        {
            var cn = new SqlConnection(ConnectionString);
            cn.Open();
            return cn;
        }
    }
}
