using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NStylePreviewUC.
	/// </summary>
	public class NStylePreviewUC : System.Windows.Forms.UserControl
	{
		#region Constructors

		public NStylePreviewUC()
		{
			this.components = null;

			InitializeComponent();

			// this turns on double buffering which reduces flicker considerably.
			SetStyle(ControlStyles.DoubleBuffer, true);
			// UserPaint and AllPaintingInWmPaint together with DoubleBuffer let all drawing go to
			// one buffer. Otherwise the background is erased separately, which causes flicker.
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.UserPaint, true);
			UpdateStyles ();
		}

		#endregion

		#region Private Fields

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#endregion

		#region Public Properties

		/// <summary>
		/// The base preview ignores the style it is given. Subclasses override this setter to draw
		/// it.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual Nevron.Utility.INAttribute Style
		{
			set { }
		}

		#endregion

		#region Protected Methos

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#endregion

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			// 
			// NStylePreviewUC
			// 
			this.Name = "NStylePreviewUC";
			this.Size = new System.Drawing.Size(75, 75);
		}
		#endregion
	}
}
