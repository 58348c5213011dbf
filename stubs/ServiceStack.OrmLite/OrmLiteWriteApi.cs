// Stand-in for ServiceStack.OrmLite's OrmLiteWriteApi and OrmLiteWriteExpressionsApi: INSERT, UPDATE and DELETE
// built from the model.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteWriteApi
    {
        private static List<KeyValuePair<string, object>> Params(IOrmLiteDialectProvider dialect, IEnumerable<FieldDefinition> fields, object obj) =>
            fields.Select(f => new KeyValuePair<string, object>(dialect.ParamString + f.Name, f.GetValue(obj))).ToList();

        /// <summary>Inserts the row; with an AutoIncrement key the generated id is set on obj and returned.</summary>
        public static long Insert<T>(this IDbConnection db, T obj)
        {
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var fields = modelDef.FieldDefinitions.Where(f => !f.AutoIncrement).ToList();
            var sql = "INSERT INTO " + dialect.GetQuotedTableName(modelDef)
                      + " (" + string.Join(",", fields.Select(f => dialect.GetQuotedColumnName(f.Name))) + ")"
                      + " VALUES (" + string.Join(",", fields.Select(f => dialect.ParamString + f.Name)) + ")";
            var pk = modelDef.PrimaryKey;
            if (pk == null || !pk.AutoIncrement)
            {
                using (var cmd = db.CreateCommand(sql, Params(dialect, fields, obj)))
                    return cmd.ExecuteNonQuery();
            }
            using (var cmd = db.CreateCommand(sql + "; " + dialect.SelectIdentitySql, Params(dialect, fields, obj)))
            {
                var id = Convert.ToInt64(cmd.ExecuteScalar());
                pk.SetValue(obj, id);
                return id;
            }
        }

        /// <summary>Updates the row with obj's primary key; the number of rows changed.</summary>
        public static int Update<T>(this IDbConnection db, T obj)
        {
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var pk = modelDef.PrimaryKey;
            var fields = modelDef.FieldDefinitions.Where(f => f != pk).ToList();
            var sql = "UPDATE " + dialect.GetQuotedTableName(modelDef)
                      + " SET " + string.Join(", ", fields.Select(f => dialect.GetQuotedColumnName(f.Name) + "=" + dialect.ParamString + f.Name))
                      + " WHERE " + dialect.GetQuotedColumnName(pk.Name) + "=" + dialect.ParamString + pk.Name;
            using (var cmd = db.CreateCommand(sql, Params(dialect, modelDef.FieldDefinitions, obj)))
                return cmd.ExecuteNonQuery();
        }

        /// <summary>Inserts obj when its key is unset or not yet stored, else updates it; true when inserted.</summary>
        public static bool Save<T>(this IDbConnection db, T obj)
        {
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var pk = modelDef.PrimaryKey;
            var id = pk.GetValue(obj);
            var unset = id == null || (pk.FieldType.IsValueType && id.Equals(Activator.CreateInstance(pk.FieldType)));
            if (!(pk.AutoIncrement && unset))
            {
                var exists = "SELECT COUNT(*) FROM " + dialect.GetQuotedTableName(modelDef)
                             + " WHERE " + dialect.GetQuotedColumnName(pk.Name) + "=" + dialect.ParamString + pk.Name;
                using (var cmd = db.CreateCommand(exists, Params(dialect, new[] { pk }, obj)))
                {
                    if (Convert.ToInt64(cmd.ExecuteScalar()) > 0)
                    {
                        db.Update(obj);
                        return false;
                    }
                }
            }
            db.Insert(obj);
            return true;
        }
    }

    public static partial class OrmLiteWriteExpressionsApi
    {
        /// <summary>Deletes the rows that match; the number deleted.</summary>
        public static int Delete<T>(this IDbConnection db, Expression<Func<T, bool>> where)
        {
            var dialect = db.GetDialectProvider();
            var q = new SqlExpression<T>(dialect).Where(where);
            using (var cmd = db.CreateCommand("DELETE FROM " + dialect.GetQuotedTableName(q.ModelDef) + q.ToWhereSql(), q.Params))
                return cmd.ExecuteNonQuery();
        }
    }
}
