/*
 * Extension methods for list views that move or add items and read column widths.
 */
using System.Collections.Generic;
using Gizmox.WebGUI.Forms;

namespace MilaLia.Gizmox.Extensions
{
	public static class ListViews
	{
		/// <summary>
		/// toLine is the position after the removal, as with the grid row move.
		/// </summary>
		public static void MoveItem(this ListView lv, int fromLine, int toLine)
		{
			var from = lv.Items[fromLine];
			lv.Items.RemoveAt(fromLine);
			lv.Items.Insert(toLine, from);
		}

		public static void AddItem(this ListView lv, params string[] values)
		{
			var lvi = new ListViewItem(values);
			lv.Items.Add(lvi);
			lv.Update();
		}
		/// <summary>
		/// Returns the widths in column order, or an empty list when there are no columns.
		/// </summary>
		public static List<int> SaveColumnWidths(this ListView lv)
		{
			int n = lv.Columns.Count;
			var result = new List<int>();
			if (n == 0)
				return result;

			for (int i = 0; i < n; i++)
				result.Add(lv.Columns[i].Width);
			return result;
		}
	}
}
