// Stand-in for SubSonic 2.x's query builder: SqlQuery with Select, Update and Delete, its Constraint
// (Where/And/Or column conditions), joins, Aggregate and ordering. Builds T-SQL with every value as a parameter
// and runs it through the query's provider.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using SubSonic.Utilities;

namespace SubSonic
{
    public enum Comparison
    {
        Equals, NotEquals, Like, NotLike, GreaterThan, GreaterOrEquals, LessThan, LessOrEquals, Is, IsNot, In, NotIn, BetweenAnd,
    }

    public enum QueryType { Select, Update }

    public enum AggregateFunction { Count, Sum, Avg, Min, Max, Var, GroupBy }

    internal enum ConstraintType { Where, And, Or }

    /// <summary>SQL for one column condition; shared by the queries and the collections.</summary>
    internal static class Conditions
    {
        public static bool IsList(object value) => value is IEnumerable && !(value is string) && !(value is byte[]);

        public static IEnumerable<object> Flatten(IEnumerable<object> values)
        {
            foreach (var v in values ?? Enumerable.Empty<object>())
                if (IsList(v))
                    foreach (var x in Flatten(((IEnumerable)v).Cast<object>())) yield return x;
                else
                    yield return v;
        }

        public static string Build(QueryCommand cmd, string column, Comparison comp, object value, object endValue = null)
        {
            if (value is DBNull) value = null;
            switch (comp)
            {
                case Comparison.Equals: return value == null ? column + " IS NULL" : column + " = " + cmd.AddParameter(value, null);
                case Comparison.NotEquals: return value == null ? column + " IS NOT NULL" : column + " <> " + cmd.AddParameter(value, null);
                case Comparison.Is: return column + " IS NULL";
                case Comparison.IsNot: return column + " IS NOT NULL";
                case Comparison.Like: return column + " LIKE " + cmd.AddParameter(value, null);
                case Comparison.NotLike: return column + " NOT LIKE " + cmd.AddParameter(value, null);
                case Comparison.GreaterThan: return column + " > " + cmd.AddParameter(value, null);
                case Comparison.GreaterOrEquals: return column + " >= " + cmd.AddParameter(value, null);
                case Comparison.LessThan: return column + " < " + cmd.AddParameter(value, null);
                case Comparison.LessOrEquals: return column + " <= " + cmd.AddParameter(value, null);
                case Comparison.BetweenAnd: return column + " BETWEEN " + cmd.AddParameter(value, null) + " AND " + cmd.AddParameter(endValue, null);
                case Comparison.In:
                case Comparison.NotIn:
                    var not = comp == Comparison.NotIn ? " NOT" : "";
                    if (value is SqlQuery sub) return column + not + " IN (" + sub.BuildSql(cmd) + ")";
                    var items = Flatten(new[] { value }).ToList();
                    if (items.Count == 0) return comp == Comparison.In ? "1 = 0" : "1 = 1";
                    return column + not + " IN (" + string.Join(", ", items.Select(v => cmd.AddParameter(v, null))) + ")";
                default: throw new NotSupportedException("Comparison " + comp + " is not supported here.");
            }
        }
    }

    /// <summary>Maps rows to typed items: a record loads its columns, other classes take the columns of their property names.</summary>
    internal static class Mapping
    {
        public static List<T> ToTypedList<T>(IDataReader rdr) where T : new()
        {
            var list = new List<T>();
            using (rdr)
            {
                var type = typeof(T);
                bool scalar = type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime) || type == typeof(Guid)
                    || Nullable.GetUnderlyingType(type) != null;
                var load = type.GetMethod("Load", new[] { typeof(IDataReader) });
                var isRecord = load != null && IsRecord(type);
                while (rdr.Read())
                {
                    if (scalar) { list.Add((T)Utility.ChangeType(rdr[0], type)); continue; }
                    var item = new T();
                    if (isRecord) load.Invoke(item, new object[] { rdr });
                    else
                        for (int i = 0; i < rdr.FieldCount; i++)
                        {
                            var name = rdr.GetName(i);
                            var prop = type.GetProperty(name, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                            if (prop != null && prop.CanWrite) { prop.SetValue(item, Utility.ChangeType(rdr[i], prop.PropertyType), null); continue; }
                            var field = type.GetField(name, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);
                            if (field != null) field.SetValue(item, Utility.ChangeType(rdr[i], field.FieldType));
                        }
                    list.Add(item);
                }
            }
            return list;
        }

