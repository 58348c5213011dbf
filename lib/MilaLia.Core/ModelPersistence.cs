using MilaLia.Core.Extensions;
using MilaLia.Core.Extensions.Data;
using MilaLia.Core.Shared;

namespace MilaLia.Core
{
    /// <summary>
    /// Texts (models as JSON) stored under a key in the _ModelPressistence table of the
    /// identification database, the store that NewModelPersistence later migrates from.
    /// </summary>
    public class ModelPersistence
    {
        private const BdItem Database = BdItem.Identificacao;
        private const string DataStoreName = "_ModelPressistence";

        /// <summary>Shared, so the create-if-missing statement runs once per process.</summary>
        private static bool dataStoreCreated;

        private static void CreateDataStore()
        {
            if (dataStoreCreated) return;
            SQL.X(Database, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_ModelPressistence varchar(100) primary key, Model text)".FormatWith(DataStoreName), SQL.EmptyParam);
            dataStoreCreated = true;
        }

        /// <summary>The text stored under key; "" when there is none.</summary>
        public string Get(string key)
        {
            CreateDataStore();
            return SQL.Q(Database, "select Model from _ModelPressistence where Pk_ModelPressistence = @key", SQL.Parameter("key", key)).FirstCell("") ?? "";
        }

        /// <summary>Stores the text under key, replacing what was there.</summary>
        public void Set(string key, string text)
        {
            CreateDataStore();
            var updated = SQL.X(Database, "update _ModelPressistence set Model = @value where Pk_ModelPressistence = @key", SQL.Parameter("key", key), SQL.Parameter("value", text));
            if (updated == 0)
                SQL.X(Database, "insert into _ModelPressistence (Pk_ModelPressistence, Model) values (@key, @value)", SQL.Parameter("key", key), SQL.Parameter("value", text));
        }
    }
}
