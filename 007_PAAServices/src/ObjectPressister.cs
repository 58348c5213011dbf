/*
 * Stores objects as JSON text in a key/value table in the administration database and reads them
 * back. Every public method first calls CreateDataStore, which creates the table if it is missing
 * and, while the new table is empty, copies rows from the old table; once that succeeds, a static
 * flag makes later calls return at once. SerializeModel goes through Save, which checks Exists and
 * then runs an update or an insert. The reading methods check Exists or IsFresherThan before
 * calling Load. DB lazily opens one shared SisoDb database on the same connection and hands out
 * sessions from it.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using MilaLia.Core;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using ServiceStack.Text;

namespace PAAServices
{
    /// <summary>
    /// Permite persistir na base de dados objectos de uma forma parcialmente tipada.
    /// </summary>
    public class ObjectPressister
    {

        /// <summary>
        /// Set only at the end of CreateDataStore, so if any step there throws, the next call
        /// repeats the whole setup.
        /// </summary>
        private static bool DataStoreCreated = false;
        /// <summary>
        /// Needed to migrate old data from _ModelPressistence to _NewModelPersistence
        /// </summary>
        private const string OldDataStoreName = "_ModelPressistence";


        /// <summary>
        /// Nome da tabela em que os objectos serao guardados
        /// </summary>
        private const string DataStoreName = "_NewModelPersistence";
        
        /// <summary>
        /// Nome da chave da tabela
        /// </summary>
        private const string PkField = "Pk_NewModelPersistence";


        
        /// <summary>Query de actualizacao</summary>
        private const string updateQuery = @"update {0} set Model = @value, ModifiedOn = getdate() where {1} = @key";
        
        /// <summary>Query de insercao</summary>
        private const string insertQuery = @"insert into {0} values(@key, @value, getdate(), getdate())";
        
        /// <summary>Query de existencia</summary>
        private const string existsQuery = @"select 1 from {0} where {1} = @key";

        private const string tooOldQuery = @"select 1 from {0} where {1} = @key and ModifiedOn > @data";
        
        /// <summary>Query que retorna o objecto</summary>
        private const string loadQuery = @"select Model from {0} where {1} = @key";

        


        /// <summary>
        /// The order matters: the table must exist before it is counted, and rows are copied only
        /// when the count is 0. If the new table is later emptied and the old one still exists, the
        /// first call in a new process copies the old rows again.
        /// </summary>
        private static void CreateDataStore()
        {
            if (DataStoreCreated)
                return;

            // The column order must match insertQuery, which supplies four values by position:
            // key, model and two getdate() timestamps.
            string sqlCreate = @"if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_NewModelPersistence varchar(100) primary key, Model text, CreatedOn datetime, ModifiedOn datetime)";
            SQL.X(Instancia.Administracao, sqlCreate.FormatWith(DataStoreName), SQL.EmptyParam); // create table if it doesn't exist

            // FirstCell is given 0 as its fallback value.
            var migrate = SQL.Q(Instancia.Administracao, @"select count(*) from _NewModelPersistence", SQL.EmptyParam).FirstCell<int>(0);

            if (migrate <= 0) // migrate only if the new table is empty
            {
                // The existence check inside the SQL makes the copy a no-op when the old table is
                // gone. Copied keys keep their values, but both timestamps are set to the time of
                // the copy.
                string sqlTransfer = @"if exists (select table_name from information_schema.tables where table_name = '{0}')insert into {1} (Pk_NewModelPersistence, Model, CreatedOn, ModifiedOn) select Pk_ModelPressistence, Model, getdate(), getdate() from {0}";
                SQL.X(Instancia.Administracao, sqlTransfer.FormatWith(OldDataStoreName, DataStoreName), SQL.EmptyParam); // migrate data from old table
            }

            DataStoreCreated = true;
        }

        /// <summary>
        /// Serializa um objecto em base de dados.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="m"></param>
        /// <param name="key"></param>
        public static void SerializeModel<T>(T m, string key)
        {
            CreateDataStore();
            var serializer = new JsonSerializer<T>();
            string value = serializer.SerializeToString(m);
            // Save calls CreateDataStore again, which returns at once because the flag is already
            // set.
            Save(key, value);
        }

        /// <summary>
        /// Deserializa um objecto que esteja guardado em base de dados.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="key"></param>
        /// <returns></returns>
        public static T DeSerializeModel<T>(string key) where T : class
        {
            CreateDataStore();
            // A missing key gives null, since T is constrained to reference types.
            if (!Exists(key))
                return default(T);

            var serializer = new JsonSerializer<T>();
            return serializer.DeserializeFromString(Load(key));
        }


        /// <summary>
        /// Works like the one-key overload, but returns null unless the stored row was modified
        /// after fresherThan. A missing key also gives null, because the freshness query finds no
        /// row.
        /// </summary>
        public static T DeSerializeModel<T>(string key, DateTime fresherThan) where T : class
        {
            CreateDataStore();
            if (!IsFresherThan(key, fresherThan))
                return default(T);

            var serializer = new JsonSerializer<T>();
            return serializer.DeserializeFromString(Load(key));
        }




        /// <summary>
        /// Upserts with two separate statements. The update path also refreshes ModifiedOn, which
        /// is what the fresherThan overload compares.
        /// </summary>
        private static void Save(string key, string value)
        {
            CreateDataStore();
            if (Exists(key))
                Update(key, value);
            else
                Insert(key, value);
        }



        private static void Update(string key, string value)
        {
            //@key, @value
            var p1 = new SqlParameter("@key", key);
            var p2 = new SqlParameter("@value", value);

            // Only Model and ModifiedOn change; CreatedOn keeps its insert time.
            SQL.X(Instancia.Administracao, updateQuery.FormatWith(DataStoreName, PkField), p1, p2);
        }


        private static void Insert(string key, string value)
        {
            //@key, @value

            var p1 = new SqlParameter("@key", key);
            var p2 = new SqlParameter("@value", value);

            // insertQuery has no {1} placeholder, because the values are given in table column
            // order.
            SQL.X(Instancia.Administracao, insertQuery.FormatWith(DataStoreName), p1, p2);
        }


        private static bool Exists(string key)
        {
            //@key

            var p1 = new SqlParameter("@key", key);

            // Table and key column names are placed into the text with FormatWith, while the key
            // value goes in as a parameter.
            DataTable dt = SQL.Q(Instancia.Administracao, existsQuery.FormatWith(DataStoreName, PkField), p1);

            // No matching row gives the fallback 0, so the result is false.
            return dt.FirstCell<int>(0) > 0;
        }


        private static bool IsFresherThan(string key, DateTime validity)
        { 
            //@key

            var p1 = new SqlParameter("@key", key);
            // The cutoff is passed as a string with its date and time of day.
            var p2 = new SqlParameter("@data", validity.ToString("yyyyMMdd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture));

            // A row whose ModifiedOn equals the cutoff exactly counts as stale.
            DataTable dt = SQL.Q(Instancia.Administracao, tooOldQuery.FormatWith(DataStoreName, PkField), p1, p2);

            return dt.FirstCell<int>(0) > 0;
        }


        private static string Load(string key)
        {
            //@key

            var p1 = new SqlParameter("@key", key);

            DataTable dt = SQL.Q(Instancia.Administracao, loadQuery.FormatWith(DataStoreName, PkField), p1);

            return dt.FirstCell<string>(string.Empty); // retorna uma string com string.Empty
        }
    }








    #region FACTORY

    /// <summary>
    /// Holds one lazily created SisoDb database handle for the administration connection. Each
    /// accessor calls Init first, so the handle exists before it is used.
    /// </summary>
    internal static class DB
    {
        private static bool Created = false;

        /// <summary>
        /// Assigned once, inside Init, under InitLock.
        /// </summary>
        private static SisoDb.ISisoDatabase Connection;


        internal static SisoDb.ISession GetSession()
        {
            Init();
            // Each call begins a new session on the shared database.
            return Connection.BeginSession();
        }


        internal static SisoDb.ISisoDatabase GetConnection()
        {
            Init();
            return Connection;
        }


        internal static void ResetData()
        {
            Init();

            // Runs the SisoDb maintenance reset on the shared database, after Init has made sure
            // it is open.
            Connection.Maintenance.Reset();
        }


        private static object InitLock = new object();

        /// <summary>
        /// Double-checked locking: the outer check avoids taking the lock once the database is
        /// created. The inner check stops two threads that both passed the outer check from
        /// creating it twice.
        /// </summary>
        private static void Init()
        {
            if (Created)
                return;

            lock (InitLock)
            {
                if (Created)
                    return;

                var ci = new SisoDb.Sql2005.Sql2005ConnectionInfo(SQL.GetConnectionString(Instancia.Administracao));
                var dbf = new SisoDb.Sql2005.Sql2005DbFactory();

                Connection = dbf.CreateDatabase(ci);

                Connection.InitializeExisting();

                // Set only after the database is initialized, so a throw above leaves Created
                // false and the next call tries again.
                Created = true;
            }
        }
    }

    #endregion
}
