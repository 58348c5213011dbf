// Stand-in for the Gizmox.WebGUI.Forms DataGridView and its columns, rows, cell styles and event
// arguments, over their System.Windows.Forms namesakes. Gizmox's paging members are kept (the grid
// shows every row). Sort raises SortCompare, which Mono's grid never raises.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Gizmox.WebGUI.Common.Interfaces;
using SWF = System.Windows.Forms;

namespace Gizmox.WebGUI.Forms
{
    public class DataGridView : SWF.DataGridView, Control
    {
        public string CustomTemplate { get; set; } = "";
        public BorderColor BorderColor { get; set; }
        public IContext Context => VWGContext.Current;
        public Form Form => FindForm() as Form;
        Control.ControlCollection Control.Controls => new Control.ControlCollection(Controls);
        /// <summary>
        /// Margin defaults to zero here, while a WinForms control's default margin is 3 pixels on
        /// each side.
        /// </summary>
        protected override SWF.Padding DefaultMargin => SWF.Padding.Empty;

        public DataGridView()
        {
            RowTemplate = new DataGridViewRow();
        }

        public bool AllowDrag { get; set; }
        public bool AllowDragTargetsPropagation { get; set; }
        public bool UseInternalPaging { get; set; }
        public int ItemsPerPage { get; set; }
        public int CurrentPage { get; set; }

        public new DataGridViewRowCollection Rows => (DataGridViewRowCollection)base.Rows;

        protected override SWF.DataGridViewRowCollection CreateRowsInstance() => new DataGridViewRowCollection(this);

        public new event DataGridViewCellEventHandler CellClick;

        protected override void OnCellClick(SWF.DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            CellClick?.Invoke(this, new DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex));
        }

        public new event DataGridViewSortCompareEventHandler SortCompare;

        /// <summary>
        /// Orders the rows by the column's values; each pair goes first to SortCompare, and a pair
        /// that no handler settles is compared as text.
        /// </summary>
        public override void Sort(SWF.DataGridViewColumn dataGridViewColumn, ListSortDirection direction)
        {
            if (DataSource != null)
            {
                base.Sort(dataGridViewColumn, direction);
                return;
            }
            var sign = direction == ListSortDirection.Ascending ? 1 : -1;
            // Only an unbound grid gets here; the new row is left out, so after the other rows are
            // removed it stays last and the sorted rows are inserted above it from index 0.
            var rows = base.Rows.Cast<SWF.DataGridViewRow>().Where(r => !r.IsNewRow).ToList();
            var sorted = rows.OrderBy(r => r, Comparer<SWF.DataGridViewRow>.Create((a, b) => sign * Compare(dataGridViewColumn, a, b))).ToList();
            foreach (var row in rows) base.Rows.Remove(row);
            for (var i = 0; i < sorted.Count; i++) base.Rows.Insert(i, sorted[i]);
            foreach (SWF.DataGridViewColumn column in Columns)
                column.HeaderCell.SortGlyphDirection = column == dataGridViewColumn
                    ? (direction == ListSortDirection.Ascending ? SWF.SortOrder.Ascending : SWF.SortOrder.Descending)
                    : SWF.SortOrder.None;
        }

        private int Compare(SWF.DataGridViewColumn column, SWF.DataGridViewRow a, SWF.DataGridViewRow b)
        {
            var value1 = a.Cells[column.Index].Value;
            var value2 = b.Cells[column.Index].Value;
            var e = new DataGridViewSortCompareEventArgs(column, value1, value2, a.Index, b.Index);
            SortCompare?.Invoke(this, e);
            // A handler must set Handled for its SortResult to count; otherwise values compare as
            // strings, so 10 sorts before 9 and a null cell, read as an empty string, sorts first.
            return e.Handled ? e.SortResult : string.Compare(Convert.ToString(value1), Convert.ToString(value2), StringComparison.CurrentCulture);
        }
    }

    public class DataGridViewRowCollection : SWF.DataGridViewRowCollection
    {
        public DataGridViewRowCollection(SWF.DataGridView dataGridView) : base(dataGridView)
        {
        }

        public new DataGridViewRow this[int index] => (DataGridViewRow)base[index];
    }

    public class DataGridViewRow : SWF.DataGridViewRow
    {
    }

    /// <summary>
    /// The base of the stand-in's columns (in WinForms the text and check box columns derive from
    /// DataGridViewColumn directly, so here they take their cell kind from their cell template).
    /// </summary>
    public class DataGridViewColumn : SWF.DataGridViewColumn
    {
        protected DataGridViewColumn(SWF.DataGridViewCell cellTemplate) : base(cellTemplate)
        {
        }
    }

    public class DataGridViewTextBoxColumn : DataGridViewColumn
    {
        public DataGridViewTextBoxColumn() : base(new SWF.DataGridViewTextBoxCell())
        {
            SortMode = SWF.DataGridViewColumnSortMode.Automatic;
        }
    }

    public class DataGridViewCheckBoxColumn : DataGridViewColumn
    {
        public DataGridViewCheckBoxColumn() : base(new SWF.DataGridViewCheckBoxCell())
        {
        }
    }

    public class DataGridViewCellStyle : SWF.DataGridViewCellStyle
    {
    }

    public delegate void DataGridViewCellEventHandler(object sender, DataGridViewCellEventArgs e);

    public class DataGridViewCellEventArgs : SWF.DataGridViewCellEventArgs
    {
        public DataGridViewCellEventArgs(int columnIndex, int rowIndex) : base(columnIndex, rowIndex)
        {
        }
    }

    public delegate void DataGridViewSortCompareEventHandler(object sender, DataGridViewSortCompareEventArgs e);

    public class DataGridViewSortCompareEventArgs : SWF.DataGridViewSortCompareEventArgs
    {
        public DataGridViewSortCompareEventArgs(SWF.DataGridViewColumn column, object cellValue1, object cellValue2, int rowIndex1, int rowIndex2)
            : base(column, cellValue1, cellValue2, rowIndex1, rowIndex2)
        {
        }
    }
}
