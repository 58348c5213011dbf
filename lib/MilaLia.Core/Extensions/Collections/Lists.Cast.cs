using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace MilaLia.Core.Extensions.Collections
{
    public static partial class Lists
    {
        /// <summary>The items as a List of T (each cast to T), for a sequence whose item type is given by the caller.</summary>
        public static List<T> ToList<T>(this IEnumerable items)
        {
            return items.Cast<T>().ToList();
        }
    }
}
