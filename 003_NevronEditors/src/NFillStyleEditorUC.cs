/*
 * Fill style editor that lets the user switch among five fill style types. Each type is paired
 * with a default style instance and its own editor control. All entries are registered before the
 * label text is set and InitControls runs. A plain color fill is the default whenever a new style
 * has to be created.
 */
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Editors
{
    public class NFillStyleEditorUC : NTypeSelectorStyleEditorUC
    {
        private Container components = null;

        public NFillStyleEditorUC()
        {
            this.InitializeComponent();
            this.TypeSelectorInfos.Add(new NTypeSelectorInfo("Color", new NColorFillStyle(), new NColorFillStyleEditorUC()));
            this.TypeSelectorInfos.Add(new NTypeSelectorInfo("Gradient", new NGradientFillStyle(), new NGradientFillStyleEditorUC()));
            this.TypeSelectorInfos.Add(new NTypeSelectorInfo("Image", new NImageFillStyle(), new NImageFillStyleEditorUC()));
            this.TypeSelectorInfos.Add(new NTypeSelectorInfo("Hatch", new NHatchFillStyle(), new NHatchFillStyleEditorUC()));
            this.TypeSelectorInfos.Add(new NTypeSelectorInfo("Advanced Gradient", new NAdvancedGradientFillStyle(), new NAdvancedGradientFillStyleUC()));
            this.StyleLabel.Text = "Fill Style:";
            this.InitControls();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            base.Name = "NFillStyleEditorUC";
            base.Size = new Size(280, 320);
        }

        /// <summary>
        /// Color is also the first type registered in the constructor.
        /// </summary>
        protected override INAttribute CreateDefaultStyle()
        {
            return new NColorFillStyle();
        }
    }
}
