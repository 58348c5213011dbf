// Stand-in for ServiceStack.OrmLite's OrmLiteReadExpressionsApi: reads rows picked by a predicate.
using System;
using System.Data;
using System.Linq;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    public static partial class OrmLiteReadExpressionsApi
    {
        internal static string ToSelectStatement<T>(IOrmLiteDialectProvider dialect, SqlExpression<T> q)
        {
            var columns = q.ModelDef.FieldDefinitions.Select(f => dialect.GetQuotedColumnName(f.Name));
            return "SELECT " + string.Join(", ", columns) + " FROM " + dialect.GetQuotedTableName(q.ModelDef) + q.ToWhereSql();
        }

        /// <summary>The first row that matches, or null.</summary>
        public static T FirstOrDefault<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) where T : class, new()
        {
            var dialect = db.GetDialectProvider();
            var q = new SqlExpression<T>(dialect).Where(predicate);
            using (var cmd = db.CreateCommand(ToSelectStatement(dialect, q), q.Params))
            using (var reader = cmd.ExecuteReader())
                return reader.Read() ? q.ModelDef.Populate<T>(reader) : null;
        }
    }
}
