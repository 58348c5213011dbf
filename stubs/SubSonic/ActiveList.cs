// Stand-in for SubSonic 2.x's record collections: BindingListEx, AbstractList (column conditions, ordering, Load
// from the table or a reader, copies into another list), ActiveList (SaveAll, BatchSave) and ReadOnlyList, with
// the Where they keep.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;

namespace SubSonic
{
    [Serializable]
    public class BindingListEx<T> : BindingList<T>
    {
        public BindingListEx() { }

        public BindingListEx(IList<T> list) : base(list.ToList()) { }

        public List<T> GetList() => this.ToList();

        public void AddRange(IEnumerable<T> items)
        {
            foreach (var item in items.ToList()) Add(item);
        }

        /// <summary>Puts the items in the order of the named property (a column name is matched to its property ignoring case).</summary>
        public void Sort(string propertyName, bool ascending)
        {
            var prop = TypeDescriptor.GetProperties(typeof(T)).Cast<PropertyDescriptor>()
                .FirstOrDefault(p => string.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase))
                ?? throw new ArgumentException("No property " + propertyName + " on " + typeof(T).Name + ".");
            var sorted = ascending ? this.OrderBy(x => prop.GetValue(x)).ToList() : this.OrderByDescending(x => prop.GetValue(x)).ToList();
            var raise = RaiseListChangedEvents;
            RaiseListChangedEvents = false;
            ClearItems();
            foreach (var item in sorted) Add(item);
            RaiseListChangedEvents = raise;
            ResetBindings();
        }
    }

    /// <summary>One column condition of a collection's Load.</summary>
    [Serializable]
    public class Where
    {
        public string ColumnName { get; set; }
        public Comparison Comparison { get; set; } = Comparison.Equals;
        public object ParameterValue { get; set; }
    }

    public interface IAbstractList
    {
        void LoadAndCloseReader(IDataReader rdr);
    }

    [Serializable]
    public class AbstractList<ItemType, ListType> : BindingListEx<ItemType>, IAbstractList
        where ItemType : RecordBase<ItemType>, new()
        where ListType : AbstractList<ItemType, ListType>, new()
    {
        protected List<Where> wheres = new List<Where>();
        private readonly List<string> orderBys = new List<string>();

        public ListType Where(string columnName, object value) => Where(columnName, Comparison.Equals, value);

        public ListType Where(string columnName, Comparison comp, object value)
        {
            wheres.Add(new Where { ColumnName = columnName, Comparison = comp, ParameterValue = value });
            return (ListType)this;
        }

        public ListType OrderByAsc(string columnName)
        {
            orderBys.Add("[" + columnName + "] ASC");
            return (ListType)this;
        }

        public ListType OrderByDesc(string columnName)
        {
            orderBys.Add("[" + columnName + "] DESC");
            return (ListType)this;
        }

        /// <summary>Loads the rows of the table that meet the conditions given with Where (all of them), in the order asked.</summary>
        public ListType Load()
        {
            var schema = RecordBase<ItemType>.TableSchemaOf;
            var cmd = new QueryCommand(null, schema.Provider.Name);
            var where = string.Join(" AND ", wheres.Select(w => Conditions.Build(cmd, "[" + w.ColumnName + "]", w.Comparison, w.ParameterValue)));
            cmd.CommandSql = "SELECT * FROM " + schema.QualifiedName + (where == "" ? "" : " WHERE " + where) +
                (orderBys.Count == 0 ? "" : " ORDER BY " + string.Join(", ", orderBys));
            LoadAndCloseReader(DataService.GetReader(cmd));
            return (ListType)this;
        }

        /// <summary>Adds a copy (Clone) of each item to the other list.</summary>
        public void CopyTo(ListType copyInstance)
        {
            foreach (var item in this.ToList()) copyInstance.Add(item.Clone());
        }

        public void LoadAndCloseReader(IDataReader rdr)
        {
            using (rdr)
                while (rdr.Read())
                {
                    var item = new ItemType();
                    item.Load(rdr);
                    Add(item);
                }
        }

        /// <summary>The items as a table with one column per schema column.</summary>
        public DataTable ToDataTable()
        {
            var schema = RecordBase<ItemType>.TableSchemaOf;
            var table = new DataTable(schema.Name);
            foreach (var col in schema.Columns) table.Columns.Add(col.ColumnName, Utilities.Utility.ClrType(col.DataType));
            foreach (var item in this)
                table.Rows.Add(schema.Columns.Select(c => item.GetColumnValue<object>(c.ColumnName) ?? DBNull.Value).ToArray());
            return table;
        }
    }

    [Serializable]
    public class ActiveList<ItemType, ListType> : AbstractList<ItemType, ListType>
        where ItemType : ActiveRecord<ItemType>, new()
        where ListType : ActiveList<ItemType, ListType>, new()
    {
        public void SaveAll() => SaveAll(string.Empty);

        /// <summary>Saves each item in turn (inserting the new ones, updating the changed ones).</summary>
        public void SaveAll(string userName)
        {
            foreach (var item in this) item.Save(userName);
        }

        public void BatchSave() => SaveAll();

        public void BatchSave(string userName) => SaveAll(userName);
    }

    [Serializable]
    public class ReadOnlyList<ItemType, ListType> : AbstractList<ItemType, ListType>
        where ItemType : ReadOnlyRecord<ItemType>, new()
        where ListType : ReadOnlyList<ItemType, ListType>, new()
    {
    }
}
