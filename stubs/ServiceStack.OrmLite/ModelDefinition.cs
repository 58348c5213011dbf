// Stand-in for ServiceStack.OrmLite's ModelDefinition/FieldDefinition: the table and columns OrmLite maps a POCO to.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using ServiceStack.DataAnnotations;
using ServiceStack.Text;

namespace ServiceStack.OrmLite
{
    public class FieldDefinition
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        /// <summary>The column's name: its [Alias], else the property's name.</summary>
        public string FieldName => Alias ?? Name;
        public PropertyInfo PropertyInfo { get; set; }
        public Type FieldType { get; set; }
        public bool IsPrimaryKey { get; set; }
        public bool AutoIncrement { get; set; }
        public bool IsUnique { get; set; }
        /// <summary>The column's length (strings), when not the dialect's default.</summary>
        public int? FieldLength { get; set; }
        /// <summary>The SQL of the column's DEFAULT, when it has one.</summary>
        public string DefaultValue { get; set; }
        /// <summary>The model whose table this column's key points at ([References]).</summary>
        public Type ReferencesType { get; set; }

        /// <summary>Reference types and Nullable&lt;T&gt; may hold NULL; the key never does.</summary>
        public bool IsNullable { get; set; }

        /// <summary>
        /// The column's value. A complex field (a list, dictionary or class) is stored as its JSV text,
        /// as OrmLite does.
        /// </summary>
        public object GetValue(object instance)
        {
            var value = PropertyInfo.GetValue(instance, null);
            return value != null && IsComplex ? TypeSerializer.SerializeToString(value, FieldType) : value;
        }

        public bool IsComplex
        {
            get
            {
                var t = Nullable.GetUnderlyingType(FieldType) ?? FieldType;
                return !(t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime)
                         || t == typeof(DateTimeOffset) || t == typeof(TimeSpan) || t == typeof(Guid) || t == typeof(byte[]));
            }
        }

        public void SetValue(object instance, object dbValue)
        {
            if (dbValue == null || dbValue is DBNull)
            {
                PropertyInfo.SetValue(instance, FieldType.IsValueType && Nullable.GetUnderlyingType(FieldType) == null ? Activator.CreateInstance(FieldType) : null, null);
                return;
            }
            var target = Nullable.GetUnderlyingType(FieldType) ?? FieldType;
            object value;
            if (target.IsInstanceOfType(dbValue)) value = dbValue;
            else if (IsComplex && dbValue is string text) value = TypeSerializer.DeserializeFromString(text, FieldType);
            else value = Convert.ChangeType(dbValue, target);
            PropertyInfo.SetValue(instance, value, null);
        }
    }

    public class ModelDefinition
    {
        public string Name { get; set; }
        public string Alias { get; set; }
        /// <summary>The table's name: its [Alias], else the class's name.</summary>
        public string ModelName => Alias ?? Name;
        public string Schema { get; set; }
        public List<FieldDefinition> FieldDefinitions { get; } = new List<FieldDefinition>();
        public FieldDefinition PrimaryKey => FieldDefinitions.FirstOrDefault(f => f.IsPrimaryKey);

        public FieldDefinition GetFieldDefinition(string propertyName) =>
            FieldDefinitions.FirstOrDefault(f => f.PropertyInfo.Name == propertyName);

        /// <summary>The field a member access picks (row =&gt; row.Field).</summary>
        public FieldDefinition GetFieldDefinition<T>(Expression<Func<T, object>> field)
        {
            var body = field.Body is UnaryExpression u && u.NodeType == ExpressionType.Convert ? u.Operand : field.Body;
            return GetFieldDefinition(((MemberExpression)body).Member.Name);
        }

        private static readonly ConcurrentDictionary<Type, ModelDefinition> Cache = new ConcurrentDictionary<Type, ModelDefinition>();

        public static ModelDefinition For(Type type) => Cache.GetOrAdd(type, Build);

        private static ModelDefinition Build(Type type)
        {
            var def = new ModelDefinition
            {
                Name = type.Name,
                Alias = type.GetCustomAttribute<AliasAttribute>()?.Name,
                Schema = type.GetCustomAttribute<SchemaAttribute>()?.Name,
            };
            foreach (var pi in type.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (!pi.CanRead || !pi.CanWrite || pi.GetIndexParameters().Length > 0) continue;
                if (pi.IsDefined(typeof(IgnoreAttribute), true)) continue;
                def.FieldDefinitions.Add(new FieldDefinition
                {
                    Name = pi.Name,
                    Alias = pi.GetCustomAttribute<AliasAttribute>()?.Name,
                    PropertyInfo = pi,
                    FieldType = pi.PropertyType,
                    IsPrimaryKey = pi.IsDefined(typeof(PrimaryKeyAttribute), true),
                    AutoIncrement = pi.IsDefined(typeof(AutoIncrementAttribute), true),
                    ReferencesType = pi.GetCustomAttribute<ReferencesAttribute>(true)?.Type,
                });
            }
            // Without [PrimaryKey], the [AutoIncrement] field is the key.
            if (def.PrimaryKey == null)
                foreach (var f in def.FieldDefinitions.Where(f => f.AutoIncrement)) f.IsPrimaryKey = true;
            foreach (var f in def.FieldDefinitions)
                f.IsNullable = !f.IsPrimaryKey && (!f.FieldType.IsValueType || Nullable.GetUnderlyingType(f.FieldType) != null);
            return def;
        }

        /// <summary>Fills a new instance from the current row, matching columns to fields by name.</summary>
        /// <summary>A new row of the given type filled from the record's columns matched by name.</summary>
        public object PopulateObject(Type type, IDataRecord record)
        {
            var row = Activator.CreateInstance(type);
            for (var i = 0; i < record.FieldCount; i++)
            {
                var field = FieldDefinitions.FirstOrDefault(f => string.Equals(f.FieldName, record.GetName(i), StringComparison.OrdinalIgnoreCase));
                field?.SetValue(row, record.GetValue(i));
            }
            return row;
        }

        public T Populate<T>(IDataRecord record) where T : new()
        {
            var row = new T();
            for (var i = 0; i < record.FieldCount; i++)
            {
                var field = FieldDefinitions.FirstOrDefault(f => string.Equals(f.FieldName, record.GetName(i), StringComparison.OrdinalIgnoreCase));
                field?.SetValue(row, record.GetValue(i));
            }
            return row;
        }
    }

    public static class ModelDefinition<T>
    {
        public static ModelDefinition Definition => ModelDefinition.For(typeof(T));
    }
}
