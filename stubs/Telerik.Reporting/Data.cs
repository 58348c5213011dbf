// Stand-in for the data side of Telerik Reporting: groupings, sortings, filters, bindings, the object
// data source, and the evaluation of the expressions they hold ("= Fields.Name", "= Func(Fields.Name)",
// "= SUM(Fields.Name)", "= IsNull(a, b)", "= IIF(c, a, b)") against a data item.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace Telerik.Reporting
{
    public enum SortDirection { Asc }
    public enum FilterOperator { Equal }

    public class Grouping
    {
        public string Expression { get; }
        public Grouping(string expression) { Expression = expression; }
    }

    public class Sorting
    {
        public string Expression { get; }
        public SortDirection Direction { get; }
        public Sorting(string expression, SortDirection direction) { Expression = expression; Direction = direction; }
    }

    public class Binding
    {
        public string PropertyPath { get; }
        public string Expression { get; }
        public Binding(string propertyPath, string expression) { PropertyPath = propertyPath; Expression = expression; }
    }

    public class Filter
    {
        public string Expression { get; }
        public FilterOperator Operator { get; }
        public string Value { get; }
        public Filter(string expression, FilterOperator op, string value) { Expression = expression; Operator = op; Value = value; }

        /// <summary>Whether the filter holds for the data item; user functions are looked up on functions.</summary>
        public bool Matches(object data, Type functions = null)
        {
            var actual = Convert.ToString(ExpressionEvaluator.Evaluate(Expression, data, functions), CultureInfo.InvariantCulture);
            return string.Equals(actual, Value, StringComparison.OrdinalIgnoreCase);
        }
    }

    public class ObjectDataSource
    {
        public string Name { get; set; }
        /// <summary>The data, or the type whose instances the report binds to.</summary>
        public object DataSource { get; set; }
    }

    public static class ExpressionEvaluator
    {
        /// <summary>
        /// Text that does not start with "=" is returned as it is. Field names are matched without
        /// regard to case, on properties of the item or columns of a DataRow. SUM runs over an
        /// enumerable item; a field of an enumerable item reads its first record. Other functions
        /// are public static methods of functions (the report's type).
        /// </summary>
        public static object Evaluate(string expression, object data, Type functions = null)
        {
            if (expression == null) return null;
            if (!expression.StartsWith("=")) return expression;
            return Eval(expression.Substring(1).Trim(), data, functions);
        }

        private static object Eval(string e, object data, Type functions)
        {
            e = e.Trim();
            if (e.Length == 0) return null;
            if (e.StartsWith("\"") && e.EndsWith("\"") && e.Length >= 2) return e.Substring(1, e.Length - 2).Replace("\"\"", "\"");
            if (double.TryParse(e, NumberStyles.Float, CultureInfo.InvariantCulture, out var number)) return number;
            if (e.StartsWith("fields.", StringComparison.OrdinalIgnoreCase)) return Field(data, e.Substring(7).Trim());

            int open = e.IndexOf('(');
            if (open <= 0 || !e.EndsWith(")")) throw new FormatException("Expression not understood: " + e);
            string name = e.Substring(0, open).Trim();
            var args = SplitArgs(e.Substring(open + 1, e.Length - open - 2));

            switch (name.ToUpperInvariant())
            {
                case "SUM":
                    decimal sum = 0;
                    foreach (var item in (data as IEnumerable ?? new[] { data }))
                    {
                        var v = Eval(args[0], item, functions);
                        if (v != null && v != DBNull.Value) sum += Convert.ToDecimal(v, CultureInfo.InvariantCulture);
                    }
                    return sum;
                case "ISNULL":
                    var first = Eval(args[0], data, functions);
                    return first == null || first == DBNull.Value ? Eval(args[1], data, functions) : first;
                case "IIF":
                    return Convert.ToBoolean(Eval(args[0], data, functions), CultureInfo.InvariantCulture)
                        ? Eval(args[1], data, functions) : Eval(args[2], data, functions);
            }

            var method = functions?.GetMethods(BindingFlags.Public | BindingFlags.Static)
                .FirstOrDefault(m => string.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase) && m.GetParameters().Length == args.Count);
            if (method == null) throw new MissingMethodException("No function " + name + " with " + args.Count + " argument(s).");
            var values = args.Select(a => Eval(a, data, functions)).ToArray();
            var parameters = method.GetParameters();
            for (int i = 0; i < values.Length; i++)
                if (values[i] != null && !parameters[i].ParameterType.IsInstanceOfType(values[i]))
                    values[i] = Convert.ChangeType(values[i], parameters[i].ParameterType, CultureInfo.InvariantCulture);
            return method.Invoke(null, values);
        }

        private static object Field(object data, string name)
        {
            // In a group or report scope (a list of records) a field reads the first record.
            if (data is IEnumerable list && !(data is string)) data = list.Cast<object>().FirstOrDefault();
            if (data == null) return null;
            if (data is DataRow row) return row.Table.Columns.Contains(name) ? row[name] : null;
            var prop = data.GetType().GetProperties()
                .FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) && p.GetIndexParameters().Length == 0);
            if (prop == null) throw new MissingMemberException(data.GetType().Name, name);
            return prop.GetValue(data, null);
        }

        private static List<string> SplitArgs(string s)
        {
            var args = new List<string>();
            int depth = 0, start = 0;
            bool quoted = false;
            for (int i = 0; i < s.Length; i++)
            {
                char c = s[i];
                if (c == '"') quoted = !quoted;
                else if (quoted) continue;
                else if (c == '(') depth++;
                else if (c == ')') depth--;
                else if (c == ',' && depth == 0) { args.Add(s.Substring(start, i - start)); start = i + 1; }
            }
            if (s.Trim().Length > 0) args.Add(s.Substring(start));
            return args;
        }
    }
}
