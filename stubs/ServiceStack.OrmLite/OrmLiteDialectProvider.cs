// Stand-in for ServiceStack.OrmLite's IOrmLiteDialectProvider and OrmLiteDialectProviderBase: how one database
// names tables and columns, maps .NET types to column types and opens connections.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace ServiceStack.OrmLite
{
    /// <summary>
    /// Far fewer members than OrmLite's dialect interface, which also covers parameters, value
    /// conversion, indexes and sequences.
    /// </summary>
    public interface IOrmLiteDialectProvider
    {
        string ParamString { get; }
        IDbConnection CreateConnection(string connectionString, Dictionary<string, string> options);
        string GetQuotedTableName(ModelDefinition modelDef);
        string GetQuotedColumnName(string columnName);
        string ToCreateTableStatement(Type tableType);
        bool DoesTableExist(IDbCommand dbCmd, string tableName, string schema = null);
        /// <summary>Appended to an INSERT to read back the generated key.</summary>
        string SelectIdentitySql { get; }
        /// <summary>Reads the last key generated on the connection, by an earlier command.</summary>
        string LastInsertIdSql { get; }
        string ToAddColumnStatement(Type modelType, FieldDefinition fieldDef);
        string ToDropColumnStatement(Type modelType, string columnName);
        SqlExpression<T> ExpressionVisitor<T>();
    }

    public abstract class OrmLiteDialectProviderBase<TDialect> : IOrmLiteDialectProvider
        where TDialect : IOrmLiteDialectProvider
    {
        public virtual string ParamString => "@";

        public abstract IDbConnection CreateConnection(string connectionString, Dictionary<string, string> options);

        public abstract bool DoesTableExist(IDbCommand dbCmd, string tableName, string schema = null);

        public abstract string SelectIdentitySql { get; }

        public abstract string LastInsertIdSql { get; }

        public virtual SqlExpression<T> ExpressionVisitor<T>() => new SqlExpression<T>(this);

        /// <summary>Column type per .NET type (Nullable&lt;T&gt; is looked up by its underlying type).</summary>
        protected abstract string GetColumnTypeDefinition(Type fieldType);

        protected virtual string AutoIncrementDefinition => "AUTOINCREMENT";

        public virtual string GetQuotedName(string name) => "\"" + name + "\"";

        public virtual string GetQuotedTableName(ModelDefinition modelDef) =>
            string.IsNullOrEmpty(modelDef.Schema)
                ? GetQuotedName(modelDef.ModelName)
                : GetQuotedName(modelDef.Schema) + "." + GetQuotedName(modelDef.ModelName);

        public virtual string GetQuotedColumnName(string columnName) => GetQuotedName(columnName);

        public virtual string GetColumnDefinition(FieldDefinition fieldDef)
        {
            var type = Nullable.GetUnderlyingType(fieldDef.FieldType) ?? fieldDef.FieldType;
            var sql = GetQuotedColumnName(fieldDef.FieldName) + " "
                      + (type == typeof(string) && fieldDef.FieldLength.HasValue ? "VARCHAR(" + fieldDef.FieldLength + ")" : GetColumnTypeDefinition(type));
            if (fieldDef.IsPrimaryKey)
            {
                sql += " PRIMARY KEY";
                if (fieldDef.AutoIncrement) sql += " " + AutoIncrementDefinition;
            }
            else
            {
                sql += fieldDef.IsNullable ? " NULL" : " NOT NULL";
            }
            if (!string.IsNullOrEmpty(fieldDef.DefaultValue)) sql += " DEFAULT (" + fieldDef.DefaultValue + ")";
            return sql;
        }

        public virtual string ToAddColumnStatement(Type modelType, FieldDefinition fieldDef) =>
            "ALTER TABLE " + GetQuotedTableName(ModelDefinition.For(modelType)) + " ADD " + GetColumnDefinition(fieldDef) + ";";

        public virtual string ToDropColumnStatement(Type modelType, string columnName) =>
            "ALTER TABLE " + GetQuotedTableName(ModelDefinition.For(modelType)) + " DROP COLUMN " + GetQuotedColumnName(columnName) + ";";

        public virtual string ToCreateTableStatement(Type tableType)
        {
            var modelDef = ModelDefinition.For(tableType);
            var columns = modelDef.FieldDefinitions.Select(GetColumnDefinition).ToList();
            foreach (var f in modelDef.FieldDefinitions.Where(f => f.ReferencesType != null))
            {
                var refDef = ModelDefinition.For(f.ReferencesType);
                columns.Add("CONSTRAINT " + GetQuotedName("FK_" + modelDef.ModelName + "_" + refDef.ModelName + "_" + f.FieldName)
                    + " FOREIGN KEY (" + GetQuotedName(f.FieldName) + ") REFERENCES " + GetQuotedTableName(refDef) + " (" + GetQuotedName(refDef.PrimaryKey.FieldName) + ")");
            }
            return "CREATE TABLE " + GetQuotedTableName(modelDef) + " \n(\n  " + string.Join(", \n  ", columns) + " \n); \n";
        }
    }
}
