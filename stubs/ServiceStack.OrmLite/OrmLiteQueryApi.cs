// Stand-in for ServiceStack.OrmLite's reads by predicate and by id, counts, scalar reads and deletes
// by id (the OrmLite 3 names SelectParam/GetByIds/GetByIdParam/GetScalar/DeleteByIdParam/DeleteByIds that the
// data-access layer and its callers use). Predicates are comparisons of a model's columns joined by And/Or/Not (also VB's
// string comparisons, nullable columns, Boolean columns and list.Contains(column)); every value is a parameter.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    /// <summary>Turns a predicate on a model into a WHERE condition with parameters.</summary>
    internal class PredicateSql
    {
        private readonly IOrmLiteDialectProvider _dialect;
        private readonly ModelDefinition _modelDef;
        private readonly ParameterExpression _row;
        public List<KeyValuePair<string, object>> Params { get; }

        public PredicateSql(IOrmLiteDialectProvider dialect, ModelDefinition modelDef, LambdaExpression lambda,
            List<KeyValuePair<string, object>> parameters = null)
        {
            _dialect = dialect;
            _modelDef = modelDef;
            _row = lambda.Parameters[0];
            Params = parameters ?? new List<KeyValuePair<string, object>>();
        }

        public static string Where<T>(IOrmLiteDialectProvider dialect, Expression<Func<T, bool>> predicate, List<KeyValuePair<string, object>> parameters) =>
            predicate == null ? "" : " WHERE " + new PredicateSql(dialect, ModelDefinition<T>.Definition, predicate, parameters).Condition(predicate.Body);

        public string Condition(Expression e)
        {
            e = Strip(e);
            switch (e.NodeType)
            {
                case ExpressionType.AndAlso:
                case ExpressionType.And:
                    return "(" + Condition(((BinaryExpression)e).Left) + " AND " + Condition(((BinaryExpression)e).Right) + ")";
                case ExpressionType.OrElse:
                case ExpressionType.Or:
                    return "(" + Condition(((BinaryExpression)e).Left) + " OR " + Condition(((BinaryExpression)e).Right) + ")";
                case ExpressionType.Not:
                case ExpressionType.IsFalse:
                    return "NOT " + Condition(((UnaryExpression)e).Operand);
                case ExpressionType.IsTrue:
                    return Condition(((UnaryExpression)e).Operand);
                case ExpressionType.Coalesce:
                    return Condition(((BinaryExpression)e).Left);
                case ExpressionType.Equal:
                case ExpressionType.NotEqual:
                case ExpressionType.LessThan:
                case ExpressionType.LessThanOrEqual:
                case ExpressionType.GreaterThan:
                case ExpressionType.GreaterThanOrEqual:
                    return Compare((BinaryExpression)e);
            }
            if (!UsesRow(e))
                return Equals(Evaluate(e), true) ? "(1=1)" : "(1=0)";
            if (e is MethodCallExpression call)
                return Call(call);
            // A Boolean column on its own.
            return "(" + Column(e) + " = " + AddParam(true) + ")";
        }

        private string Compare(BinaryExpression b)
        {
            Expression left = Strip(b.Left), right = Strip(b.Right);
            var op = b.NodeType;
            // VB compares strings through Operators.CompareString(a, b, textCompare) op 0.
            if (left is MethodCallExpression cs && cs.Method.Name == "CompareString" && cs.Arguments.Count >= 2)
            {
                left = Strip(cs.Arguments[0]);
                right = Strip(cs.Arguments[1]);
            }
            if (!UsesRow(left) && UsesRow(right))
            {
                var t = left; left = right; right = t;
                op = op == ExpressionType.LessThan ? ExpressionType.GreaterThan
                    : op == ExpressionType.GreaterThan ? ExpressionType.LessThan
                    : op == ExpressionType.LessThanOrEqual ? ExpressionType.GreaterThanOrEqual
                    : op == ExpressionType.GreaterThanOrEqual ? ExpressionType.LessThanOrEqual : op;
            }
            var lhs = Column(left);
            if (!UsesRow(right))
            {
                var value = Evaluate(right);
                if (value == null && op == ExpressionType.Equal) return "(" + lhs + " IS NULL)";
                if (value == null && op == ExpressionType.NotEqual) return "(" + lhs + " IS NOT NULL)";
                return "(" + lhs + " " + Operator(op) + " " + AddParam(value) + ")";
            }
            return "(" + lhs + " " + Operator(op) + " " + Column(right) + ")";
        }

        private string Call(MethodCallExpression call)
        {
            // list.Contains(x.Column) and Enumerable.Contains(list, x.Column): IN (...)
            if (call.Method.Name == "Contains")
            {
                Expression list = call.Object, item = call.Arguments[0];
                if (call.Object == null) { list = call.Arguments[0]; item = call.Arguments[1]; }
                if (list != null && !UsesRow(list) && UsesRow(item))
                {
                    var values = ((IEnumerable)Evaluate(list))?.Cast<object>().ToList() ?? new List<object>();
                    if (values.Count == 0) return "(1=0)";
                    return "(" + Column(item) + " IN (" + string.Join(",", values.Select(AddParam)) + "))";
                }
                if (list != null && UsesRow(list) && list.Type == typeof(string))
                    return "(" + Column(list) + " LIKE " + AddParam("%" + Evaluate(item) + "%") + ")";
            }
            if (call.Object != null && call.Object.Type == typeof(string) && UsesRow(call.Object))
            {
                if (call.Method.Name == "StartsWith") return "(" + Column(call.Object) + " LIKE " + AddParam(Evaluate(call.Arguments[0]) + "%") + ")";
                if (call.Method.Name == "EndsWith") return "(" + Column(call.Object) + " LIKE " + AddParam("%" + Evaluate(call.Arguments[0])) + ")";
            }
            // Any other method call throws here, unlike OrmLite's expression visitor, which also
            // translates string methods such as ToUpper, ToLower, Trim and Substring.
            throw new NotSupportedException("Expression not supported: " + call);
        }

        private static string Operator(ExpressionType op)
        {
            switch (op)
            {
                case ExpressionType.Equal: return "=";
                case ExpressionType.NotEqual: return "<>";
                case ExpressionType.LessThan: return "<";
                case ExpressionType.LessThanOrEqual: return "<=";
                case ExpressionType.GreaterThan: return ">";
                default: return ">=";
            }
        }

        /// <summary>A model's column, also through .Value of a nullable column.</summary>
        public string Column(Expression e)
        {
            e = Strip(e);
            if (e is MemberExpression m && m.Member.Name == "Value" && m.Expression != null && Nullable.GetUnderlyingType(m.Expression.Type) != null)
                e = Strip(m.Expression);
            if (e is MemberExpression member && Strip(member.Expression) == _row)
            {
                var field = _modelDef.GetFieldDefinition(member.Member.Name)
                            ?? throw new NotSupportedException(member.Member.Name + " is no column of " + _modelDef.Name);
                return _dialect.GetQuotedColumnName(field.FieldName);
            }
            throw new NotSupportedException("Expression not supported: " + e);
        }

        private static Expression Strip(Expression e)
        {
            while (e != null && (e.NodeType == ExpressionType.Convert || e.NodeType == ExpressionType.ConvertChecked || e.NodeType == ExpressionType.Quote))
                e = ((UnaryExpression)e).Operand;
            return e;
        }

        public string AddParam(object value)
        {
            var name = _dialect.ParamString + "p" + Params.Count;
            Params.Add(new KeyValuePair<string, object>(name, value));
            return name;
        }

        private static object Evaluate(Expression e) =>
            e is ConstantExpression c ? c.Value : Expression.Lambda(e).Compile().DynamicInvoke();

        private bool UsesRow(Expression e)
        {
            var finder = new RowFinder(_row);
            finder.Visit(e);
            return finder.Found;
        }

        private class RowFinder : ExpressionVisitor
        {
            private readonly ParameterExpression _p;
            public bool Found;
            public RowFinder(ParameterExpression p) { _p = p; }
            protected override Expression VisitParameter(ParameterExpression node)
            {
                if (node == _p) Found = true;
                return node;
            }
        }
    }

    public static partial class OrmLiteReadApi
    {
        internal static string SelectFrom(IOrmLiteDialectProvider dialect, ModelDefinition modelDef) =>
            "SELECT " + string.Join(", ", modelDef.FieldDefinitions.Select(f => dialect.GetQuotedColumnName(f.FieldName)))
            + " FROM " + dialect.GetQuotedTableName(modelDef);

        internal static List<T> Query<T>(IDbConnection db, string sql, IEnumerable<KeyValuePair<string, object>> args) where T : new()
        {
            var list = new List<T>();
            using (var cmd = db.CreateCommand(sql, args))
            using (var reader = cmd.ExecuteReader())
                while (reader.Read()) list.Add(ModelDefinition<T>.Definition.Populate<T>(reader));
            return list;
        }

        private static string ById(IOrmLiteDialectProvider dialect, ModelDefinition modelDef, List<object> ids, List<KeyValuePair<string, object>> args)
        {
            foreach (var id in ids) args.Add(new KeyValuePair<string, object>(dialect.ParamString + "id" + args.Count, id));
            return " WHERE " + dialect.GetQuotedColumnName(modelDef.PrimaryKey.FieldName) + " IN (" + string.Join(",", args.Select(a => a.Key)) + ")";
        }

        /// <summary>The rows whose primary key is one of idValues (none for an empty list).</summary>
        public static List<T> GetByIds<T>(this IDbConnection db, IEnumerable idValues) where T : new()
        {
            var ids = idValues?.Cast<object>().ToList() ?? new List<object>();
            if (ids.Count == 0) return new List<T>();
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var args = new List<KeyValuePair<string, object>>();
            return Query<T>(db, SelectFrom(dialect, modelDef) + ById(dialect, modelDef, ids, args), args);
        }

        /// <summary>The row with that primary key, or null when there is none.</summary>
        public static T GetByIdParam<T>(this IDbConnection db, object idValue) where T : new() =>
            db.GetByIds<T>(new[] { idValue }).FirstOrDefault();

        /// <summary>Deletes the rows whose primary key is one of idValues; the number deleted.</summary>
        public static int DeleteByIds<T>(this IDbConnection db, IEnumerable idValues)
        {
            var ids = idValues?.Cast<object>().ToList() ?? new List<object>();
            if (ids.Count == 0) return 0;
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var args = new List<KeyValuePair<string, object>>();
            using (var cmd = db.CreateCommand("DELETE FROM " + dialect.GetQuotedTableName(modelDef) + ById(dialect, modelDef, ids, args), args))
                return cmd.ExecuteNonQuery();
        }

        /// <summary>Deletes the row with that primary key; the number deleted.</summary>
        public static int DeleteByIdParam<T>(this IDbConnection db, object idValue) => db.DeleteByIds<T>(new[] { idValue });

        /// <summary>The rows that match (OrmLite 3's parameterised select).</summary>
        public static List<T> SelectParam<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) where T : new()
        {
            var dialect = db.GetDialectProvider();
            var args = new List<KeyValuePair<string, object>>();
            return Query<T>(db, SelectFrom(dialect, ModelDefinition<T>.Definition) + PredicateSql.Where(dialect, predicate, args), args);
        }

        /// <summary>The number of rows that match.</summary>
        public static long Count<T>(this IDbConnection db, Expression<Func<T, bool>> predicate)
        {
            var dialect = db.GetDialectProvider();
            var args = new List<KeyValuePair<string, object>>();
            var sql = "SELECT COUNT(*) FROM " + dialect.GetQuotedTableName(ModelDefinition<T>.Definition) + PredicateSql.Where(dialect, predicate, args);
            using (var cmd = db.CreateCommand(sql, args))
                return Convert.ToInt64(cmd.ExecuteScalar());
        }

        /// <summary>True when some row matches.</summary>
        public static bool Exists<T>(this IDbConnection db, Expression<Func<T, bool>> predicate) => db.Count(predicate) > 0;

        /// <summary>The field of the first row that matches; the default when none does.</summary>
        public static TKey GetScalar<T, TKey>(this IDbConnection db, Expression<Func<T, TKey>> field, Expression<Func<T, bool>> predicate)
        {
            var dialect = db.GetDialectProvider();
            var modelDef = ModelDefinition<T>.Definition;
            var args = new List<KeyValuePair<string, object>>();
            var column = new PredicateSql(dialect, modelDef, field).Column(field.Body);
            var sql = "SELECT TOP 1 " + column + " FROM " + dialect.GetQuotedTableName(modelDef) + PredicateSql.Where(dialect, predicate, args);
            using (var cmd = db.CreateCommand(sql, args))
            {
                var v = cmd.ExecuteScalar();
                if (v == null || v is DBNull) return default(TKey);
                var target = Nullable.GetUnderlyingType(typeof(TKey)) ?? typeof(TKey);
                return (TKey)(target.IsInstanceOfType(v) ? v : Convert.ChangeType(v, target));
            }
        }
    }
}
