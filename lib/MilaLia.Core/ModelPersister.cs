using System;
using System.Collections.Generic;
using System.Linq;
using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;
using ServiceStack.Text;

namespace MilaLia.Core
{
    /// <summary>
    /// Models kept as JSON in the ModelPersister table of the images database, one row per model
    /// (Id, the type's name, the model, and a KeySuplement that groups them), created when missing.
    /// </summary>
    public static class ModelPersister
    {
        private const BdItem Database = BdItem.ProvanceCsfImagens;
        private const string DataStoreName = "ModelPersister";

        /// <summary>Shared, so the create-if-missing statement runs once per process.</summary>
        private static bool dataStoreCreated;

        private static void CreateDataStore()
        {
            if (dataStoreCreated) return;
            SQL.X(Database, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Id varchar(50) primary key , TypeName varchar(200), SerielizedModel text , KeySuplement varchar(200), CreatedOn datetime, CreatedBy varchar(50), ModifiedOn datetime, ModifiedBy varchar(50))".FormatWith(DataStoreName), SQL.EmptyParam);
            dataStoreCreated = true;
        }

        /// <summary>The models stored under the key, by Id.</summary>
        public static Dictionary<string, T> GetModels<T>(string key)
        {
            CreateDataStore();
            var rows = SQL.Q(Database, "select Id, SerielizedModel from ModelPersister where KeySuplement = @p1", SQL.Parameter("p1", key))
                .ToDictionary<string, string>();
            var serializer = new JsonSerializer<T>();
            return rows.ToDictionary(r => r.Key, r => serializer.DeserializeFromString(r.Value));
        }

        /// <summary>
        /// Stores the model under the key: a new row with this id when no row has the key,
        /// otherwise every row with the key takes the model (and the id is not used).
        /// </summary>
        public static void UpsertWithKeySuplement<T>(T value, Guid id, string key)
        {
            CreateDataStore();
            var json = new JsonSerializer<T>().SerializeToString(value);
            var exists = SQL.Q(Database, "select Id from ModelPersister where KeySuplement = @key", SQL.Parameter("key", key)).FirstCell("");
            if (string.IsNullOrEmpty(exists))
                SQL.X(Database, "insert into ModelPersister (Id, SerielizedModel, TypeName, KeySuplement, CreatedOn, ModifiedOn) values (@id, @json, @name, @key, getdate(), getdate())",
                    SQL.Parameter("id", id.ToString()), SQL.Parameter("json", json), SQL.Parameter("name", typeof(T).Name), SQL.Parameter("key", key));
            else
                SQL.X(Database, "update ModelPersister set SerielizedModel = @json, TypeName = @name, ModifiedOn = getdate() where KeySuplement = @key",
                    SQL.Parameter("json", json), SQL.Parameter("name", typeof(T).Name), SQL.Parameter("key", key));
        }
    }
}
