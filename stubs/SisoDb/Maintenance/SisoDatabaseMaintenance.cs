// Stand-in for SisoDb's database maintenance: Reset drops the document tables; Migrate rewrites each stored
// document of one type through the caller's function.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using SisoDb.Dynamic;

namespace SisoDb.Maintenance
{
    public enum MigrationStatuses
    {
        /// <summary>Leave the document as it is stored.</summary>
        Keep,
        /// <summary>Store the target in place of the document.</summary>
        Migrate,
        /// <summary>Delete the document.</summary>
        Trash
    }

    public interface ISisoDatabaseMaintenance
    {
        void Reset();
        void Migrate<TFrom, TTo>(Func<TFrom, TTo, MigrationStatuses> migrate) where TFrom : class where TTo : class;
        /// <summary>Rewrites every stored T document from its JSON through the type (the stand-in's queries read the documents themselves, so these are the indexes).</summary>
        void RegenerateQueryIndexesFor<T>() where T : class;
    }

    internal class SisoDatabaseMaintenance : ISisoDatabaseMaintenance
    {
        private readonly SisoDatabase _db;

        public SisoDatabaseMaintenance(SisoDatabase db) { _db = db; }

        /// <summary>Drops every document table (a ...Structure table of StructureId and Json) of the database.</summary>
        public void Reset()
        {
            using (var cn = _db.Open())
            {
                var tables = new List<string>();
                const string find = "SELECT TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME LIKE '%Structure'"
                                    + " AND COLUMN_NAME IN ('StructureId', 'Json') GROUP BY TABLE_SCHEMA, TABLE_NAME HAVING COUNT(*) = 2";
                using (var cmd = new SqlCommand(find, cn))
                using (var reader = cmd.ExecuteReader())
                    while (reader.Read())
                        tables.Add("[" + reader.GetString(0).Replace("]", "]]") + "].[" + reader.GetString(1).Replace("]", "]]") + "]");
                foreach (var t in tables)
                    using (var cmd = new SqlCommand("DROP TABLE " + t, cn))
                        cmd.ExecuteNonQuery();
                StructureTable.Forget(cn.ConnectionString);
            }
        }

        public void RegenerateQueryIndexesFor<T>() where T : class
        {
            var table = StructureTable.For(typeof(T));
            using (var cn = _db.Open())
                foreach (var item in table.Read(cn))
                    table.Update(cn, item);
        }

        /// <summary>Reads each TFrom document also as a TTo (the same JSON) and applies the status migrate gives.</summary>
        public void Migrate<TFrom, TTo>(Func<TFrom, TTo, MigrationStatuses> migrate) where TFrom : class where TTo : class
        {
            var from = StructureTable.For(typeof(TFrom));
            var to = StructureTable.For(typeof(TTo));
            using (var cn = _db.Open())
                foreach (var item in from.Read(cn))
                {
                    var id = from.GetId(item);
                    var target = (TTo)to.Deserialize(id, from.Serialize(item));
                    switch (migrate((TFrom)item, target))
                    {
                        case MigrationStatuses.Migrate when from == to:
                            to.Update(cn, target);
                            break;
                        case MigrationStatuses.Migrate:
                            to.Insert(cn, target);
                            from.Delete(cn, id);
                            break;
                        case MigrationStatuses.Trash:
                            from.Delete(cn, id);
                            break;
                    }
                }
        }
    }
}
