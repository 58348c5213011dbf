/*
 * Extension methods that walk a control tree to dispose or find controls, read the caller's
 * address from the request, and set focus. The searches check the starting control itself before
 * its children and go depth first.
 */
using System.Collections.Generic;
using System.Linq;
using Gizmox.WebGUI.Common.Interfaces;
using Gizmox.WebGUI.Forms;

namespace MilaLia.Gizmox.Extensions
{
	public static class General
	{
		/// <summary>
		/// Disposes each descendant after that descendant's own children; the control itself is not
		/// disposed.
		/// </summary>
		public static void DisposeChildren(this Control control)
		{
			foreach (Control child in control.Controls)
			{
				if (child.HasChildren) DisposeChildren(child);
				child.Dispose();
			}
		}

		/// <summary>
		/// Instead of an address, returns a marker string naming the first missing link in the
		/// chain, such as no_context when the control has no context.
		/// </summary>
		public static string GetCallerIP(this Control control)
		{
			if (control == null) return "no_control";
			if (control.Context == null) return "no_context";
			if (control.Context.HttpContext == null) return "no_httpcontext";
			if (control.Context.HttpContext.Request == null) return "no_request";
			return control.Context.HttpContext.Request.UserHostAddress;
		}

		/// <summary>
		/// Collects every match: the parent first, then each child's subtree in order.
		/// </summary>
		public static List<T> FindControls<T>(this Control parent) where T : class, Control
		{
			var result = new List<T>();
			var typedControl = parent as T;
			if (typedControl != null) result.Add(typedControl);
			if (!parent.HasChildren) return result;
			foreach (Control child in parent.Controls)
			{
				var childResult = child.FindControls<T>();
				if (childResult.Any()) result.AddRange(childResult);
			}
			return result;
		}

		/// <summary>
		/// Returns the first match found depth first, or null when there is none.
		/// </summary>
		public static T FindControl<T>(this Control parent) where T : class, Control
		{
			var typedControl = parent as T;
			if (typedControl != null) return typedControl;
			if (!parent.HasChildren) return default(T);
			foreach (Control child in parent.Controls)
			{
				var childResult = child.FindControl<T>();
				if (childResult != null) return childResult;
			}
			return default(T);
		}

		/// <summary>
		/// The name must match exactly, including case. A control of type T with another name is
		/// passed over, but its children are still searched.
		/// </summary>
		public static T FindControl<T>(this Control parent, string controlName) where T : class, Control
		{
			var typedControl = parent as T;
			if (typedControl != null)
				if (typedControl.Name == controlName)
					return typedControl;
			if (!parent.HasChildren) return default(T);
			foreach (Control child in parent.Controls)
			{
				var childResult = child.FindControl<T>(controlName);
				if (childResult != null) return childResult;
			}
			return default(T);
		}

		/// <summary>
		/// The control must be on a form. Besides calling Focus, this tells the application context
		/// that the control is focused, when the form's context provides one.
		/// </summary>
		public static void FocusSure(this Control control)
		{
			Form frm = control.Form;
			var ctxt = frm.Context as IApplicationContext;
			control.Focus();
			if (ctxt != null) ctxt.SetFocused(control, true);
		}

	}
}
