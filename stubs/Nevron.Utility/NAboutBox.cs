// Stands in for Nevron.Utility.NAboutBox (outside library): the about box that shows a product's name, edition,
// logo, build and the versions of its assemblies.
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace Nevron.Utility
{
	public class NAboutBox : Form
	{
		public NAboutBox()
		{
			Text = "About";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			StartPosition = FormStartPosition.CenterScreen;
			MinimizeBox = MaximizeBox = ShowInTaskbar = false;
			ClientSize = new Size(360, 240);

			m_Logo.SetBounds(10, 10, 340, 60);
			m_Logo.SizeMode = PictureBoxSizeMode.Zoom;
			m_Info.SetBounds(10, 80, 340, 115);
			Button ok = new Button();
			ok.Text = "OK";
			ok.DialogResult = DialogResult.OK;
			ok.SetBounds(275, 205, 75, 25);
			AcceptButton = CancelButton = ok;
			Controls.AddRange(new Control[] { m_Logo, m_Info, ok });
		}

		public string ProductText { get; set; }
		public ProductType ProductType { get; set; }
		public Image ProductLogo
		{
			get { return m_Logo.Image; }
			set { m_Logo.Image = value; }
		}
		public Assembly[] ProductAssemblies { get; set; }
		public string Build { get; set; }

		protected override void OnLoad(EventArgs e)
		{
			string text = ProductText + " (" + ProductType + ")" + Environment.NewLine + "Build: " + Build;
			foreach (Assembly a in ProductAssemblies ?? new Assembly[0])
				text += Environment.NewLine + a.GetName().Name + " " + a.GetName().Version;
			m_Info.Text = text;
			base.OnLoad(e);
		}

		readonly PictureBox m_Logo = new PictureBox();
		readonly Label m_Info = new Label();
	}
}
