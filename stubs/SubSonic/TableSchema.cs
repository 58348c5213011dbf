// Stand-in for SubSonic 2.x's TableSchema: the table and column descriptions that the generated record classes
// build once per table, and the column values a record holds.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SubSonic
{
    public class TableSchema
    {
        [Serializable]
        public class Table
        {
            private TableColumnCollection columns = new TableColumnCollection();

            public Table(string tableName, TableType tableType, DataProvider provider)
            {
                Name = tableName;
                TableType = tableType;
                Provider = provider;
                SchemaName = "dbo";
            }

            public string Name { get; set; }
            public string TableName => Name;
            public string SchemaName { get; set; }
            public TableType TableType { get; set; }
            public DataProvider Provider { get; set; }

            public TableColumnCollection Columns
            {
                get => columns;
                set { columns = value ?? new TableColumnCollection(); }
            }

            /// <summary>[schema].[table], as it goes into the SQL.</summary>
            public string QualifiedName => string.IsNullOrEmpty(SchemaName) ? "[" + Name + "]" : "[" + SchemaName + "].[" + Name + "]";

            internal TableColumn PrimaryKey => columns.FirstOrDefault(c => c.IsPrimaryKey);

            internal TableColumn GetColumn(string columnName) =>
                columns.FirstOrDefault(c => string.Equals(c.ColumnName, columnName, StringComparison.OrdinalIgnoreCase));

            public override string ToString() => Name;
        }

        [Serializable]
        public class TableColumn
        {
            public TableColumn(Table table) { Table = table; }

            public Table Table { get; set; }
            public string ColumnName { get; set; }
            public DbType DataType { get; set; }
            public int MaxLength { get; set; }
            public bool AutoIncrement { get; set; }
            public bool IsNullable { get; set; }
            public bool IsPrimaryKey { get; set; }
            public bool IsForeignKey { get; set; }
            public bool IsReadOnly { get; set; }
            public string DefaultSetting { get; set; }
            public string ForeignKeyTableName { get; set; }

            /// <summary>[schema].[table].[column]</summary>
            public string QualifiedName => Table == null ? "[" + ColumnName + "]" : Table.QualifiedName + ".[" + ColumnName + "]";

            public override string ToString() => ColumnName;
        }

        [Serializable]
        public class TableColumnCollection : List<TableColumn>
        {
        }

        /// <summary>The value a record holds for one column, and whether it changed since it was loaded.</summary>
        [Serializable]
        internal class TableColumnSetting
        {
            private object currentValue;

            public TableColumnSetting(string columnName, object currentValue)
            {
                ColumnName = columnName;
                this.currentValue = currentValue;
            }

            public string ColumnName { get; }
            public bool IsDirty { get; set; }

            public object CurrentValue
            {
                get => currentValue;
                set
                {
                    if (!Equals(currentValue, value)) IsDirty = true;
                    currentValue = value;
                }
            }
        }

        [Serializable]
        internal class TableColumnSettingCollection : List<TableColumnSetting>
        {
            public TableColumnSetting GetSetting(string columnName) =>
                this.FirstOrDefault(s => string.Equals(s.ColumnName, columnName, StringComparison.OrdinalIgnoreCase));
        }
    }
}
