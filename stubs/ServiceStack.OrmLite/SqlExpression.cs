// Stand-in for ServiceStack.OrmLite's SqlExpression<T>: turns the callers' predicate on a model (columns equal to
// values, joined by AND/OR) into a WHERE clause whose values travel as parameters.
using System;
using System.Collections.Generic;
using System.Linq;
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
            WhereExpression = Visit(predicate.Body);
            return this;
        }

        /// <summary>The WHERE clause, empty when no predicate was given.</summary>
        public string ToWhereSql() => WhereExpression == null ? "" : " WHERE " + WhereExpression;

        /// <summary>The SELECT of every column of the rows that match; its values are in Params.</summary>
        public string ToSelectStatement() =>
            "SELECT " + string.Join(", ", ModelDef.FieldDefinitions.Select(f => DialectProvider.GetQuotedColumnName(f.FieldName)))
            + " FROM " + DialectProvider.GetQuotedTableName(ModelDef) + ToWhereSql();

        /// <summary>A column compared for equality with a value (row =&gt; row.Column == value), and AND/OR of those.</summary>
        private string Visit(Expression e)
        {
            if (e.NodeType == ExpressionType.Equal || e.NodeType == ExpressionType.AndAlso || e.NodeType == ExpressionType.OrElse)
            {
                var b = (BinaryExpression)e;
                var op = e.NodeType == ExpressionType.Equal ? " = " : e.NodeType == ExpressionType.AndAlso ? " AND " : " OR ";
                return "(" + Visit(b.Left) + op + Visit(b.Right) + ")";
            }
            if (!UsesRow(e))
                return AddParam(Evaluate(e));
            if (e is MemberExpression member && member.Expression == _row)
            {
                var field = ModelDef.GetFieldDefinition(member.Member.Name)
                            ?? throw new NotSupportedException(member.Member.Name + " is no column of " + ModelDef.Name);
                return DialectProvider.GetQuotedColumnName(field.FieldName);
            }
            throw new NotSupportedException("Expression not supported: " + e);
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
