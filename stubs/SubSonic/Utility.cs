// Stand-in for SubSonic 2.x's SubSonic.Utilities.Utility: the value conversions the records and queries use.
using System;
using System.Data;

namespace SubSonic.Utilities
{
    public static class Utility
    {
        /// <summary>Converts a database value to the type asked for (Nullable, enums, Guid and Boolean from numbers included).</summary>
        public static object ChangeType(object value, Type conversionType)
        {
            var target = Nullable.GetUnderlyingType(conversionType) ?? conversionType;
            if (value == null || value is DBNull)
                return conversionType.IsValueType && Nullable.GetUnderlyingType(conversionType) == null ? Activator.CreateInstance(conversionType) : null;
            if (target.IsInstanceOfType(value)) return value;
            if (target == typeof(object)) return value;
            if (target.IsEnum) return Enum.ToObject(target, Convert.ChangeType(value, Enum.GetUnderlyingType(target)));
            if (target == typeof(Guid)) return value is byte[] b ? new Guid(b) : new Guid(value.ToString());
            if (target == typeof(bool) && value is string s) return s == "1" || bool.Parse(s);
            if (target == typeof(string)) return Convert.ToString(value);
            return Convert.ChangeType(value, target);
        }

        /// <summary>The CLR type that holds a column of this DbType.</summary>
        internal static Type ClrType(DbType dbType)
        {
            switch (dbType)
            {
                case DbType.Int16: return typeof(short);
                case DbType.Int32: return typeof(int);
                case DbType.Int64: return typeof(long);
                case DbType.Byte: return typeof(byte);
                case DbType.Boolean: return typeof(bool);
                case DbType.Decimal: case DbType.Currency: case DbType.VarNumeric: return typeof(decimal);
                case DbType.Double: return typeof(double);
                case DbType.Single: return typeof(float);
                case DbType.Guid: return typeof(Guid);
                case DbType.Date: case DbType.DateTime: case DbType.DateTime2: case DbType.Time: return typeof(DateTime);
                case DbType.Binary: return typeof(byte[]);
                default: return typeof(string);
            }
        }
    }
}
