// Stand-in for ServiceStack.OrmLite's SqlExpression<T>: turns a LINQ predicate on a model into a WHERE clause
// whose values travel as parameters.
using System;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace ServiceStack.OrmLite
{
    public class SqlExpression<T>
    {
        public IOrmLiteDialectProvider DialectProvider { get; }
        public ModelDefinition ModelDef { get; }
        public string WhereExpression { get; private set; }
        public List<KeyValuePair<string, object>> Params { get; } = new List<KeyValuePair<string, object>>();
        private ParameterExpression _row;

        public SqlExpression(IOrmLiteDialectProvider dialectProvider)
        {
            DialectProvider = dialectProvider;
            ModelDef = ModelDefinition<T>.Definition;
        }

        public SqlExpression<T> Where(Expression<Func<T, bool>> predicate)
        {
            _row = predicate.Parameters[0];
            var sql = Visit(predicate.Body);
            WhereExpression = WhereExpression == null ? sql : "(" + WhereExpression + " AND " + sql + ")";
            return this;
        }

        /// <summary>" WHERE ..." or an empty string.</summary>
        public string ToWhereSql() => WhereExpression == null ? "" : " WHERE " + WhereExpression;

        private string Visit(Expression e)
        {
            switch (e.NodeType)
            {
                case ExpressionType.AndAlso:
                case ExpressionType.OrElse:
                    var b = (BinaryExpression)e;
                    return "(" + Visit(b.Left) + (e.NodeType == ExpressionType.AndAlso ? " AND " : " OR ") + Visit(b.Right) + ")";
                case ExpressionType.Equal:
                case ExpressionType.NotEqual:
                case ExpressionType.LessThan:
                case ExpressionType.LessThanOrEqual:
                case ExpressionType.GreaterThan:
                case ExpressionType.GreaterThanOrEqual:
                    return VisitComparison((BinaryExpression)e);
                case ExpressionType.Not:
                    return "NOT (" + Visit(((UnaryExpression)e).Operand) + ")";
                case ExpressionType.Convert when UsesRow(e):
                    return Visit(((UnaryExpression)e).Operand);
                case ExpressionType.MemberAccess when UsesRow(e):
                    var member = (MemberExpression)e;
                    if (member.Expression != _row)
                        throw new NotSupportedException("Only the model's own columns can be queried: " + e);
                    var field = ModelDef.GetFieldDefinition(member.Member.Name)
                                ?? throw new NotSupportedException(member.Member.Name + " is no column of " + ModelDef.Name);
                    return DialectProvider.GetQuotedColumnName(field.Name);
            }
            if (UsesRow(e))
                throw new NotSupportedException("Expression not supported: " + e);
            return AddParam(Evaluate(e));
        }

        private string VisitComparison(BinaryExpression b)
        {
            string op;
            switch (b.NodeType)
            {
                case ExpressionType.Equal: op = "="; break;
                case ExpressionType.NotEqual: op = "<>"; break;
                case ExpressionType.LessThan: op = "<"; break;
                case ExpressionType.LessThanOrEqual: op = "<="; break;
                case ExpressionType.GreaterThan: op = ">"; break;
                default: op = ">="; break;
            }
            // A comparison with null becomes IS [NOT] NULL.
            foreach (var (side, other) in new[] { (b.Right, b.Left), (b.Left, b.Right) })
            {
                if (!UsesRow(side) && Evaluate(side) == null && (op == "=" || op == "<>"))
                    return Visit(other) + (op == "=" ? " IS NULL" : " IS NOT NULL");
            }
            return "(" + Visit(b.Left) + " " + op + " " + Visit(b.Right) + ")";
        }

        private string AddParam(object value)
        {
            var name = DialectProvider.ParamString + Params.Count;
            Params.Add(new KeyValuePair<string, object>(name, value));
            return name;
        }

        private static object Evaluate(Expression e) =>
            e is ConstantExpression c ? c.Value : Expression.Lambda(e).Compile().DynamicInvoke();

        private bool UsesRow(Expression e)
        {
            var finder = new ParameterFinder(_row);
            finder.Visit(e);
            return finder.Found;
        }

        private class ParameterFinder : ExpressionVisitor
        {
            private readonly ParameterExpression _p;
            public bool Found;
            public ParameterFinder(ParameterExpression p) { _p = p; }
            protected override Expression VisitParameter(ParameterExpression node)
            {
                if (node == _p) Found = true;
                return node;
            }
        }
    }
}
