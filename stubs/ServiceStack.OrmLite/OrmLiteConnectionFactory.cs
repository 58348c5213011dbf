// Stand-in for ServiceStack.OrmLite's OrmLiteConnectionFactory and OrmLiteConnection: opens a connection of the
// dialect's ADO.NET provider and keeps the dialect with it, for the extension methods on IDbConnection.
using System.Data;

namespace ServiceStack.OrmLite
{
    /// <summary>
    /// Unlike OrmLite, whose factory by default also makes its dialect the global
    /// OrmLiteConfig.DialectProvider and falls back to that global one when given null, this one
    /// only stores both arguments.
    /// </summary>
    public class OrmLiteConnectionFactory
    {
        public string ConnectionString { get; set; }
        public IOrmLiteDialectProvider DialectProvider { get; set; }

        public OrmLiteConnectionFactory(string connectionString, IOrmLiteDialectProvider dialectProvider)
        {
            ConnectionString = connectionString;
            DialectProvider = dialectProvider;
        }

        public IDbConnection CreateDbConnection() => new OrmLiteConnection(this);

        public IDbConnection OpenDbConnection()
        {
            var connection = CreateDbConnection();
            connection.Open();
            return connection;
        }
    }

    public class OrmLiteConnection : IDbConnection
    {
        public OrmLiteConnectionFactory Factory { get; }
        private IDbConnection _db;

        public OrmLiteConnection(OrmLiteConnectionFactory factory) { Factory = factory; }

        public IOrmLiteDialectProvider DialectProvider => Factory.DialectProvider;

        public IDbConnection DbConnection => _db ?? (_db = DialectProvider.CreateConnection(Factory.ConnectionString, null));

        public string ConnectionString { get => Factory.ConnectionString; set => Factory.ConnectionString = value; }
        public int ConnectionTimeout => DbConnection.ConnectionTimeout;
        public string Database => DbConnection.Database;
        public ConnectionState State => DbConnection.State;
        public IDbTransaction BeginTransaction() => DbConnection.BeginTransaction();
        public IDbTransaction BeginTransaction(IsolationLevel il) => DbConnection.BeginTransaction(il);
        public void ChangeDatabase(string databaseName) => DbConnection.ChangeDatabase(databaseName);
        public void Close() => DbConnection.Close();
        /// <summary>The open transaction (OpenTransaction) that the connection's commands take part in.</summary>
        public OrmLiteTransaction Transaction { get; set; }

        public IDbCommand CreateCommand()
        {
            var cmd = DbConnection.CreateCommand();
            cmd.Transaction = Transaction?.DbTransaction;
            return cmd;
        }
        public void Open() { if (DbConnection.State != ConnectionState.Open) DbConnection.Open(); }

        public void Dispose()
        {
            _db?.Dispose();
            _db = null;
        }
    }
}
