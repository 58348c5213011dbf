/*
 * Extension methods for grid controls that clear, move, select and sort rows, work out paging,
 * filter cell clicks and collect row tags. Row moves remove a row and reinsert it at the target
 * index, and the selection helpers build on that.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq.Expressions;
using MilaLia.Core.Extensions;
using Gizmox.WebGUI.Forms;

namespace MilaLia.Gizmox.Extensions
{
	public static class DataGrids
	{
		public static void Clear(this DataGridView grid)
		{
			grid.EndEdit();
			grid.ClearSelection();
			grid.Rows.Clear();
			grid.Update();
		}
		public static bool HasRows(this DataGridView dgv)
		{
			return dgv.Rows.Count > 0;
		}

		public static DataGridViewRow LastRow(this DataGridView grid)
		{
			// The grid must have at least one row.
			return grid.Rows[grid.Rows.Count - 1];
		}

		/// <summary>
		/// toIndex counts positions after the removal. Moving row 2 to 5 in a 6-row grid removes
		/// it, leaving 5 rows, and then inserts it at the end. The current cell is cleared first so
		/// the moved row is not current while it is out of the grid.
		/// </summary>
		public static void MoveRow(this DataGridView grid, int fromIndex, int toIndex)
		{
			var row = grid.Rows[fromIndex];
			grid.CurrentCell = null;
			grid.Rows.RemoveAt(fromIndex);
			grid.Rows.Insert(toIndex, row);
		}

		public static void MoveRowAndSelect(this DataGridView grid, int fromIndex, int toIndex)
		{
			MoveRow(grid, fromIndex, toIndex);
			grid.CurrentCell = grid.Rows[toIndex].Cells[0];
			grid.CurrentRow.Selected = true;
		}

		/// <summary>
		/// After moving and selecting, the grid is returned to its first page.
		/// </summary>
		public static void MoveRowAndSelectWithPagging(this DataGridView grid, int fromIndex, int toIndex)
		{
			MoveRowAndSelect(grid, fromIndex, toIndex);
			grid.CurrentPage = 1;
		}

		/// <summary>
		/// Returns on an empty grid; otherwise the index must be a valid row.
		/// </summary>
		public static void SelectAndSetCurrentRow(this DataGridView dgv, int rowToSelectIndex)
		{
			if (dgv.Rows.Count == 0) return;
			dgv.Rows[rowToSelectIndex].Selected = true;
			dgv.CurrentCell = dgv.Rows[rowToSelectIndex].Cells[0];
		}

		public static void SetPageToLine(this DataGridView dgv, int lineIndex)
		{
			if (!dgv.UseInternalPaging) return;
			// Integer division by page size plus one for 1-based pages, e.g. line 25 with 10 per
			// page gives 3. ItemsPerPage must not be zero.
			dgv.CurrentPage = (Math.Floor(lineIndex.As<decimal>() / dgv.ItemsPerPage)).As<int>() + 1;
			dgv.Update();
		}

		/// <summary>
		/// Counts rows whose running height stays below the visible area, which is the grid height
		/// less the header and 25 pixels. With height 300, a 25-pixel header and 22-pixel rows, the
		/// limit is 250: eleven rows reach 242, and the twelfth reaches 264 and stops the count,
		/// giving 11 per page. Only existing rows are measured, so an empty grid gets 0.
		/// </summary>
		public static void CalculatePageSize(this DataGridView dgv)
		{
			int h = 0;
			int i = 0;
			int vis = dgv.Height - dgv.ColumnHeadersHeight - 25;
			foreach (DataGridViewRow r in dgv.Rows)
			{
				h += r.Height;
				if (h >= vis)
					break;
				i++;
			}
			dgv.ItemsPerPage = i;
		}

		/// <summary>
		/// The integer comparer is attached only for this sort and removed afterwards, so later
		/// sorts use the default comparison.
		/// </summary>
		public static void SortIntegerColumn(this DataGridView dgv, DataGridViewColumn column, ListSortDirection by)
		{
			dgv.SortCompare += SortCompareInt;
			dgv.CurrentCell = null;
			dgv.Sort(column, by);
			dgv.Update();
			dgv.SortCompare -= SortCompareInt;
		}
		/// <summary>
		/// If either value does not parse as an int, Handled stays false and the grid compares that
		/// pair in its own way.
		/// </summary>
		private static void SortCompareInt(object sender, DataGridViewSortCompareEventArgs e)
		{
			int a = 0;
			int b = 0;
			if (!int.TryParse(e.CellValue1.As<string>(), out a))
				return;
			if (!int.TryParse(e.CellValue2.As<string>(), out b))
				return;

			if (a == b) e.SortResult = 0;
			if (a > b) e.SortResult = 1;
			if (a < b) e.SortResult = -1;
			e.Handled = true;
		}
		/// <summary>
		/// Returns true for a row index outside the rows, such as -1 from a header click, when no
		/// row is current, or when the grid has no rows.
		/// </summary>
		public static bool SkipCellClick(this DataGridView dg, DataGridViewCellEventArgs e)
		{
			bool invalidCell = !e.RowIndex.Between(0, dg.Rows.Count - 1);
			bool nullNotPreviouslySelectedRow = dg.CurrentRow == null;
			bool noRows = dg.Rows.Count == 0;
			return invalidCell || nullNotPreviouslySelectedRow || noRows;
		}
		/// <summary>
		/// Returns one entry per row in row order, with each tag converted through As&lt;T&gt;.
		/// </summary>
		public static List<T> GetTags<T>(this DataGridViewRowCollection rows)
		{
			var tags = new List<T>();
			foreach (DataGridViewRow dr in rows)
				tags.Add(dr.Tag.As<T>());
			return tags;
		}
	}
}
