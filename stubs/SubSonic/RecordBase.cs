// Stand-in for SubSonic 2.x's record bases: RecordBase (column values, new/old/dirty state, loading from a reader,
// copies), ReadOnlyRecord (loading by key or column, FetchByID) and ActiveRecord (Save as INSERT or UPDATE, Delete, Destroy).
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using SubSonic.Utilities;

namespace SubSonic
{
    [Serializable]
    public class RecordBase<T> : IDisposable where T : RecordBase<T>, new()
    {
        private static TableSchema.Table baseSchema;
        private readonly TableSchema.TableColumnSettingCollection columnSettings = new TableSchema.TableColumnSettingCollection();

        /// <summary>The table description, set once per record type by the generated GetTableSchema.</summary>
        protected static TableSchema.Table BaseSchema
        {
            get => baseSchema;
            set => baseSchema = value;
        }

        protected static bool IsSchemaInitialized => baseSchema != null && baseSchema.Columns.Count > 0;

        /// <summary>The schema of T; building one T runs its generated GetTableSchema.</summary>
        internal static TableSchema.Table TableSchemaOf
        {
            get
            {
                if (baseSchema == null) new T();
                return baseSchema;
            }
        }

        /// <summary>True until a row is loaded into the record, or it is saved or marked old.</summary>
        [XmlIgnore] public bool IsNew { get; set; } = true;
        [XmlIgnore] public bool IsLoaded { get; set; }
        [XmlIgnore] public bool IsDirty => columnSettings.Any(s => s.IsDirty);

        /// <summary>The table of T (shared, as callers also ask it of the record type).</summary>
        public static TableSchema.Table GetSchema() => TableSchemaOf;

        /// <summary>The key column of T's table (Nothing when it has none).</summary>
        public static TableSchema.TableColumn PrimaryKey => TableSchemaOf.PrimaryKey;

        public void MarkNew() { IsNew = true; }
        public void MarkOld() { IsNew = false; }

        internal void MarkClean() { foreach (var s in columnSettings) s.IsDirty = false; }

        internal IEnumerable<TableSchema.TableColumnSetting> DirtySettings => columnSettings.Where(s => s.IsDirty);

        public TT GetColumnValue<TT>(string columnName)
        {
            var setting = columnSettings.GetSetting(columnName);
            if (setting == null || setting.CurrentValue == null) return default(TT);
            return (TT)Utility.ChangeType(setting.CurrentValue, typeof(TT));
        }

        public void SetColumnValue(string columnName, object value)
        {
            if (value is DBNull) value = null;
            var setting = columnSettings.GetSetting(columnName);
            if (setting == null)
                columnSettings.Add(new TableSchema.TableColumnSetting(columnName, value) { IsDirty = true });
            else
                setting.CurrentValue = value;
        }

        /// <summary>Takes every column value of the record given except its primary key, so that this record stays as new or old as it was.</summary>
        public void CopyFrom(RecordBase<T> copyInstance)
        {
            if (copyInstance == null) throw new ArgumentNullException(nameof(copyInstance));
            var pk = TableSchemaOf.PrimaryKey;
            foreach (var setting in copyInstance.columnSettings)
                if (pk == null || !string.Equals(setting.ColumnName, pk.ColumnName, StringComparison.OrdinalIgnoreCase))
                    SetColumnValue(setting.ColumnName, setting.CurrentValue);
        }

        /// <summary>Gives the column values of this record (but its key) to the other one, each as a change of it; its new/old state stays.</summary>
        public void CopyTo(T copyInstance) => copyInstance.CopyFrom((T)this);

        /// <summary>A new record holding the same column values but the key (saving it inserts a row).</summary>
        public T Clone()
        {
            var copy = new T();
            copy.CopyFrom((T)this);
            return copy;
        }

        /// <summary>A record holds no connection (its reader is closed once it has loaded), so there is nothing to release.</summary>
        public void Dispose() { }

        /// <summary>Every column starts out NULL and clean, so that an INSERT leaves unset columns to the database.</summary>
        protected void SetDefaults()
        {
            foreach (var col in TableSchemaOf.Columns)
                if (columnSettings.GetSetting(col.ColumnName) == null)
                    columnSettings.Add(new TableSchema.TableColumnSetting(col.ColumnName, null));
        }