        private static bool IsRecord(Type t)
        {
            for (; t != null; t = t.BaseType)
                if (t.IsGenericType && t.GetGenericTypeDefinition() == typeof(RecordBase<>)) return true;
            return false;
        }
    }

    public class Aggregate
    {
        public Aggregate(string columnName, string alias, AggregateFunction aggregateType)
        {
            ColumnName = columnName;
            AggregateType = aggregateType;
            Alias = alias ?? (aggregateType == AggregateFunction.GroupBy ? columnName : aggregateType + "Of" + columnName);
        }

        public Aggregate(string columnName, AggregateFunction aggregateType) : this(columnName, null, aggregateType) { }

        public Aggregate(TableSchema.TableColumn column, AggregateFunction aggregateType) : this(column, null, aggregateType) { }

        public Aggregate(TableSchema.TableColumn column, string alias, AggregateFunction aggregateType) : this(column.ColumnName, alias, aggregateType)
        {
            Column = column;
        }

        internal string ColumnName { get; }
        internal string Alias { get; }
        internal AggregateFunction AggregateType { get; }
        internal TableSchema.TableColumn Column { get; }

        public static Aggregate Count(string columnName) => new Aggregate(columnName, null, AggregateFunction.Count);
        public static Aggregate Sum(TableSchema.TableColumn column, string alias) => new Aggregate(column, alias, AggregateFunction.Sum);
        public static Aggregate Max(string columnName, string alias) => new Aggregate(columnName, alias, AggregateFunction.Max);
        public static Aggregate Max(TableSchema.TableColumn column, string alias) => new Aggregate(column, alias, AggregateFunction.Max);
        public static Aggregate Min(TableSchema.TableColumn column, string alias) => new Aggregate(column, alias, AggregateFunction.Min);
        public static Aggregate GroupBy(string columnName, string alias) => new Aggregate(columnName, alias, AggregateFunction.GroupBy);
        public static Aggregate GroupBy(TableSchema.TableColumn column) => new Aggregate(column, AggregateFunction.GroupBy);
        public static Aggregate GroupBy(TableSchema.TableColumn column, string alias) => new Aggregate(column, alias, AggregateFunction.GroupBy);

        internal string Sql(SqlQuery q)
        {
            var col = Column != null ? Column.QualifiedName : q.Resolve(ColumnName);
            var fn = AggregateType.ToString().ToUpperInvariant();
            return (AggregateType == AggregateFunction.GroupBy ? col : fn + "(" + col + ")") + " AS [" + Alias + "]";
        }

        internal string GroupSql(SqlQuery q) => Column != null ? Column.QualifiedName : q.Resolve(ColumnName);
    }

    /// <summary>One condition of a SqlQuery; its comparison methods add it and give the query back.</summary>
    public class Constraint
    {
        private readonly SqlQuery query;

        internal Constraint(ConstraintType condition, string columnName, SqlQuery query)
        {
            Condition = condition;
            ColumnName = columnName;
            this.query = query;
        }

        internal ConstraintType Condition { get; }
        internal string ColumnName { get; }
        internal TableSchema.TableColumn Column { get; set; }
        internal Comparison Comparison { get; private set; }
        internal object ParameterValue { get; private set; }
        internal object EndValue { get; private set; }
        internal bool OpensExpression { get; set; }
        internal bool ClosesExpression { get; set; }

        private SqlQuery Add(Comparison comp, object value, object end = null)
        {
            Comparison = comp;
            ParameterValue = value;
            EndValue = end;
            query.Constraints.Add(this);
            return query;
        }

        public SqlQuery IsEqualTo(object value) => Add(Comparison.Equals, value);
        public SqlQuery IsNotEqualTo(object value) => Add(Comparison.NotEquals, value);
        public SqlQuery IsGreaterThan(object value) => Add(Comparison.GreaterThan, value);
        public SqlQuery IsGreaterThanOrEqualTo(object value) => Add(Comparison.GreaterOrEquals, value);
        public SqlQuery IsLessThan(object value) => Add(Comparison.LessThan, value);
        public SqlQuery IsLessThanOrEqualTo(object value) => Add(Comparison.LessOrEquals, value);
        public SqlQuery Like(object value) => Add(Comparison.Like, value);
        public SqlQuery NotLike(object value) => Add(Comparison.NotLike, value);
        public SqlQuery IsNull() => Add(Comparison.Is, null);
        public SqlQuery IsNotNull() => Add(Comparison.IsNot, null);
        public SqlQuery IsBetweenAnd(object startValue, object endValue) => Add(Comparison.BetweenAnd, startValue, endValue);
        public SqlQuery In(SqlQuery subQuery) => Add(Comparison.In, subQuery);
        public SqlQuery In(params object[] values) => Add(Comparison.In, values);
        public SqlQuery NotIn(SqlQuery subQuery) => Add(Comparison.NotIn, subQuery);
        public SqlQuery NotIn(params object[] values) => Add(Comparison.NotIn, values);

