using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;

namespace MilaLia.Core.Extensions.Collections
{
    /// <summary>List operations that name a property of the items (as records name their columns, e.g. "Pk_Turma").</summary>
    public static partial class Lists
    {
        /// <summary>The different values of the items' member as integers (ids), in the order they first appear; null values are left out.</summary>
        public static List<int> Distinct<T>(this IEnumerable<T> items, string member)
        {
            return items.Distinct<T, int>(member);
        }

        /// <summary>The different values of the items' member as TResult, in the order they first appear; null values and values that do not convert are left out.</summary>
        public static List<TResult> Distinct<T, TResult>(this IEnumerable<T> items, string member)
        {
            var read = Reader(typeof(T), member);
            var values = new List<TResult>();
            var seen = new HashSet<TResult>();
            foreach (var item in items)
            {
                object value;
                if (Objects.TryConvert(read(item), typeof(TResult), out value) && seen.Add((TResult)value))
                    values.Add((TResult)value);
            }
            return values;
        }

        /// <summary>The items by the integer value of their member (an id); a repeated id keeps its last item.</summary>
        public static Dictionary<int, T> ToDictionary<T>(this IEnumerable<T> items, string member)
        {
            var read = Reader(typeof(T), member);
            return items.ToDictionaryKeepLast(i => read(i).As<int>(), i => i);
        }

        /// <summary>The items of a collection that names its item type (coll.ToDictionary(Of Turma)("Pk_Turma")) by the integer value of their member; a repeated id keeps its last item.</summary>
        public static Dictionary<int, T> ToDictionary<T>(this System.Collections.IEnumerable items, string member)
        {
            return ToDictionary(items.Cast<T>(), member);
        }

        /// <summary>Like ToDictionary, but a repeated key keeps its last item instead of failing.</summary>
        public static Dictionary<TKey, TValue> ToDictionaryKeepLast<T, TKey, TValue>(this IEnumerable<T> items, Func<T, TKey> key, Func<T, TValue> value)
        {
            var dictionary = new Dictionary<TKey, TValue>();
            foreach (var item in items) dictionary[key(item)] = value(item);
            return dictionary;
        }

        /// <summary>Like ToDictionary, but a repeated key keeps its first item and the later ones are ignored.</summary>
        public static Dictionary<TKey, TValue> ToDictionaryIgnoreDuplicates<T, TKey, TValue>(this IEnumerable<T> items, Func<T, TKey> key, Func<T, TValue> value)
        {
            var dictionary = new Dictionary<TKey, TValue>();
            foreach (var item in items)
            {
                var k = key(item);
                if (!dictionary.ContainsKey(k)) dictionary.Add(k, value(item));
            }
            return dictionary;
        }

        /// <summary>A table with a column per public property of T (its value type, nullables unwrapped) and a row per item.</summary>
        public static DataTable ToDataTable<T>(this IEnumerable<T> items)
        {
            var properties = typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance).Where(p => p.CanRead && p.GetIndexParameters().Length == 0).ToList();
            var table = new DataTable(typeof(T).Name);
            foreach (var p in properties)
                table.Columns.Add(p.Name, Nullable.GetUnderlyingType(p.PropertyType) ?? p.PropertyType);
            foreach (var item in items)
                table.Rows.Add(properties.Select(p => p.GetValue(item) ?? DBNull.Value).ToArray());
            return table;
        }

        private static Func<object, object> Reader(Type type, string member)
        {
            const BindingFlags flags = BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase;
            var property = type.GetProperty(member, flags);
            if (property != null) return property.GetValue;
            var field = type.GetField(member, flags);
            if (field != null) return field.GetValue;
            throw new ArgumentException(type.Name + " has no member " + member + ".", nameof(member));
        }
    }
}
