using System.Collections.Generic;

namespace MilaLia.Core.Extensions.Collections
{
    public static partial class Dictionaries
    {
        /// <summary>Adds the other dictionary's entries; a key both have takes the other's value only when overwrite is true.</summary>
        public static void Merge<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, IDictionary<TKey, TValue> other, bool overwrite)
        {
            if (other == null) return;
            foreach (var entry in other)
                if (overwrite || !dictionary.ContainsKey(entry.Key))
                    dictionary[entry.Key] = entry.Value;
        }
    }
}
