/*
 * A 99 by 111 user control holding one bordered picture box, docked to the top, with its image
 * stretched. MostraFoto shows the image set through FotoParaControlo, or hides the box when none
 * is set. A double-click on the picture is passed on as DuploClick.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Gizmox.WebGUI.Common.Resources;
using PictureBox = Gizmox.WebGUI.Forms.PictureBox;

namespace MilaLia.Gizmox.XP
{
	public class Foto : global::Gizmox.WebGUI.Forms.UserControl
	{
		private PictureBox PictFoto;

		/// <summary>
		/// Can only be set from outside, and the image is shown only when MostraFoto is called.
		/// </summary>
		public ResourceHandle FotoParaControlo { private get; set; }
		public event EventHandler DuploClick;
		
		public void MostraFoto()
		{
			if (FotoParaControlo == null) PictFoto.Visible = false;
			else { PictFoto.Image = FotoParaControlo; PictFoto.Visible = true; }
		}

		/// <summary>
		/// Raised with the picture box as sender and with new empty event args.
		/// </summary>
		private void OnDuploClick(object sender, EventArgs e)
		{
			if (DuploClick != null)
				DuploClick(sender, new EventArgs());
		}

		private System.ComponentModel.IContainer components = null;

		public Foto()
		{
			this.SuspendLayout();
			this.PictFoto =
				new global::Gizmox.WebGUI.Forms.PictureBox
				{
					BorderStyle = global::Gizmox.WebGUI.Forms.BorderStyle.FixedSingle,
					Dock = global::Gizmox.WebGUI.Forms.DockStyle.Top,
					Location = new Point(0, 0),
					Name = "PictFoto",
					SizeMode = global::Gizmox.WebGUI.Forms.PictureBoxSizeMode.StretchImage,
					TabIndex = 0
				};
			this.PictFoto.DoubleClick += OnDuploClick;
			this.Controls.Add(this.PictFoto);
			this.Size = new System.Drawing.Size(99, 111);
			this.ClientSize = new Size(99, 111);
			this.ResumeLayout(false);
		}

		protected override void Dispose(bool disposing)
		{
			// Detaches the double-click handler before the base disposal.
			this.PictFoto.DoubleClick -= OnDuploClick;
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
