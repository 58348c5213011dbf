// Stand-in for the ServiceStack.OrmLite members 004 calls beside those of the other files: typed lists and scalars from the
// caller's SQL, array inserts and saves, CreateTable, TableExists by name, transactions, and the SqlExpression<T>
// of CreateExpression.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteReadApi
    {
        /// <summary>The rows of the caller's SQL, columns matched to T's fields by name; the properties of anonType
        /// are its @parameters.</summary>
        public static List<T> SqlList<T>(this IDbConnection db, string sql, object anonType = null)
        {
            var args = anonType == null
                ? null
                : anonType.GetType().GetProperties().Select(p => new KeyValuePair<string, object>(db.GetDialectProvider().ParamString + p.Name, p.GetValue(anonType, null)));
            // A list of plain values (numbers, text, dates) takes each row's first column, as OrmLite does.
            var target = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
            var scalar = target.IsPrimitive || target.IsEnum || target == typeof(string) || target == typeof(decimal) || target == typeof(DateTime) || target == typeof(Guid) || target == typeof(byte[]);
            var modelDef = scalar ? null : ModelDefinition<T>.Definition;
            var rows = new List<T>();
            using (var cmd = db.CreateCommand(sql, args))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    if (!scalar) { rows.Add((T)modelDef.PopulateObject(typeof(T), reader)); continue; }
                    var value = reader.GetValue(0);
                    if (value == null || value is DBNull) rows.Add(default(T));
                    else if (target.IsEnum) rows.Add((T)Enum.ToObject(target, value));
                    else if (target == typeof(Guid) || target == typeof(byte[])) rows.Add((T)value);
                    else rows.Add((T)Convert.ChangeType(value, target));
                }
            return rows;
        }

        /// <summary>The first column of the first row of the caller's SQL as T (default(T) for no row or NULL); the
        /// properties of anonType are its @parameters.</summary>
        public static T SqlScalar<T>(this IDbConnection db, string sql, object anonType = null)
        {
            var args = anonType == null
                ? null
                : anonType.GetType().GetProperties().Select(p => new KeyValuePair<string, object>(db.GetDialectProvider().ParamString + p.Name, p.GetValue(anonType, null)));
            object value;
            using (var cmd = db.CreateCommand(sql, args))
                value = cmd.ExecuteScalar();
            if (value == null || value is DBNull) return default(T);
            var target = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
            return (T)Convert.ChangeType(value, target);
        }

        /// <summary>The rows of the caller's SQL as a map from their first column to their second (a later row with the
        /// same key replaces an earlier one).</summary>
        public static Dictionary<K, V> Dictionary<K, V>(this IDbConnection db, string sql, object anonType = null)
        {
            var args = anonType == null
                ? null
                : anonType.GetType().GetProperties().Select(p => new KeyValuePair<string, object>(db.GetDialectProvider().ParamString + p.Name, p.GetValue(anonType, null)));
            var map = new Dictionary<K, V>();
            using (var cmd = db.CreateCommand(sql, args))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    var key = (K)Convert.ChangeType(reader.GetValue(0), Nullable.GetUnderlyingType(typeof(K)) ?? typeof(K));
                    map[key] = reader.IsDBNull(1) ? default(V) : (V)Convert.ChangeType(reader.GetValue(1), Nullable.GetUnderlyingType(typeof(V)) ?? typeof(V));
                }
            return map;
        }

        /// <summary>The rows of the caller's SQL grouped by their first column: each key with the values of the
        /// second column.</summary>
        public static Dictionary<K, List<V>> Lookup<K, V>(this IDbConnection db, string sql, object anonType = null)
        {
            var args = anonType == null
                ? null
                : anonType.GetType().GetProperties().Select(p => new KeyValuePair<string, object>(db.GetDialectProvider().ParamString + p.Name, p.GetValue(anonType, null)));
            var map = new Dictionary<K, List<V>>();
            using (var cmd = db.CreateCommand(sql, args))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read())
                {
                    var key = (K)Convert.ChangeType(reader.GetValue(0), typeof(K));
                    if (!map.TryGetValue(key, out var values)) map[key] = values = new List<V>();
                    values.Add(reader.IsDBNull(1) ? default(V) : (V)Convert.ChangeType(reader.GetValue(1), Nullable.GetUnderlyingType(typeof(V)) ?? typeof(V)));
                }
            return map;
        }

        /// <summary>A query on T's table to narrow (Where, And, SelectDistinct) and run with SqlList.</summary>
        public static SqlExpression<T> CreateExpression<T>(this IDbConnection db) => db.GetDialectProvider().ExpressionVisitor<T>();
    }

    public static partial class OrmLiteWriteApi
    {
        /// <summary>Inserts each row, in order.</summary>
        public static void Insert<T>(this IDbConnection db, params T[] objs)
        {
            foreach (var obj in objs) db.Insert(obj);
        }

        /// <summary>Saves each row (insert or update by key); the number inserted.</summary>
        public static int Save<T>(this IDbConnection db, params T[] objs) => objs.Count(obj => db.Save(obj));

        /// <summary>Begins a transaction that the connection's later commands take part in, until it ends.</summary>
        public static IDbTransaction OpenTransaction(this IDbConnection db)
        {
            if (!(db is OrmLiteConnection conn)) return db.BeginTransaction();
            return conn.Transaction = new OrmLiteTransaction(conn, conn.DbConnection.BeginTransaction());
        }
    }

    public static partial class OrmLiteSchemaApi
    {
        /// <summary>Whether a table of that name exists.</summary>
        public static bool TableExists(this IDbConnection db, string tableName)
        {
            using (var cmd = db.CreateCommand())
                return db.GetDialectProvider().DoesTableExist(cmd, tableName);
        }

        /// <summary>Creates T's table; with overwrite, drops it first when it exists.</summary>
        public static void CreateTable<T>(this IDbConnection db, bool overwrite = false)
        {
            var dialect = db.GetDialectProvider();
            if (overwrite && db.TableExists<T>())
                db.ExecuteSql("DROP TABLE " + dialect.GetQuotedTableName(ModelDefinition<T>.Definition));
            db.ExecuteSql(dialect.ToCreateTableStatement(typeof(T)));
        }
    }

    /// <summary>A transaction of an OrmLiteConnection; once it ends the connection's commands run without one.</summary>
    public class OrmLiteTransaction : IDbTransaction
    {
        private readonly OrmLiteConnection _conn;
        private readonly IDbTransaction _tr;

        public OrmLiteTransaction(OrmLiteConnection conn, IDbTransaction tr)
        {
            _conn = conn;
            _tr = tr;
        }

        public IDbTransaction DbTransaction => _tr;
        public IDbConnection Connection => _conn;
        public IsolationLevel IsolationLevel => _tr.IsolationLevel;
        public void Commit() { _tr.Commit(); End(); }
        public void Rollback() { _tr.Rollback(); End(); }
        public void Dispose() { _tr.Dispose(); End(); }

        private void End()
        {
            if (_conn.Transaction == this) _conn.Transaction = null;
        }
    }
}
