// Stand-in for the Table item of Telerik Reporting: body columns and rows, the item in each cell,
// and the column and row groups, kept as set.
using System.Collections.Generic;
using Telerik.Reporting.Drawing;

namespace Telerik.Reporting
{
    public class TableBodyColumn
    {
        public Unit Width { get; }
        public TableBodyColumn(Unit width) { Width = width; }
    }

    public class TableBodyRow
    {
        public Unit Height { get; }
        public TableBodyRow() { }
        public TableBodyRow(Unit height) { Height = height; }
    }

    public class TableCell
    {
        public ReportItem ReportItem { get; internal set; }
        public int RowSpan { get; internal set; }
        public int ColumnSpan { get; internal set; }
    }

    public class TableBody
    {
        private readonly Dictionary<(int, int), TableCell> cells = new Dictionary<(int, int), TableCell>();
        public List<TableBodyColumn> Columns { get; } = new List<TableBodyColumn>();
        public List<TableBodyRow> Rows { get; } = new List<TableBodyRow>();

        public void SetCellContent(int rowIndex, int columnIndex, ReportItem item) => SetCellContent(rowIndex, columnIndex, item, 1, 1);

        public void SetCellContent(int rowIndex, int columnIndex, ReportItem item, int rowSpan, int columnSpan)
        {
            cells[(rowIndex, columnIndex)] = new TableCell { ReportItem = item, RowSpan = rowSpan, ColumnSpan = columnSpan };
        }

        /// <summary>The cell at that place, or null where none was set.</summary>
        public TableCell this[int rowIndex, int columnIndex] => cells.TryGetValue((rowIndex, columnIndex), out var c) ? c : null;
    }

    public class TableGroup
    {
        public string Name { get; set; }
        /// <summary>The header item of a column group (or row group).</summary>
        public ReportItem ReportItem { get; set; }
        public bool Visible { get; set; } = true;
        public List<Grouping> Groupings { get; } = new List<Grouping>();
        public List<Sorting> Sortings { get; } = new List<Sorting>();
        public List<TableGroup> ChildGroups { get; } = new List<TableGroup>();
    }

    public class Table : ReportItem
    {
        /// <summary>The data whose items fill the body rows, one repetition each.</summary>
        public object DataSource { get; set; }
        public TableBody Body { get; } = new TableBody();
        public List<TableGroup> ColumnGroups { get; } = new List<TableGroup>();
        public List<TableGroup> RowGroups { get; } = new List<TableGroup>();
        public bool ColumnHeadersPrintOnEveryPage { get; set; }
        public bool RowHeadersPrintOnEveryPage { get; set; }
    }
}