        /// <summary>Sets each column that declares a database default to that default, evaluated by the server.</summary>
        public void ForceDefaults()
        {
            SetDefaults();
            foreach (var col in TableSchemaOf.Columns.Where(c => !string.IsNullOrEmpty(c.DefaultSetting)))
                SetColumnValue(col.ColumnName, DataService.ExecuteScalar(new QueryCommand("SELECT " + col.DefaultSetting, TableSchemaOf.Provider.Name)));
        }

        /// <summary>Takes the schema's columns that the reader's current row holds.</summary>
        public void Load(IDataReader rdr)
        {
            var present = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            for (int i = 0; i < rdr.FieldCount; i++) present.Add(rdr.GetName(i));
            foreach (var col in TableSchemaOf.Columns)
                if (present.Contains(col.ColumnName))
                    SetColumnValue(col.ColumnName, rdr[col.ColumnName]);
            IsLoaded = true;
            MarkOld();
            MarkClean();
        }

        public void LoadAndCloseReader(IDataReader rdr)
        {
            using (rdr)
                if (rdr.Read()) Load(rdr);
        }

        public string ToXML()
        {
            using (var sw = new StringWriter())
            {
                new XmlSerializer(typeof(T)).Serialize(sw, this);
                return sw.ToString();
            }
        }

        public T NewFromXML(string xml)
        {
            using (var sr = new StringReader(xml))
                return (T)new XmlSerializer(typeof(T)).Deserialize(sr);
        }
    }

    [Serializable]
    public class ReadOnlyRecord<T> : RecordBase<T> where T : ReadOnlyRecord<T>, new()
    {
        public void LoadByKey(object keyID)
        {
            var pk = TableSchemaOf.PrimaryKey ?? throw new InvalidOperationException("Table " + TableSchemaOf.Name + " has no primary key.");
            LoadByParam(pk.ColumnName, keyID);
        }

        public void LoadByParam(string columnName, object paramValue)
        {
            var q = new Select(TableSchemaOf.Provider).From(TableSchemaOf).Where(columnName).IsEqualTo(paramValue);
            using (var rdr = q.ExecuteReader())
                if (rdr.Read()) Load(rdr);
        }

        /// <summary>The row with that key, or Nothing when there is none.</summary>
        public static T FetchByID(object keyValue)
        {
            if (keyValue == null) return null;
            var item = new T();
            item.LoadByKey(keyValue);
            return item.IsLoaded ? item : null;
        }
    }

    [Serializable]
    public class ActiveRecord<T> : ReadOnlyRecord<T> where T : ActiveRecord<T>, new()
    {
        public void Save() => Save(string.Empty);

        /// <summary>
        /// A new record is inserted with the columns that were set (the identity key comes back from the server);
        /// an old one is updated by its key with the columns that changed. CreatedOn/CreatedBy (on insert) and
        /// ModifiedOn/ModifiedBy are filled when the table has them.
        /// </summary>
        public void Save(string userName)
        {
            var schema = TableSchemaOf;
            var now = DateTime.Now;
            if (IsNew)
            {
                if (schema.GetColumn("CreatedOn") != null) SetColumnValue("CreatedOn", now);
                if (schema.GetColumn("CreatedBy") != null) SetColumnValue("CreatedBy", userName);
            }
            if (schema.GetColumn("ModifiedOn") != null) SetColumnValue("ModifiedOn", now);
            if (schema.GetColumn("ModifiedBy") != null) SetColumnValue("ModifiedBy", userName);

            var dirty = DirtySettings.Select(s => new { Setting = s, Column = schema.GetColumn(s.ColumnName) })
                .Where(x => x.Column != null && !x.Column.AutoIncrement && !x.Column.IsReadOnly).ToList();
            var cmd = new QueryCommand(null, schema.Provider.Name);
            if (IsNew)
            {
                var pk = schema.PrimaryKey;
                var cols = string.Join(", ", dirty.Select(x => "[" + x.Column.ColumnName + "]"));
                var vals = string.Join(", ", dirty.Select(x => cmd.AddParameter(x.Setting.CurrentValue, x.Column.DataType)));
                cmd.CommandSql = dirty.Count == 0
                    ? "INSERT INTO " + schema.QualifiedName + " DEFAULT VALUES"
                    : "INSERT INTO " + schema.QualifiedName + " (" + cols + ") VALUES (" + vals + ")";
                if (pk != null && pk.AutoIncrement)
                {
                    cmd.CommandSql += "; SELECT SCOPE_IDENTITY()";
                    var id = DataService.ExecuteScalar(cmd);
                    if (id != null && !(id is DBNull)) SetColumnValue(pk.ColumnName, id);
                }
                else
                    DataService.ExecuteQuery(cmd);
            }
            else if (dirty.Count > 0)
            {
                cmd.CommandSql = "UPDATE " + schema.QualifiedName + " SET " +
                    string.Join(", ", dirty.Select(x => "[" + x.Column.ColumnName + "] = " + cmd.AddParameter(x.Setting.CurrentValue, x.Column.DataType))) +
                    " WHERE " + KeyFilter(schema, cmd, GetColumnValue<object>(schema.PrimaryKey?.ColumnName));
                DataService.ExecuteQuery(cmd);
            }
            MarkOld();
            MarkClean();
            IsLoaded = true;
        }

