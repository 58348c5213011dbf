/*
 * Helpers for disposing, converting and deep-copying arbitrary objects. Both As overloads go
 * through TryConvert, which picks one conversion route by the target type and reports failure
 * instead of throwing. DeepClone walks the object graph through Copy, which keeps a
 * reference-keyed map from each original to its copy, so an object reached twice, or through a
 * cycle, maps to a single copy.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.ComponentModel;
using System.Globalization;

namespace MilaLia.Core.Extensions
{
    public static partial class Objects
    {
        /// <summary>Disposes the value when it is IDisposable; an error of its Dispose is ignored.</summary>
        public static void TryDispose(this object value)
        {
            var disposable = value as IDisposable;
            if (disposable == null) return;
            try { disposable.Dispose(); }
            catch (Exception) { }
        }

        /// <summary>
        /// Converts a value (a number, a text, a DBNull, ...) to T; default(T) when it is null,
        /// DBNull or does not convert.
        /// </summary>
        public static T As<T>(this object value)
        {
            return value.As(default(T));
        }

        /// <summary>Converts a value to T; defaultValue when it is null, DBNull or does not convert.</summary>
        public static T As<T>(this object value, T defaultValue)
        {
            object converted;
            // The cast also works when T is a Nullable, because a boxed value of the underlying
            // type unboxes to T?.
            return TryConvert(value, typeof(T), out converted) ? (T)converted : defaultValue;
        }

        /// <summary>
        /// On success, result is an instance of the target's underlying type, or null only for a
        /// reference type; on failure, result is null.
        /// </summary>
        internal static bool TryConvert(object value, Type target, out object result)
        {
            result = null;
            if (value == null || value is DBNull) return false;
            // A Nullable target converts to its underlying type, so int? is handled as int.
            var type = Nullable.GetUnderlyingType(target) ?? target;
            // A value already of the type is returned as is, with no conversion.
            if (type.IsInstanceOfType(value)) { result = value; return true; }
            try
            {
                var text = value as string;
                if (type == typeof(string))
                    result = Convert.ToString(value, CultureInfo.CurrentCulture);
                else if (type.IsEnum)
                {
                    // A non-text source becomes the member with that number; 2 gives the value 2
                    // even when no member is named for it.
                    if (text == null) result = Enum.ToObject(type, value);
                    else
                    {
                        text = text.Trim();
                        long number;
                        // Numeric text is tried first, so " 3 " gives value 3; otherwise the name
                        // is parsed ignoring case.
                        if (long.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out number))
                            result = Enum.ToObject(type, number);
                        else
                            result = Enum.Parse(type, text, true);
                    }
                }
                else if (type == typeof(Guid))
                    result = value is byte[] bytes ? new Guid(bytes) : Guid.Parse(value.ToString());
                else if (type == typeof(bool) && text != null)
                {
                    text = text.Trim();
                    bool b;
                    decimal n;
                    // Boolean words come first; otherwise an invariant number decides: "1" gives
                    // true, "0.0" false, "yes" fails.
                    if (bool.TryParse(text, out b)) result = b;
                    else if (decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, out n)) result = n != 0;
                    else return false;
                }
                else if (type == typeof(TimeSpan) && text != null)
                    result = TimeSpan.Parse(text.Trim(), CultureInfo.CurrentCulture);
                else if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(type))
                    result = Convert.ChangeType(text != null ? (object)text.Trim() : value, type, CultureInfo.CurrentCulture);
                else
                {
                    // Any other type goes through its TypeDescriptor converter, which must accept
                    // the source's runtime type.
                    var converter = TypeDescriptor.GetConverter(type);
                    if (!converter.CanConvertFrom(value.GetType())) return false;
                    result = converter.ConvertFrom(null, CultureInfo.CurrentCulture, value);
                }
                // A null result for a value type counts as no conversion.
                return result != null || !type.IsValueType;
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException
                                       || ex is ArgumentException || ex is NotSupportedException)
            {
                // Only these conversion errors become a false result; any other exception
                // propagates to the caller.
                result = null;
                return false;
            }
        }

        /// <summary>
        /// A copy of the object and of every object it reaches through its fields (shared
        /// references and cycles kept as such). Needs no [Serializable] and no constructor.
        /// </summary>
        public static T DeepClone<T>(this T source)
        {
            // Identity comparison keeps two equal but distinct objects as separate copies.
            return (T)Copy(source, new Dictionary<object, object>(new ReferenceComparer()));
        }

        /// <summary>
        /// MemberwiseClone is protected, so reflection is needed to call it on any object.
        /// </summary>
        private static readonly MethodInfo MemberwiseCloneMethod =
            typeof(object).GetMethod("MemberwiseClone", BindingFlags.Instance | BindingFlags.NonPublic);

        private static object Copy(object source, Dictionary<object, object> copies)
        {
            if (source == null) return null;
            var type = source.GetType();
            // Immutable or non-copyable values are shared, not copied.
            if (type.IsPrimitive || type.IsEnum || source is string || source is decimal || source is DateTime
                || source is MemberInfo || source is Delegate || source is Pointer)
                return source;
            object copy;
            // An object met before yields its existing copy, which keeps shared references shared
            // and ends cycles.
            if (copies.TryGetValue(source, out copy)) return copy;
            if (source is Array array)
            {
                var arrayCopy = (Array)array.Clone();
                // The copy is registered before its elements are copied, so an array that contains
                // itself points to its copy.
                copies[source] = arrayCopy;
                // Arrays of primitives are already complete after Clone.
                if (!type.GetElementType().IsPrimitive)
                {
                    var index = new int[array.Rank];
                    for (var i = 0; i < array.Length; i++)
                    {
                        // Turns the flat position into one index per dimension, with the last
                        // dimension varying fastest; in a 2x3 array, i=4 gives [1,1] (4%3=1, then
                        // 1%2=1).
                        var rest = i;
                        for (var d = array.Rank - 1; d >= 0; d--)
                        {
                            var length = array.GetLength(d);
                            index[d] = array.GetLowerBound(d) + rest % length;
                            rest /= length;
                        }
                        arrayCopy.SetValue(Copy(array.GetValue(index), copies), index);
                    }
                }
                return arrayCopy;
            }
            copy = MemberwiseCloneMethod.Invoke(source, null);
            // Registered before its fields are copied, for the same reason as arrays.
            copies[source] = copy;
            // DeclaredOnly on each base type reaches the base classes' private fields, which
            // GetFields on the derived type would not return.
            for (var t = type; t != null; t = t.BaseType)
                foreach (var field in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    if (!field.FieldType.IsPrimitive)
                        field.SetValue(copy, Copy(field.GetValue(source), copies));
            return copy;
        }

        private sealed class ReferenceComparer : IEqualityComparer<object>
        {
            bool IEqualityComparer<object>.Equals(object x, object y) { return ReferenceEquals(x, y); }
            /// <summary>
            /// RuntimeHelpers.GetHashCode ignores any overridden GetHashCode, matching the
            /// ReferenceEquals test.
            /// </summary>
            public int GetHashCode(object obj) { return RuntimeHelpers.GetHashCode(obj); }
        }
    }
}
