// Stand-in for ServiceStack.OrmLite's SqlExpression<T>: turns the callers' predicate on a model (columns compared
// with values or NULL, Boolean columns, joined by AND/OR/NOT) into a WHERE clause whose values travel as
// parameters; SelectDistinct narrows the columns read.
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
            WhereExpression = VisitCondition(predicate.Body);
            return this;
        }

        /// <summary>Adds a predicate that rows must match too.</summary>
        public SqlExpression<T> And(Expression<Func<T, bool>> predicate)
        {
            var where = WhereExpression;
            Where(predicate);
            if (where != null) WhereExpression = "(" + where + " AND " + WhereExpression + ")";
            return this;
        }

        private string _select;

        /// <summary>Reads only the distinct values of the fields named (row =&gt; new { row.A, row.B }).</summary>
        public SqlExpression<T> SelectDistinct(Expression<Func<T, object>> fields)
        {
            var body = fields.Body is UnaryExpression u && u.NodeType == ExpressionType.Convert ? u.Operand : fields.Body;
            var members = body is NewExpression n ? n.Arguments.Cast<MemberExpression>() : new[] { (MemberExpression)body };
            _select = "DISTINCT " + string.Join(", ", members.Select(m => DialectProvider.GetQuotedColumnName(ModelDef.GetFieldDefinition(m.Member.Name).FieldName)));
            return this;
        }

        /// <summary>The WHERE clause, empty when no predicate was given.</summary>
        public string ToWhereSql() => WhereExpression == null ? "" : " WHERE " + WhereExpression;

        /// <summary>The SELECT of every column of the rows that match; its values are in Params.</summary>
        public string ToSelectStatement() =>
            "SELECT " + (_select ?? string.Join(", ", ModelDef.FieldDefinitions.Select(f => DialectProvider.GetQuotedColumnName(f.FieldName))))
            + " FROM " + DialectProvider.GetQuotedTableName(ModelDef) + ToWhereSql();

        private static readonly Dictionary<ExpressionType, string> Operators = new Dictionary<ExpressionType, string>
        {
            { ExpressionType.Equal, " = " }, { ExpressionType.NotEqual, " <> " }, { ExpressionType.GreaterThan, " > " },
            { ExpressionType.GreaterThanOrEqual, " >= " }, { ExpressionType.LessThan, " < " }, { ExpressionType.LessThanOrEqual, " <= " },
            { ExpressionType.AndAlso, " AND " }, { ExpressionType.OrElse, " OR " },
        };

        /// <summary>A condition: a comparison, AND/OR/NOT of conditions, or a Boolean column (true when 1).</summary>
        private string VisitCondition(Expression e)
        {
            e = Unwrap(e);
            if (e is MemberExpression && UsesRow(e) && e.Type == typeof(bool))
                return "(" + Visit(e) + " = 1)";
            if (e.NodeType == ExpressionType.Not)
                return "NOT " + VisitCondition(((UnaryExpression)e).Operand);
            return Visit(e);
        }

        /// <summary>Columns of the row compared with values (VB compares strings through CompareString(a, b) op 0;
        /// a comparison with Nothing is IS NULL / IS NOT NULL), and AND/OR of conditions.</summary>
        private string Visit(Expression e)
        {
            e = Unwrap(e);
            if (e is BinaryExpression b && Operators.TryGetValue(e.NodeType, out var op))
            {
                if (e.NodeType == ExpressionType.AndAlso || e.NodeType == ExpressionType.OrElse)
                    return "(" + VisitCondition(b.Left) + op + VisitCondition(b.Right) + ")";
                Expression left = b.Left, right = b.Right;
                if (Unwrap(left) is MethodCallExpression call && call.Method.Name == "CompareString")
                {
                    left = call.Arguments[0];
                    right = call.Arguments[1];
                }
                if (!UsesRow(right) && Evaluate(right) == null)
                    return "(" + Visit(left) + (e.NodeType == ExpressionType.Equal ? " IS NULL)" : " IS NOT NULL)");
                return "(" + Visit(left) + op + Visit(right) + ")";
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

        private Expression Unwrap(Expression e) =>
            (e.NodeType == ExpressionType.Convert || e.NodeType == ExpressionType.ConvertChecked) && UsesRow(e) ? Unwrap(((UnaryExpression)e).Operand) : e;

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
