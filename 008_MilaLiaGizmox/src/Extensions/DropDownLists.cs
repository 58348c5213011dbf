/*
 * Extension methods that bind combo boxes to data through a display member and a value member, and
 * that filter repeated selection events.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq.Expressions;
using MilaLia.Core.Extensions;
using Gizmox.WebGUI.Forms;
using EnumExt = MilaLia.Core.Extensions.Enums;

namespace MilaLia.Gizmox.Extensions
{
	public static class DropDownLists
	{
		/// <summary>
		/// The table must have columns named Key and Value.
		/// </summary>
		public static void BindToKeyValueDt(this ComboBox combo, DataTable dt)
		{
			combo.ValueMember = "Key";
			combo.DisplayMember = "Value";
			combo.DataSource = dt;
		}

		public static void BindToEnum<T>(this ComboBox combo)
		{
			combo.BindToKeyValueDt(EnumExt.AsDataTable<T>());
		}

		/// <summary>
		/// The Value column holds the shown text and Key holds the bool, so the selected value is
		/// true for Sim and false for Não.
		/// </summary>
		public static void BindToSimNao(this ComboBox combo)
		{
			var dt = new DataTable();
			dt.Columns.Add("Value", typeof (string));
			dt.Columns.Add("Key", typeof (bool));

			dt.Rows.Add("Sim", true);
			dt.Rows.Add("Não", false);

			combo.ValueMember = "Key";
			combo.DisplayMember = "Value";
			combo.DataSource = dt;
		}

		/// <summary>
		/// The member names are taken from the two expressions through GetExpressionName.
		/// </summary>
		public static void BindTo<Titems, Tdisplay, Tvalue>(this ComboBox combo, IEnumerable<Titems> items, Expression<Func<Titems, Tdisplay>> displayProperty, Expression<Func<Titems, Tvalue>> valueProperty)
		{
			combo.DisplayMember = displayProperty.GetExpressionName<Titems, Tdisplay>();
			combo.ValueMember = valueProperty.GetExpressionName<Titems, Tvalue>();
			combo.DataSource = items;
		}

		/// <summary>
		/// Returns true when nothing is selected, when the value is not a T, or when it equals, by
		/// object ==, the value stored in Tag by the previous call. It then stores the current
		/// value in Tag, so Tag is taken over for this purpose.
		/// </summary>
		public static bool SkipSelectedValueChanged<T>(this ComboBox combo)
		{
			if (combo.SelectedItem == null) return true;
			if (!(combo.SelectedValue is T)) return true;
			var skip = combo.SelectedValue == combo.Tag;
			combo.Tag = combo.SelectedValue;
			return skip;
		}
	}
}