        private static string KeyFilter(TableSchema.Table schema, QueryCommand cmd, object key)
        {
            var pk = schema.PrimaryKey ?? throw new InvalidOperationException("Table " + schema.Name + " has no primary key.");
            return "[" + pk.ColumnName + "] = " + cmd.AddParameter(key, pk.DataType);
        }

        /// <summary>Marks the row deleted where the table has an IsDeleted/Deleted column, else removes it.</summary>
        public static int Delete(object keyID)
        {
            var schema = TableSchemaOf;
            var flag = schema.GetColumn("IsDeleted") ?? schema.GetColumn("Deleted");
            if (flag == null) return Destroy(keyID);
            var cmd = new QueryCommand(null, schema.Provider.Name);
            cmd.CommandSql = "UPDATE " + schema.QualifiedName + " SET [" + flag.ColumnName + "] = 1 WHERE " + KeyFilter(schema, cmd, keyID);
            return DataService.ExecuteQuery(cmd);
        }

        /// <summary>Deletes (as Delete by key does) every row whose column holds the value.</summary>
        public static int Delete(string columnName, object value)
        {
            var schema = TableSchemaOf;
            var column = schema.GetColumn(columnName) ?? throw new ArgumentException("Table " + schema.Name + " has no column " + columnName + ".");
            var flag = schema.GetColumn("IsDeleted") ?? schema.GetColumn("Deleted");
            var cmd = new QueryCommand(null, schema.Provider.Name);
            var filter = "[" + column.ColumnName + "] = " + cmd.AddParameter(value, column.DataType);
            cmd.CommandSql = flag == null
                ? "DELETE FROM " + schema.QualifiedName + " WHERE " + filter
                : "UPDATE " + schema.QualifiedName + " SET [" + flag.ColumnName + "] = 1 WHERE " + filter;
            return DataService.ExecuteQuery(cmd);
        }

        /// <summary>Deletes as Delete by column does; where the row is only marked deleted, its ModifiedBy takes the user.</summary>
        public static int Delete(string columnName, object value, string userName)
        {
            var schema = TableSchemaOf;
            var flag = schema.GetColumn("IsDeleted") ?? schema.GetColumn("Deleted");
            var modifiedBy = schema.GetColumn("ModifiedBy");
            if (flag == null || modifiedBy == null) return Delete(columnName, value);
            var column = schema.GetColumn(columnName) ?? throw new ArgumentException("Table " + schema.Name + " has no column " + columnName + ".");
            var cmd = new QueryCommand(null, schema.Provider.Name);
            var filter = "[" + column.ColumnName + "] = " + cmd.AddParameter(value, column.DataType);
            cmd.CommandSql = "UPDATE " + schema.QualifiedName + " SET [" + flag.ColumnName + "] = 1, [" + modifiedBy.ColumnName + "] = "
                + cmd.AddParameter(userName, modifiedBy.DataType) + " WHERE " + filter;
            return DataService.ExecuteQuery(cmd);
        }

        /// <summary>Removes the row.</summary>
        public static int Destroy(object keyID)
        {
            var schema = TableSchemaOf;
            var cmd = new QueryCommand(null, schema.Provider.Name);
            cmd.CommandSql = "DELETE FROM " + schema.QualifiedName + " WHERE " + KeyFilter(schema, cmd, keyID);
            return DataService.ExecuteQuery(cmd);
        }
    }
}
