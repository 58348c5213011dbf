// Stand-in for ServiceStack.OrmLite's SqlExpression<T>: the callers' predicate on a model becomes a WHERE clause
// (through PredicateSql, its values as parameters); SelectDistinct narrows the columns read.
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

        public SqlExpression(IOrmLiteDialectProvider dialectProvider)
        {
            DialectProvider = dialectProvider;
            ModelDef = ModelDefinition<T>.Definition;
        }

        public SqlExpression<T> Where(Expression<Func<T, bool>> predicate)
        {
            WhereExpression = new PredicateSql(DialectProvider, ModelDef, predicate, Params).Condition(predicate.Body);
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

        /// <summary>Reads only the fields named (row =&gt; row.A, or row =&gt; new { row.A, row.B }).</summary>
        public SqlExpression<T> Select(Expression<Func<T, object>> fields)
        {
            SelectDistinct(fields);
            _select = _select.Substring("DISTINCT ".Length);
            return this;
        }

        /// <summary>The WHERE clause, empty when no predicate was given.</summary>
        public string ToWhereSql() => WhereExpression == null ? "" : " WHERE " + WhereExpression;

        /// <summary>The SELECT of every column of the rows that match; its values are in Params.</summary>
        public string ToSelectStatement() =>
            "SELECT " + (_select ?? string.Join(", ", ModelDef.FieldDefinitions.Select(f => DialectProvider.GetQuotedColumnName(f.FieldName))))
            + " FROM " + DialectProvider.GetQuotedTableName(ModelDef) + ToWhereSql();
    }
}