        internal string Sql(QueryCommand cmd)
        {
            var col = Column != null ? Column.QualifiedName : query.Resolve(ColumnName);
            return Conditions.Build(cmd, col, Comparison, ParameterValue, EndValue);
        }
    }

    internal enum JoinType { Inner, LeftOuter }

    internal class Join
    {
        public JoinType Type { get; set; }
        public TableSchema.Table Table { get; set; }
        public string OnSql { get; set; }
    }

    public class SqlQuery
    {
        internal DataProvider Provider;
        internal readonly List<TableSchema.Table> FromTables = new List<TableSchema.Table>();
        internal readonly List<Join> Joins = new List<Join>();
        internal readonly List<object> SelectColumns = new List<object>();
        internal readonly List<Constraint> Constraints = new List<Constraint>();
        internal readonly List<string> OrderBys = new List<string>();
        internal bool IsDistinct;
        internal int PageIndex, PageSize;

        public SqlQuery() { }

        protected SqlQuery(DataProvider provider) { Provider = provider; }

        /// <summary>A new query on the provider of the given one (callers start a query from DB.Select).</summary>
        public SqlQuery(SqlQuery query) { Provider = query?.Provider; }

        internal DataProvider ProviderOrDefault => Provider ?? FromTables.Select(t => t.Provider).FirstOrDefault(p => p != null) ?? DataService.Provider;

        // FROM

        public SqlQuery From(TableSchema.Table table)
        {
            FromTables.Add(table);
            if (Provider == null) Provider = table.Provider;
            return this;
        }

        public SqlQuery From<T>() where T : RecordBase<T>, new() => From(RecordBase<T>.GetSchema());

        /// <summary>The table by name (as Tables.X gives it): the schema its record registered, else the bare
        /// table on the query's provider.</summary>
        public SqlQuery From(string tableName)
        {
            var provider = Provider ?? DataService.Providers.Find(tableName) ?? DataService.Provider;
            return From(provider.GetTableSchema(tableName) ?? new TableSchema.Table(tableName, TableType.Table, provider));
        }

        // JOIN: the first column's table is joined on first = second (unless it is already in the query).

        private SqlQuery AddJoin(JoinType type, TableSchema.TableColumn first, TableSchema.TableColumn second)
        {
            var inQuery = FromTables.Concat(Joins.Select(j => j.Table)).Any(t => ReferenceEquals(t, first.Table));
            var table = inQuery && !FromTables.Concat(Joins.Select(j => j.Table)).Any(t => ReferenceEquals(t, second.Table)) ? second.Table : first.Table;
            Joins.Add(new Join { Type = type, Table = table, OnSql = first.QualifiedName + " = " + second.QualifiedName });
            return this;
        }

        public SqlQuery InnerJoin(TableSchema.TableColumn fromColumn, TableSchema.TableColumn toColumn) => AddJoin(JoinType.Inner, fromColumn, toColumn);
        public SqlQuery LeftOuterJoin(TableSchema.TableColumn fromColumn, TableSchema.TableColumn toColumn) => AddJoin(JoinType.LeftOuter, fromColumn, toColumn);

        // WHERE

        private Constraint Open(ConstraintType type, string columnName, TableSchema.TableColumn column, bool expression) =>
            new Constraint(type, columnName, this) { Column = column, OpensExpression = expression };

        public Constraint Where(string columnName) => Open(ConstraintType.Where, columnName, null, false);
        public Constraint Where(TableSchema.TableColumn column) => Open(ConstraintType.Where, column.ColumnName, column, false);
        public Constraint And(string columnName) => Open(ConstraintType.And, columnName, null, false);
        public Constraint And(TableSchema.TableColumn column) => Open(ConstraintType.And, column.ColumnName, column, false);
        public Constraint Or(string columnName) => Open(ConstraintType.Or, columnName, null, false);
        public Constraint Or(TableSchema.TableColumn column) => Open(ConstraintType.Or, column.ColumnName, column, false);
        public Constraint AndExpression(string columnName) => Open(ConstraintType.And, columnName, null, true);

