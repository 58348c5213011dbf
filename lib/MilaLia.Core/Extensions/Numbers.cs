using System;

namespace MilaLia.Core.Extensions
{
    public static partial class Numbers
    {
        /// <summary>Whether the value lies from min to max, both included.</summary>
        public static bool Between<T>(this T value, T min, T max) where T : IComparable<T>
        {
            return value.CompareTo(min) >= 0 && value.CompareTo(max) <= 0;
        }
    }
}
