using System;
using System.Collections.Generic;
using System.Linq;

namespace MilaLia.Core.Extensions.Collections
{
    public static partial class Lists
    {
        /// <summary>Whether the value is one of the values given (x.IsIn(1, 2, 3)).</summary>
        public static bool IsIn<T>(this T value, params T[] values)
        {
            return values != null && values.Contains(value);
        }

        public static bool IsIn<T>(this T value, IEnumerable<T> values)
        {
            return values != null && values.Contains(value);
        }

        /// <summary>The items joined by commas ("1,2,3"), as SQL's IN (...) takes them; "" for none.</summary>
        public static string ToCsv<T>(this IEnumerable<T> items)
        {
            return items == null ? "" : string.Join(",", items);
        }

        /// <summary>The different values the selector gives for the items, in the order they first appear.</summary>
        public static IEnumerable<TResult> Distinct<T, TResult>(this IEnumerable<T> items, Func<T, TResult> selector)
        {
            return items.Select(selector).Distinct();
        }

        /// <summary>How many items satisfy the condition.</summary>
        public static int CountW<T>(this IEnumerable<T> items, Func<T, bool> condition)
        {
            return items.Count(condition);
        }

        /// <summary>The items as a new list (as the records' collections give theirs).</summary>
        public static List<T> GetList<T>(this IEnumerable<T> items)
        {
            return items.ToList();
        }

        /// <summary>Whether the list is there and has at least one item.</summary>
        public static bool HasItems<T>(this IEnumerable<T> items)
        {
            return items != null && items.Any();
        }

        /// <summary>Adds the item unless the list already holds it.</summary>
        public static void AddIfNotExists<T>(this List<T> list, T item)
        {
            if (!list.Contains(item)) list.Add(item);
        }

        /// <summary>A copy of the list and of every item in it, so that changing the copy leaves the list as it was.</summary>
        public static List<T> Clone<T>(this List<T> list)
        {
            return list.DeepClone();
        }
    }
}