        public SqlQuery CloseExpression()
        {
            Constraints.Add(new Constraint(ConstraintType.And, null, this) { ClosesExpression = true });
            return this;
        }

        // SELECT options

        public SqlQuery Distinct()
        {
            IsDistinct = true;
            return this;
        }

        public SqlQuery Paged(int currentPage, int pageSize)
        {
            PageIndex = currentPage;
            PageSize = pageSize;
            return this;
        }

        public SqlQuery OrderAsc(params string[] columns)
        {
            OrderBys.AddRange(columns.Select(c => "\u0001" + c + "\u0002ASC"));
            return this;
        }

        public SqlQuery OrderDesc(params string[] columns)
        {
            OrderBys.AddRange(columns.Select(c => "\u0001" + c + "\u0002DESC"));
            return this;
        }

        /// <summary>Lets a VB query expression take a query as its source (From q In DB.Select(...)...): q is the query itself.</summary>
        public TResult Select<TResult>(Func<SqlQuery, TResult> selector) => selector(this);

        // SQL

        /// <summary>
        /// A column name given as text is qualified with the first of the query's tables (FROM, then joins) that has it;
        /// text after a space is kept as its alias. Text that names no known column goes into the SQL as it is.
        /// </summary>
        internal string Resolve(string columnName)
        {
            if (string.IsNullOrEmpty(columnName)) return columnName;
            var trimmed = columnName.Trim();
            if (trimmed.StartsWith("DISTINCT ", StringComparison.OrdinalIgnoreCase)) return "DISTINCT " + Resolve(trimmed.Substring(9));
            var space = trimmed.IndexOf(' ');
            var head = space < 0 ? trimmed : trimmed.Substring(0, space);
            var rest = space < 0 ? "" : trimmed.Substring(space);
            foreach (var t in FromTables.Concat(Joins.Select(j => j.Table)))
            {
                var col = t.Columns.FirstOrDefault(c => string.Equals(c.ColumnName, head, StringComparison.OrdinalIgnoreCase));
                if (col != null) return col.QualifiedName + rest;
            }
            return columnName;
        }

        private string OrderSql(string order)
        {
            if (order[0] != '\u0001') return order;
            var parts = order.Substring(1).Split('\u0002');
            return Resolve(parts[0]) + " " + parts[1];
        }

        internal string WhereSql(QueryCommand cmd)
        {
            if (Constraints.Count == 0) return "";
            var sb = new StringBuilder();
            bool first = true;
            foreach (var c in Constraints)
            {
                if (c.ClosesExpression) { sb.Append(")"); continue; }
                sb.Append(first ? " WHERE " : c.Condition == ConstraintType.Or ? " OR " : " AND ");
                if (c.OpensExpression) sb.Append("(");
                sb.Append(c.Sql(cmd));
                first = false;
            }
            return sb.ToString();
        }

        internal string FromSql()
        {
            if (FromTables.Count == 0) throw new InvalidOperationException("The query has no From table.");
            var sb = new StringBuilder(" FROM " + string.Join(", ", FromTables.Select(t => t.QualifiedName)));
            foreach (var j in Joins)
            {
                sb.Append((j.Type == JoinType.Inner ? " INNER JOIN " : " LEFT OUTER JOIN ") + j.Table.QualifiedName + " ON " + j.OnSql);
            }
            return sb.ToString();
        }

        /// <summary>The statement's SQL, adding its values to cmd as parameters.</summary>
        internal virtual string BuildSql(QueryCommand cmd)
        {
            var cols = SelectColumns.Count == 0
                ? (Joins.Count == 0 ? "*" : FromTables[0].QualifiedName + ".*")
                : string.Join(", ", SelectColumns.Select(c => c is Aggregate a ? a.Sql(this) : c is TableSchema.TableColumn tc ? tc.QualifiedName : Resolve((string)c)));
            var groups = SelectColumns.OfType<Aggregate>().Where(a => a.AggregateType == AggregateFunction.GroupBy).Select(a => a.GroupSql(this)).ToList();
            var where = WhereSql(cmd);
            var group = groups.Count > 0 ? " GROUP BY " + string.Join(", ", groups) : "";
            var order = OrderBys.Count > 0 ? " ORDER BY " + string.Join(", ", OrderBys.Select(OrderSql)) : "";
            var head = "SELECT " + (IsDistinct ? "DISTINCT " : "");
            var sql = head + cols + FromSql() + where + group;
            if (PageSize > 0)
            {
                if (order == "") order = " ORDER BY (SELECT NULL)";
                // This stub always emits SQL Server paging with OFFSET and FETCH NEXT, whatever
                // the provider is, while SubSonic 2.x picks a SQL generator by provider type and
                // builds each database's own paging SQL. Here a page index below 1 counts as page
                // 1, so page 3 with a size of 20 skips (3 - 1) * 20 = 40 rows and fetches the next
                // 20.
                return sql + order + " OFFSET " + (Math.Max(PageIndex, 1) - 1) * PageSize + " ROWS FETCH NEXT " + PageSize + " ROWS ONLY";
            }
            return sql + order;
        }

