using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.UI;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor for NFrameStyle.
	/// </summary>
	public class NFrameStyleEditorUC : NTypeSelectorStyleEditorUC
	{
        #region Constructors

        /// <summary>
        /// Default constructor
        /// </summary>
        public NFrameStyleEditorUC()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			
			// Register the type selector infos
			TypeSelectorInfos.Add(new NTypeSelectorInfo("Standard", new NStandardFrameStyle(), new NStandardFrameStyleEditorUC()));
			// The order of registration sets the order in the type selector. "Standard" is first
			// and matches CreateDefaultStyle.
			TypeSelectorInfos.Add(new NTypeSelectorInfo("Image", new NImageFrameStyle(), new NImageFrameStyleEditorUC()));
			
			// The label is set after InitializeComponent, so it overrides any designer text on the
			// base class label.
			StyleLabel.Text = "Frame Style:";
			// InitControls runs after both infos are registered, so the selector is built from the
			// full list.
			InitControls();
		}

        #endregion

        #region Protected Methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

        /// <summary>
        /// Factory method for creation of new attribute of a default type
        /// </summary>
        protected override INAttribute CreateDefaultStyle()
        {
            // Used when no style is given. It must be a type that is registered above, or no
            // editor will match it.
            return new NStandardFrameStyle();
        }

        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
		{
            this.Name = "NFrameStyleEditorUC";
            this.Size = new System.Drawing.Size(280, 328);
        }
        #endregion
    }
}
