/*
 * Edits a solid color fill style with a color picker, plus buttons for material and image filters.
 * Every picker change is written into the base class's material as its ambient and diffuse color
 * and reported as a style change. A confirmed material edit copies the diffuse color back into the
 * picker.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;
using Nevron.Utility;

namespace Nevron.Editors
{
    public class NColorFillStyleEditorUC : NFillStyleEditorBaseUC
    {
        private NColorPicker colorPicker;
        private NButton materialButton;
        private NButton imageFiltersButton;
        private Container components = null;

        public NColorFillStyleEditorUC()
        {
            this.InitializeComponent();
            ((NCommandParent)this.colorPicker.ColorPane).ImageSize = new Size(20, 20);
            ((NCommandParent)this.colorPicker.ColorPane).CommandSize = new Size(20, 20);
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override INAttribute Style
        {
            get
            {
                NColorFillStyle fillStyle = new NColorFillStyle();
                base.ComposeFillStyle(fillStyle);
                return fillStyle;
            }
            set
            {
                // The value must be a non-null NColorFillStyle: any other type fails the cast, and
                // null fails when Color is read.
                NColorFillStyle fillStyle = (NColorFillStyle)value;
                this.colorPicker.Color = fillStyle.Color;
                base.DecomposeFillStyle(fillStyle);
            }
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
            this.colorPicker = new NColorPicker();
            this.materialButton = new NButton();
            this.imageFiltersButton = new NButton();
            base.SuspendLayout();
            this.colorPicker.Dock = DockStyle.Top;
            this.colorPicker.Location = new Point(0, 0);
            this.colorPicker.Name = "ColorPicker";
            this.colorPicker.Size = new Size(280, 0x150);
            this.colorPicker.TabIndex = 0;
            this.colorPicker.ColorChanged += new EventHandler(this.OnColorChanged);
            this.materialButton.Location = new Point(0, 0x158);
            this.materialButton.Name = "MaterialButton";
            this.materialButton.Size = new Size(80, 0x17);
            this.materialButton.TabIndex = 1;
            this.materialButton.Text = "Material...";
            this.materialButton.Click += new EventHandler(this.OnMaterialButtonClick);
            this.imageFiltersButton.Location = new Point(0x58, 0x158);
            this.imageFiltersButton.Name = "ImageFiltersButton";
            this.imageFiltersButton.Size = new Size(0x58, 0x17);
            this.imageFiltersButton.TabIndex = 2;
            this.imageFiltersButton.Text = "Image filters...";
            this.imageFiltersButton.Click += new EventHandler(this.OnImageFiltersButtonClick);
            base.Controls.Add(this.imageFiltersButton);
            base.Controls.Add(this.materialButton);
            base.Controls.Add(this.colorPicker);
            base.Name = "NColorFillStyleEditorUC";
            base.Size = new Size(280, 0x16f);
            base.Load += new EventHandler(this.OnEditorLoad);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Repeats the pane sizing from the constructor once the control has loaded.
        /// </summary>
        private void OnEditorLoad(object sender, EventArgs e)
        {
            ((NCommandParent)this.colorPicker.ColorPane).ImageSize = new Size(20, 20);
            ((NCommandParent)this.colorPicker.ColorPane).CommandSize = new Size(20, 20);
        }

        private void OnColorChanged(object sender, EventArgs e)
        {
            // Channels 0 to 255 are scaled to floats from 0 to 1; for example, R = 51 gives 0.2
            // and A = 255 gives 1.
            float red = ((float)this.colorPicker.Color.R) / 255f;
            float green = ((float)this.colorPicker.Color.G) / 255f;
            float blue = ((float)this.colorPicker.Color.B) / 255f;
            float alpha = ((float)this.colorPicker.Color.A) / 255f;
            this.m_MaterialStyle.SetAmbientDiffuse(red, green, blue, alpha);
            this.OnStyleChanged(sender, e);
        }

        private void OnMaterialButtonClick(object sender, EventArgs e)
        {
            // The picker is updated from the new diffuse color only when EditMaterialStyle returns
            // true.
            if (base.EditMaterialStyle(sender, e))
            {
                this.colorPicker.Color = this.m_MaterialStyle.Diffuse.Color;
            }
        }

        private void OnImageFiltersButtonClick(object sender, EventArgs e)
        {
            base.EditImageFilters(sender, e);
        }
    }
}
