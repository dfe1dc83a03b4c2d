/*
 * Serves as the base UserControl for property pages. Its constructor turns on double-buffered user
 * painting and transparent back-color support. It holds a description string and offers virtual
 * hooks that derived pages override: defaults, content loading, save and load buttons, and edit
 * commit. By default these hooks do nothing, and both button queries return false. OnLoad calls
 * LoadContent only when the page is not in design mode.
 */
#region Using directives

using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

#endregion

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for NPropertyPage.
	/// </summary>
	[ToolboxItem(false)]
	public class NPropertyPage : UserControl
	{
		#region Fields
		
		internal protected string m_sDescription;
		#endregion
		#region Constructors

		public NPropertyPage()
		{

            SetStyle(ControlStyles.UserPaint, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            // Needed before BackColor can be Color.Transparent; without this style, WinForms
            // throws ArgumentException on that assignment.
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			
			m_sDescription	 = "";

		}
		#endregion

		#region Methods

		internal void SetPaletteHelper(NPalette palette)
		{
			// Applies the palette to the whole top-level form when the page is hosted; an
			// unparented page gets it applied to itself only.
			Control c = TopLevelControl;
			if (c == null)
				c = this;

			NUIManager.ApplyPalette(c, palette);
		}
		internal protected virtual NPalette GetPalette()
		{
			return NUIManager.m_Palette;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Gets or sets the description.
		/// </summary>
		/// <value>The description.</value>
		[Category("Nevron.PropertyPage")]
		[DefaultValue("")]
		[Description("Gets or sets the description for the property page.")]
		public string Description
		{
			get{return this.m_sDescription;}
			set{this.m_sDescription = value;}
		}
		#endregion

		#region Protected Methods
		public virtual void SetDefaults()
		{}
		internal protected virtual void LoadContent()
		{}
		internal protected virtual bool ShowSaveButton()
		{
			return false;
		}
		internal protected virtual bool ShowLoadButton()
		{
			return false;
		}
		public virtual void OnSaveButton()
		{}
		public virtual void OnEditCommited()
		{}
		internal protected virtual void LoadFromFile()
		{}
		#endregion

		#region Protected Overrides
		/// <summary>
		/// Called when [load].
		/// </summary>
		/// <param name="e">The <see cref="T:System.EventArgs"/> instance containing the event data.</param>
		protected override void OnLoad(EventArgs e)
		{
			// Load handlers run first. LoadContent is skipped when the page is sited in a
			// designer, so no runtime content is loaded at design time.
			base.OnLoad(e);
	
			// initialize the content
			if (!DesignMode)
				LoadContent();
					
		}
		#endregion

		#region Protected Properties

		public bool TransparentBackground
		{
			get { return this.BackColor == System.Drawing.Color.Transparent; }
			// Turning transparency off copies the parent's current back color, or
			// SystemColors.Control when there is no parent. The getter is true only for exactly
			// Color.Transparent.
			set{ BackColor = value ? System.Drawing.Color.Transparent : (Parent == null ? System.Drawing.SystemColors.Control : Parent.BackColor) ;}
		}

		#endregion

		private void InitializeComponent()
		{
			// 
			// NPropertyPage
			// 
			this.Name = "NPropertyPage";
			this.Size = new System.Drawing.Size(232, 150);

		}
   }
}
