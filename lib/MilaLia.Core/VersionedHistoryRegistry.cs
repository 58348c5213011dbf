using System;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    /// <summary>
    /// The versions a program's data has been brought to, one history per name (e.g. "PAA"), in
    /// the _VersionedHistoryRegistry table of the identification database, created when missing.
    /// </summary>
    public class VersionedHistoryRegistry
    {
        private const BdItem Database = BdItem.Identificacao;
        private const string DataStoreName = "_VersionedHistoryRegistry";

        /// <summary>Shared, so the create-if-missing statement runs once per process.</summary>
        private static bool dataStoreCreated;

        private readonly string name;

        public class History
        {
            public int Version { get; set; }
            public string Description { get; set; }
            public string CreatedBy { get; set; }
            public DateTime CreatedOn { get; set; }
        }

        public VersionedHistoryRegistry(string name)
        {
            this.name = name;
        }

        private static void CreateDataStore()
        {
            if (dataStoreCreated) return;
            SQL.X(Database, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_VersionedHistory int identity primary key, Name varchar(100), Version int, Description nvarchar(max), CreatedBy nvarchar(200), CreatedOn datetime)".FormatWith(DataStoreName), SQL.EmptyParam);
            dataStoreCreated = true;
        }

        /// <summary>The highest version recorded under the name; Nothing when none is.</summary>
        public History GetLastVersion()
        {
            CreateDataStore();
            var table = SQL.Q(Database, "select top 1 Version, Description, CreatedBy, CreatedOn from _VersionedHistoryRegistry where Name = @name order by Version desc", SQL.Parameter("name", name));
            return table.ToTypedList<History>().FirstOrDefault();
        }

        /// <summary>Records that the data is now at this version.</summary>
        public void CreateVersion(string description, int version, string createdBy)
        {
            CreateDataStore();
            SQL.X(Database, "insert into _VersionedHistoryRegistry (Name, Version, Description, CreatedBy, CreatedOn) values (@name, @version, @description, @createdBy, getdate())",
                SQL.Parameter("name", name), SQL.Parameter("version", version), SQL.Parameter("description", description), SQL.Parameter("createdBy", createdBy));
        }
    }
}
