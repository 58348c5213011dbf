using System;
using Gizmox.WebGUI.Forms;
using MilaLia.Gizmox.Style;

namespace MilaLia.Gizmox
{
	/// <summary>
	/// Base for pop-up forms: like UserControlBase, it styles its control tree on load.
	/// </summary>
	public class FormBase : Form
	{
		public FormBase()
		{
			this.Load += FormBase_Load;
		}

		private void FormBase_Load(object sender, EventArgs e)
		{
			Styler.Apply(this);
		}
	}
}
