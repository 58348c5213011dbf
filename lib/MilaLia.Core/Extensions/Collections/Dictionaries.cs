using System.Collections.Generic;

namespace MilaLia.Core.Extensions.Collections
{
    public static partial class Dictionaries
    {
        /// <summary>The value under key, or defaultValue when the dictionary has none.</summary>
        public static TValue Try<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, TKey key, TValue defaultValue)
        {
            TValue value;
            return key != null && dictionary != null && dictionary.TryGetValue(key, out value) ? value : defaultValue;
        }

        /// <summary>The value under key, or the type's default when the dictionary has none.</summary>
        public static TValue Try<TKey, TValue>(this IDictionary<TKey, TValue> dictionary, TKey key) => dictionary.Try(key, default(TValue));
    }
}
