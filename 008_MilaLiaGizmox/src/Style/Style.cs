/*
 * Styles controls by convention. Styler finds the types in an assembly that implement IStyle,
 * makes one instance of each and runs them over a control and all its descendants. BaseStyle
 * applies default styles to controls of its type. It then treats each space-separated word in the
 * control's CustomTemplate as the name of one of its own non-public methods and calls that method
 * with the control. A marker word added to CustomTemplate lets Apply skip controls that are
 * already styled, while ForceApply styles them again.
 */
using System;
using System.Reflection;
using System.Text;
using System.Linq;
using System.Collections.Generic;
using MilaLia.Core.Extensions;
using Gizmox.WebGUI.Forms;

namespace MilaLia.Gizmox.Style
{
	public abstract class BaseStyle<T> where T : class, Control
	{
		private const string ALREADY_STYLED = "already_styled";
		protected abstract void ApplyDefaultStyles(T c);

		protected void Apply(Control c)
		{
			if (AlreadyStyled(c)) return;
			ForceApply(c);
		}

		protected void ForceApply(Control c)
		{
			if (!StylerValidFor(c)) return;
			var typedC = (T)c;
			ApplyDefaultStyles(typedC);
			ApplyNamedStyles(typedC);
			MarkAsStyled(typedC);
		}

		private bool StylerValidFor(Control c)
		{
			return c as T != null;
		}

		private bool AlreadyStyled(Control c)
		{
			return GetStylesOf(c).Contains(ALREADY_STYLED);
		}

		private string[] GetStylesOf(Control c)
		{
			// Empty words from repeated spaces are dropped.
			return c.CustomTemplate.Split(' ').Where(s => s.Trim() != "").ToArray();
		}

		/// <summary>
		/// Adds the marker only once, so repeated forced styling does not keep growing the
		/// template.
		/// </summary>
		private void MarkAsStyled(T c)
		{
			if (!GetStylesOf(c).Contains(ALREADY_STYLED))
				c.CustomTemplate += " " + ALREADY_STYLED;
		}

		private MethodInfo[] myMethods;
		private void ApplyNamedStyles(T c)
		{
			foreach (var methodName in GetStylesOf(c))
				TryInvokeMethod(methodName, c);
		}

		/// <summary>
		/// Methods are looked up once per styler and then matched without regard to case, so the
		/// word bold matches a method named Bold. The method is called with the control as its only
		/// argument, and words with no matching method are ignored.
		/// </summary>
		private void TryInvokeMethod(string methodName, T controlToStyle)
		{
			if (myMethods == null)
				myMethods = GetType().GetMethods(BindingFlags.NonPublic | BindingFlags.Instance);
			MethodInfo method = myMethods.FirstOrDefault(m => m.Name.ToLower() == methodName.ToLower());
			if (method != null)
				method.Invoke(this, new object[] { controlToStyle });
		}
	}

	public interface IStyle
	{
		void Apply(Control c);
		void ForceApply(Control c);
	}

	public static class Styler
	{
		private static Type IStyleInterface = typeof (IStyle);
		private static List<IStyle> stylers;

		/// <summary>
		/// Must be called before any styling; until then Apply and ForceApply do nothing.
		/// </summary>
		public static void EnableWith(Assembly ass)
		{
			InitializeStylers(ass);
		}

		/// <summary>
		/// The root is styled first. Below it, each control's children are styled before the
		/// control itself.
		/// </summary>
		internal static void Apply(Control theForm)
		{
			if(stylers == null) return;
			stylers.ForEach(s => s.Apply(theForm));
			ApplyRecursion(theForm);
		}

		private static void ApplyRecursion(Control theForm)
		{
			foreach (Control c in theForm.Controls)
			{
				if (c.HasChildren) ApplyRecursion(c);
				stylers.ForEach(s => s.Apply(c));
			}
		}

		public static void ForceApply(Control control)
		{
			if (stylers == null) return;
			stylers.ForEach(s => s.ForceApply(control));
			ForceApplyRecursion(control);
		}

		private static void ForceApplyRecursion(Control theForm)
		{
			foreach (Control c in theForm.Controls)
			{
				if (c.HasChildren) ForceApplyRecursion(c);
				stylers.ForEach(s => s.ForceApply(c));
			}
		}

		public static string ListStylers()
		{
			string sMethodTemplate = "{0}.{1}.{2}";
			StringBuilder report = new StringBuilder();
			foreach (var s in stylers)
			{
				Type sType = s.GetType();
				List<MethodInfo> methodInfos = sType.GetMethods(BindingFlags.NonPublic | BindingFlags.Instance).ToList();
				methodInfos.ForEach(m => report.AppendLine(sMethodTemplate.FormatWith(sType.Namespace, sType.Name, m.Name)));
			}
			return report.ToString();
		}

		/// <summary>
		/// Stylers run in ascending order of StyleDepth. Loader errors are gathered into one
		/// exception whose message lists each loader exception.
		/// </summary>
		private static void InitializeStylers(Assembly ass)
		{
			stylers = new List<IStyle>();
			try
			{
				var current = ass.GetImplementors(IStyleInterface);
				foreach (Type validator in current.OrderBy(i => StyleDepth(i)))
					stylers.Add(Activator.CreateInstance(validator) as IStyle);
			}
			catch (ReflectionTypeLoadException ex)
			{
				var loaderErrors = String.Join("\r\n", ex.LoaderExceptions.Select(x => x.Message));
				throw new Exception("ReflectionTypeLoadException" + ex.Message + "\r\n" + loaderErrors);
			}
		}

		/// <summary>
		/// Gives 0 when the base type has no generic arguments; otherwise gives the depth that
		/// Types.InheritanceDepth reports for its first argument.
		/// </summary>
		private static int StyleDepth(Type t)
		{
			var tArgs = t.BaseType.GetGenericArguments();
			return tArgs.Length == 0 ? 0 : Types.InheritanceDepth(tArgs[0]);
		}
	}
}