        internal QueryCommand BuildCommand()
        {
            var cmd = new QueryCommand(null, ProviderOrDefault.Name);
            cmd.CommandSql = BuildSql(cmd);
            return cmd;
        }

        public string BuildSqlStatement() => BuildCommand().CommandSql;

        public override string ToString() => BuildSqlStatement();

        // Execution

        public int Execute() => ProviderOrDefault.ExecuteQuery(BuildCommand());
        public IDataReader ExecuteReader() => ProviderOrDefault.GetReader(BuildCommand());
        public DataSet ExecuteDataSet() => ProviderOrDefault.GetDataSet(BuildCommand());
        public object ExecuteScalar() => ProviderOrDefault.ExecuteScalar(BuildCommand());
        public T ExecuteScalar<T>() => (T)Utility.ChangeType(ExecuteScalar(), typeof(T));
        public List<T> ExecuteTypedList<T>() where T : new() => Mapping.ToTypedList<T>(ExecuteReader());

        public TList ExecuteAsCollection<TList>() where TList : IAbstractList, new()
        {
            var list = new TList();
            list.LoadAndCloseReader(ExecuteReader());
            return list;
        }

        /// <summary>The first row as T, or Nothing when there is none.</summary>
        public T ExecuteSingle<T>() where T : class, new() => Mapping.ToTypedList<T>(ExecuteReader()).FirstOrDefault();
    }

    public class Select : SqlQuery
    {
        /// <summary>SELECT *, on the provider of the table that From names.</summary>
        public Select() { }

        public Select(DataProvider provider) : base(provider) { }

        public Select(DataProvider provider, params string[] columns) : base(provider) { SelectColumns.AddRange(columns); }

        public Select(DataProvider provider, params TableSchema.TableColumn[] columns) : base(provider) { SelectColumns.AddRange(columns); }

        public Select(DataProvider provider, params Aggregate[] aggregates) : base(provider) { SelectColumns.AddRange(aggregates); }
    }

    public class Update : SqlQuery
    {
        internal readonly List<KeyValuePair<string, object>> Settings = new List<KeyValuePair<string, object>>();

        public Update(TableSchema.Table table) { From(table); }

        public Setting Set(string columnName) => new Setting(this, columnName);

        /// <summary>As Set: the values the callers give go in as parameters.</summary>
        public Setting SetExpression(string columnName) => new Setting(this, columnName);

        internal override string BuildSql(QueryCommand cmd)
        {
            if (Settings.Count == 0) throw new InvalidOperationException("The update sets no column.");
            var target = FromTables[0];
            var sets = string.Join(", ", Settings.Select(s => "[" + s.Key + "] = " + cmd.AddParameter(s.Value, target.GetColumn(s.Key)?.DataType)));
            return "UPDATE " + target.QualifiedName + " SET " + sets + (Joins.Count > 0 ? FromSql() : "") + WhereSql(cmd);
        }

        public class Setting
        {
            private readonly Update update;
            private readonly string columnName;

            internal Setting(Update update, string columnName)
            {
                this.update = update;
                this.columnName = columnName;
            }

            public Update EqualTo(object value)
            {
                update.Settings.Add(new KeyValuePair<string, object>(columnName, value is DBNull ? null : value));
                return update;
            }
        }
    }

    public class Delete : SqlQuery
    {
        public Delete(DataProvider provider) : base(provider) { }

        internal override string BuildSql(QueryCommand cmd)
        {
            var target = FromTables.Count > 0 ? FromTables[0] : throw new InvalidOperationException("The delete has no From table.");
            return "DELETE " + target.QualifiedName + FromSql() + WhereSql(cmd);
        }
    }
}
