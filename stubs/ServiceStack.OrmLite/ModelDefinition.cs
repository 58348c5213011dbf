// Stand-in for ServiceStack.OrmLite's ModelDefinition/FieldDefinition: the table and columns OrmLite maps a POCO to.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using ServiceStack.DataAnnotations;

namespace ServiceStack.OrmLite
{
    public class FieldDefinition
    {
        public string Name { get; set; }
        public PropertyInfo PropertyInfo { get; set; }
        public Type FieldType { get; set; }
        public bool IsPrimaryKey { get; set; }
        public bool AutoIncrement { get; set; }

        /// <summary>Reference types and Nullable&lt;T&gt; may hold NULL; the key never does.</summary>
        public bool IsNullable => !IsPrimaryKey && (!FieldType.IsValueType || Nullable.GetUnderlyingType(FieldType) != null);

        public object GetValue(object instance) => PropertyInfo.GetValue(instance, null);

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
            else value = Convert.ChangeType(dbValue, target);
            PropertyInfo.SetValue(instance, value, null);
        }
    }

    public class ModelDefinition
    {
        public string Name { get; set; }
        public string Schema { get; set; }
        public List<FieldDefinition> FieldDefinitions { get; } = new List<FieldDefinition>();
        public FieldDefinition PrimaryKey => FieldDefinitions.FirstOrDefault(f => f.IsPrimaryKey);

        public FieldDefinition GetFieldDefinition(string propertyName) =>
            FieldDefinitions.FirstOrDefault(f => f.PropertyInfo.Name == propertyName);

        private static readonly ConcurrentDictionary<Type, ModelDefinition> Cache = new ConcurrentDictionary<Type, ModelDefinition>();

        public static ModelDefinition For(Type type) => Cache.GetOrAdd(type, Build);

        private static ModelDefinition Build(Type type)
        {
            var def = new ModelDefinition
            {
                Name = type.Name,
                Schema = type.GetCustomAttribute<SchemaAttribute>()?.Name,
            };
            foreach (var pi in type.GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (!pi.CanRead || !pi.CanWrite || pi.GetIndexParameters().Length > 0) continue;
                def.FieldDefinitions.Add(new FieldDefinition
                {
                    Name = pi.Name,
                    PropertyInfo = pi,
                    FieldType = pi.PropertyType,
                    IsPrimaryKey = pi.IsDefined(typeof(PrimaryKeyAttribute), true),
                    AutoIncrement = pi.IsDefined(typeof(AutoIncrementAttribute), true),
                });
            }
            return def;
        }

        /// <summary>Fills a new instance from the current row, matching columns to fields by name.</summary>
        public T Populate<T>(IDataRecord record) where T : new()
        {
            var row = new T();
            for (var i = 0; i < record.FieldCount; i++)
            {
                var field = FieldDefinitions.FirstOrDefault(f => string.Equals(f.Name, record.GetName(i), StringComparison.OrdinalIgnoreCase));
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
