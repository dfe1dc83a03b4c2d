/*
 * A modal dialog that lets the user choose one of the given types and creates an instance of it.
 * The constructor fills the list with one item per type, showing a display name and image index
 * and keeping the Type itself in the item's Tag. On OK, or a left double-click in the list, the
 * selected item's Type is instantiated through Activator.CreateInstance. The new instance is
 * stored in NewObject, and the form closes with DialogResult.OK.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.Editors
{
	public class NAddObjectForm : Form
	{
		private System.Windows.Forms.Label label1;
		private Nevron.UI.WinForm.Controls.NButton ButtonCancel;
		private Nevron.UI.WinForm.Controls.NButton ButtonOK;
		/// <summary>
		/// Stays null until OK creates an instance, so callers read it only after the dialog
		/// returns OK.
		/// </summary>
		public object NewObject;

		public NAddObjectForm (string title , string objectsTitle , ImageList imageList , Type[] objectTypes)
		{
			InitializeComponent();

			this.Text = title;
			label1.Text = objectsTitle;

			NewObjectTypeListBox.ImageList = imageList;

			// Each entry adds one item in the same order, so objectTypes must not be null.
			for (int i = 0 ; i < objectTypes.Length ; i++)
			{
				Nevron.UI.WinForm.Controls.NListBoxItem item = new Nevron.UI.WinForm.Controls.NListBoxItem (Nevron.Utility.NNameConverter.TypeNameToName (objectTypes[i].ToString (), false , false));

				item.ImageIndex = Nevron.Utility.NImageIndexAttribute.GetImageIndexFromType (objectTypes[i]);
				item.Tag = objectTypes[i];

				NewObjectTypeListBox.Items.Add (item);
			}

			// Preselecting the first item lets OK create an object at once; with no types nothing
			// is selected and NewObject stays null.
			if ( NewObjectTypeListBox.Items.Count > 0 )
				NewObjectTypeListBox.SelectedIndex = 0;
		}

		#region IDisposable Members

		protected override void Dispose( bool disposing )
		{
			base.Dispose(disposing);
		}

		#endregion IDisposable Members

		private void OnButtonOk (object sender, System.EventArgs e)
		{
			if ( NewObjectTypeListBox.SelectedIndex != -1 )
			{
				Nevron.UI.WinForm.Controls.NListBoxItem item = (Nevron.UI.WinForm.Controls.NListBoxItem) NewObjectTypeListBox.SelectedItem;

				NewObject = Activator.CreateInstance ( ( Type ) item.Tag );

				this.DialogResult = DialogResult.OK;
				this.Close ();
			}
		}

		/// <summary>
		/// Wired to MouseDown, where Clicks of 2 with the left button marks a double-click; it
		/// reuses the OK path with null arguments, which OnButtonOk ignores.
		/// </summary>
		private void OnDblClick(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if ( e.Clicks == 2 && e.Button == MouseButtons.Left )
				OnButtonOk (null , null);
		}

		private void On_Load(object sender, System.EventArgs e)
		{
			Nevron.UI.WinForm.Controls.NUIManager.ApplyPalette(this);		
		}

		#region Windows Form Designer generated code




		private Nevron.UI.WinForm.Controls.NListBox NewObjectTypeListBox;
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.NewObjectTypeListBox = new Nevron.UI.WinForm.Controls.NListBox();
			this.label1 = new System.Windows.Forms.Label();
			this.ButtonCancel = new Nevron.UI.WinForm.Controls.NButton();
			this.ButtonOK = new Nevron.UI.WinForm.Controls.NButton();
			this.SuspendLayout();
			// 
			// NewObjectTypeListBox
			// 
			this.NewObjectTypeListBox.IntegralHeight = false;
			this.NewObjectTypeListBox.Location = new System.Drawing.Point(8, 24);
			this.NewObjectTypeListBox.Name = "NewObjectTypeListBox";
			this.NewObjectTypeListBox.Size = new System.Drawing.Size(250, 216);
			this.NewObjectTypeListBox.TabIndex = 1;
			this.NewObjectTypeListBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.OnDblClick);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(8, 8);
			this.label1.Name = "ObjectsTitleLabel";
			this.label1.Size = new System.Drawing.Size(119, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "Filters:";
			// 
			// ButtonCancel
			// 
			this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.ButtonCancel.Location = new System.Drawing.Point(184, 248);
			this.ButtonCancel.Name = "ButtonCancel";
			this.ButtonCancel.TabIndex = 3;
			this.ButtonCancel.Text = "Cancel";
			// 
			// ButtonOK
			// 
			this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.ButtonOK.Location = new System.Drawing.Point(104, 248);
			this.ButtonOK.Name = "ButtonOK";
			this.ButtonOK.TabIndex = 2;
			this.ButtonOK.Text = "OK";
			this.ButtonOK.Click += new System.EventHandler(this.OnButtonOk);
			// 
			// NAddObjectForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(264, 277);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.ButtonCancel);
			this.Controls.Add(this.ButtonOK);
			this.Controls.Add(this.NewObjectTypeListBox);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NAddObjectForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "NAddObjectForm";
			this.Load += new System.EventHandler(this.On_Load);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
