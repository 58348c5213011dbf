// Stand-in for ServiceStack.OrmLite's OrmLiteSchemaApi: creates the model's table, adds and drops its columns.
using System;
using System.Data;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteSchemaApi
    {
        public static bool TableExists<T>(this IDbConnection db)
        {
            var modelDef = ModelDefinition<T>.Definition;
            using (var cmd = db.CreateCommand())
                return db.GetDialectProvider().DoesTableExist(cmd, modelDef.Name, modelDef.Schema);
        }

        /// <summary>Creates the table unless it exists; true when it was created.</summary>
        public static bool CreateTableIfNotExists<T>(this IDbConnection db)
        {
            if (db.TableExists<T>()) return false;
            // Only the CREATE TABLE statement runs here, whereas OrmLite's own table creation also
            // creates the model's indexes.
            using (var cmd = db.CreateCommand(db.GetDialectProvider().ToCreateTableStatement(typeof(T))))
                cmd.ExecuteNonQuery();
            return true;
        }

        public static void AddColumn(this IDbConnection db, Type modelType, FieldDefinition fieldDef)
        {
            using (var cmd = db.CreateCommand(db.GetDialectProvider().ToAddColumnStatement(modelType, fieldDef)))
                cmd.ExecuteNonQuery();
        }

        public static void DropColumn(this IDbConnection db, Type modelType, string columnName)
        {
            using (var cmd = db.CreateCommand(db.GetDialectProvider().ToDropColumnStatement(modelType, columnName)))
                cmd.ExecuteNonQuery();
        }
    }
}
