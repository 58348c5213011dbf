// Stand-in for ServiceStack.OrmLite's OrmLiteReadExpressionsApi: reads the rows of a table, or those a predicate picks.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteReadExpressionsApi
    {
        /// <summary>The first row that matches, or null.</summary>
        public static T FirstOrDefault<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) where T : class, new()
        {
            var q = db.GetDialectProvider().ExpressionVisitor<T>().Where(predicate);
            using (var cmd = db.CreateCommand(q.ToSelectStatement(), q.Params))
            using (var reader = cmd.ExecuteReader())
                return reader.Read() ? q.ModelDef.Populate<T>(reader) : null;
        }

        /// <summary>Every row of the table.</summary>
        public static List<T> Select<T>(this IDbConnection db) where T : new() =>
            Select(db, db.GetDialectProvider().ExpressionVisitor<T>());

        /// <summary>The rows that match.</summary>
        public static List<T> Select<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) where T : new() =>
            Select(db, db.GetDialectProvider().ExpressionVisitor<T>().Where(predicate));

        /// <summary>The rows that match (the older name of Select).</summary>
        public static List<T> Where<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) where T : new() =>
            Select(db, predicate);

        private static List<T> Select<T>(IDbConnection db, SqlExpression<T> q) where T : new()
        {
            var rows = new List<T>();
            using (var cmd = db.CreateCommand(q.ToSelectStatement(), q.Params))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read()) rows.Add(q.ModelDef.Populate<T>(reader));
            return rows;
        }
    }
}
