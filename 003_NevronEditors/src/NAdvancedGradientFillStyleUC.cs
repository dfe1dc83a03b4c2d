/*
 * Edits advanced gradient fill styles through a gallery of gradient panels shown in a scrollable
 * image selector. A combo box switches the gallery between the user's custom gradients (index 0)
 * and a predefined scheme. A toolbar adds, copies, edits, deletes and zooms panels. Selection,
 * scheme and panel changes all end in OnSelectedItemChanged, which syncs the alias box, raises the
 * style-changed notification and refreshes the enabled commands. The Style property reads and
 * writes the selector's selected gradient and passes it through the base class's ComposeFillStyle
 * and DecomposeFillStyle, while the three buttons call the base class's edit methods.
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
    public class NAdvancedGradientFillStyleUC : NTextureFillStyleEditorUC
    {
        private NTextBox aliasTextBox;
        private NGroupBox previewGroupBox;
        private NScrollableImageSelector scrollableImageSelector;
        private NComboBox predefinedComboBox;
        private Label predefinedLabel;
        /// <summary>
        /// Holds the panels, the current selection and the CustomAdvancedGradients list;
        /// scrollableImageSelector displays it and handles zooming.
        /// </summary>
        private NAdvancedGradientSelector gradientSelector;
        private Label label1;
        private NToolbar managerToolbar;
        private NCommand editCommand;
        private NCommand deleteCommand;
        private NCommand zoomInCommand;
        private NCommand zoomOutCommand;
        private NCommand newCommand;
        private NButton textureFillStyleButton;
        private NButton materialButton;
        private NButton imageFiltersButton;
        private Container components = null;

        /// <summary>
        /// InitializeComponent must run first because the combo box and scrollable selector used
        /// below are created there, and InitializeToolbar parents the toolbar to the preview group
        /// box.
        /// </summary>
        public NAdvancedGradientFillStyleUC()
        {
            this.InitializeComponent();
            this.InitializeToolbar();
            this.gradientSelector = new NAdvancedGradientSelector();
            // Index 0 is the custom gallery, and every later entry is cast to a scheme as index
            // minus one in OnPredefinedSelectedIndexChanged, so this order must match the scheme
            // enumeration: Sunset at index 8 loads scheme value 7.
            foreach (string item in new string[] { "Custom", "WhiteOnBlack", "WhiteOnRed", "WhiteOnGreen", "WhiteOnBlue", "Red", "Green", "Blue", "Sunset", "NightFall1", "NightFall2", "Ocean1", "Ocean2", "Ocean3", "Ocean4", "CalmWater1", "CalmWater2", "Desert1", "Desert2", "Fire1", "Fire2", "Fog1", "Fog2", "Mahogany1", "Mahogany2" })
            {
                this.predefinedComboBox.Items.Add(item);
            }
            this.gradientSelector = new NAdvancedGradientSelector();
            // Selector events feed OnSelectedItemChanged, which keeps the alias box and the
            // command states in step with the selection.
            this.gradientSelector.SelectedItemChanged += new EventHandler(this.OnSelectedItemChanged);
            this.scrollableImageSelector.ImageSelector = this.gradientSelector;
            // Set last: moving the combo box from no selection to 0 raises SelectedIndexChanged,
            // so OnPredefinedSelectedIndexChanged loads the custom gallery, and that needs the
            // selector already created, wired and attached above.
            this.predefinedComboBox.SelectedIndex = 0;
        }

        /// <summary>
        /// The selector's gallery is saved before the base class saves its own settings.
        /// </summary>
        public override void SaveRegistryInformation()
        {
            this.gradientSelector.SaveGallery();
            base.SaveRegistryInformation();
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override INAttribute Style
        {
            // With nothing selected, a default gradient is returned instead of null. The base
            // parts are composed into the same instance that is returned.
            get
            {
                NAdvancedGradientFillStyle selectedAdvancedGradientDescription = this.gradientSelector.SelectedAdvancedGradientDescription;
                if (selectedAdvancedGradientDescription == null)
                {
                    selectedAdvancedGradientDescription = new NAdvancedGradientFillStyle();
                }
                base.ComposeFillStyle(selectedAdvancedGradientDescription);
                return selectedAdvancedGradientDescription;
            }
            // A null value is replaced by a default gradient. Any other value must be an
            // NAdvancedGradientFillStyle, or the cast throws InvalidCastException.
            set
            {
                NAdvancedGradientFillStyle advancedGradientDescription;
                if (value == null)
                {
                    advancedGradientDescription = new NAdvancedGradientFillStyle();
                }
                else
                {
                    advancedGradientDescription = (NAdvancedGradientFillStyle)value;
                }
                this.gradientSelector.SelectedAdvancedGradientDescription = advancedGradientDescription;
                // The selection is pushed first, so this call reads the new panel's alias and
                // raises the style change. The base parts are applied afterwards.
                this.OnSelectedItemChanged(null, null);
                base.DecomposeFillStyle(advancedGradientDescription);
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
            this.aliasTextBox = new NTextBox();
            this.previewGroupBox = new NGroupBox();
            this.scrollableImageSelector = new NScrollableImageSelector();
            this.predefinedComboBox = new NComboBox();
            this.predefinedLabel = new Label();
            this.label1 = new Label();
            this.textureFillStyleButton = new NButton();
            this.materialButton = new NButton();
            this.imageFiltersButton = new NButton();
            this.previewGroupBox.SuspendLayout();
            base.SuspendLayout();
            this.aliasTextBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.aliasTextBox.ErrorMessage = null;
            this.aliasTextBox.Location = new Point(80, 0x120);
            this.aliasTextBox.Name = "AGAliasTextBox";
            this.aliasTextBox.Size = new Size(0xc0, 20);
            this.aliasTextBox.TabIndex = 2;
            this.aliasTextBox.Text = "";
            this.aliasTextBox.TextChanged += new EventHandler(this.OnAliasTextChanged);
            this.previewGroupBox.Controls.Add(this.scrollableImageSelector);
            this.previewGroupBox.Dock = DockStyle.Top;
            this.previewGroupBox.ImageIndex = 0;
            this.previewGroupBox.Location = new Point(0, 0);
            this.previewGroupBox.Name = "AGPreviewGroupBox";
            this.previewGroupBox.Size = new Size(280, 280);
            this.previewGroupBox.TabIndex = 0;
            this.previewGroupBox.TabStop = false;
            this.previewGroupBox.Text = "Gallery";
            this.scrollableImageSelector.AutoScroll = true;
            this.scrollableImageSelector.Dock = DockStyle.Fill;
            this.scrollableImageSelector.ImageSelector = null;
            this.scrollableImageSelector.Location = new Point(3, 0x10);
            this.scrollableImageSelector.Name = "ScollableImageSelector";
            this.scrollableImageSelector.Size = new Size(0x112, 0x105);
            this.scrollableImageSelector.TabIndex = 0;
            this.predefinedComboBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.predefinedComboBox.Location = new Point(80, 0x138);
            this.predefinedComboBox.Name = "PredefinedAGComboBox";
            this.predefinedComboBox.Size = new Size(0xc0, 0x15);
            this.predefinedComboBox.TabIndex = 4;
            this.predefinedComboBox.SelectedIndexChanged += new EventHandler(this.OnPredefinedSelectedIndexChanged);
            this.predefinedLabel.Location = new Point(8, 0x138);
            this.predefinedLabel.Name = "label9";
            this.predefinedLabel.Size = new Size(0x40, 0x15);
            this.predefinedLabel.TabIndex = 3;
            this.predefinedLabel.Text = "Predefined:";
            this.predefinedLabel.TextAlign = ContentAlignment.MiddleLeft;
            this.label1.Location = new Point(8, 0x120);
            this.label1.Name = "label1";
            this.label1.Size = new Size(0x40, 0x16);
            this.label1.TabIndex = 1;
            this.label1.Text = "Alias:";
            this.label1.TextAlign = ContentAlignment.MiddleLeft;
            this.textureFillStyleButton.Location = new Point(0xb8, 0x158);
            this.textureFillStyleButton.Name = "TextureFillStyleButton";
            this.textureFillStyleButton.Size = new Size(0x60, 0x17);
            this.textureFillStyleButton.TabIndex = 7;
            this.textureFillStyleButton.Text = "Texture fill style...";
            this.textureFillStyleButton.Click += new EventHandler(this.OnTextureFillStyleButtonClick);
            this.materialButton.Location = new Point(0, 0x158);
            this.materialButton.Name = "MaterialButton";
            this.materialButton.Size = new Size(80, 0x17);
            this.materialButton.TabIndex = 5;
            this.materialButton.Text = "Material...";
            this.materialButton.Click += new EventHandler(this.OnMaterialButtonClick);
            this.imageFiltersButton.Location = new Point(0x58, 0x158);
            this.imageFiltersButton.Name = "ImageFiltersButton";
            this.imageFiltersButton.Size = new Size(0x58, 0x17);
            this.imageFiltersButton.TabIndex = 6;
            this.imageFiltersButton.Text = "Image filters...";
            this.imageFiltersButton.Click += new EventHandler(this.OnImageFiltersButtonClick);
            base.Controls.Add(this.aliasTextBox);
            base.Controls.Add(this.imageFiltersButton);
            base.Controls.Add(this.textureFillStyleButton);
            base.Controls.Add(this.materialButton);
            base.Controls.Add(this.label1);
            base.Controls.Add(this.previewGroupBox);
            base.Controls.Add(this.predefinedComboBox);
            base.Controls.Add(this.predefinedLabel);
            base.Name = "NAdvancedGradientFillStyleUC";
            base.Size = new Size(280, 0x16f);
            this.previewGroupBox.ResumeLayout(false);
            base.ResumeLayout(false);
        }

        /// <summary>
        /// Typed alias text goes straight into the selected panel; with no selection the text is
        /// ignored.
        /// </summary>
        private void OnAliasTextChanged(object sender, EventArgs e)
        {
            NAdvancedGradientImagePanel selectedPanel = (NAdvancedGradientImagePanel)this.gradientSelector.SelectedPanel;
            if (selectedPanel != null)
            {
                selectedPanel.Alias = this.aliasTextBox.Text;
            }
        }

        /// <summary>
        /// Each command is tested on its own. UpdateCommandsState runs at the end, so enabling
        /// reflects the new selection, zoom level and gallery contents.
        /// </summary>
        private void OnToolbarCommandClick(object sender, CommandEventArgs e)
        {
            if (e.Command == this.zoomInCommand)
            {
                this.scrollableImageSelector.ZoomIn();
            }
            if (e.Command == this.zoomOutCommand)
            {
                this.scrollableImageSelector.ZoomOut();
            }
            if (e.Command == this.deleteCommand)
            {
                int selectedPanelIndex = this.gradientSelector.SelectedPanelIndex;
                if (selectedPanelIndex != -1)
                {
                    // The same index removes both the displayed panel and the
                    // CustomAdvancedGradients entry. Delete is enabled only in Custom mode (see
                    // UpdateCommandsState).
                    this.gradientSelector.DeletePanel(selectedPanelIndex);
                    this.gradientSelector.CustomAdvancedGradients.RemoveAt(selectedPanelIndex);
                }
            }
            if (e.Command == this.newCommand)
            {
                // In a predefined scheme, New acts as Add to Custom. The selected panel's gradient
                // is copied into a new panel that goes into CustomAdvancedGradients only, not into
                // the panels now shown, so the displayed scheme stays unchanged.
                if (this.predefinedComboBox.SelectedIndex != 0)
                {
                    NAdvancedGradientImagePanel selectedPanel = (NAdvancedGradientImagePanel)this.gradientSelector.SelectedPanel;
                    if (selectedPanel != null)
                    {
                        NAdvancedGradientImagePanel customCopy = new NAdvancedGradientImagePanel(this.gradientSelector, 4, selectedPanel.AdvancedGradientDescription);
                        customCopy.StoreInGallery = true;
                        this.gradientSelector.CustomAdvancedGradients.Add(customCopy);
                    }
                }
                else
                {
                    // In Custom mode, a default-gradient panel is added to both the saved list and
                    // the display. The panels are re-laid out, the new last panel is selected and
                    // announced through OnSelectedItemChanged, and the selector repaints.
                    NAdvancedGradientImagePanel newPanel = new NAdvancedGradientImagePanel(this.gradientSelector, 4, new NAdvancedGradientFillStyle());
                    newPanel.StoreInGallery = true;
                    this.gradientSelector.CustomAdvancedGradients.Add(newPanel);
                    this.gradientSelector.Panels.Add(newPanel);
                    this.gradientSelector.RearrangePanels();
                    this.gradientSelector.SelectedPanelIndex = this.gradientSelector.Panels.Count - 1;
                    this.OnSelectedItemChanged(null, null);
                    this.gradientSelector.SmartInvalidate();
                }
            }
            if (e.Command == this.editCommand)
            {
                // Edit is enabled only with a selection in Custom mode. The dialog works on a
                // clone, so Cancel leaves the panel's gradient unchanged; on OK, the result, alias
                // and gallery flag are copied back.
                NAdvancedGradientEditor editorForm = new NAdvancedGradientEditor();
                NAdvancedGradientImagePanel panel = (NAdvancedGradientImagePanel)this.gradientSelector.SelectedPanel;
                editorForm.AdvancedGradientDescription = (NAdvancedGradientFillStyle)panel.AdvancedGradientDescription.Clone();
                editorForm.StartPosition = FormStartPosition.CenterParent;
                editorForm.Alias = panel.Alias;
                editorForm.StoreInGallery = panel.StoreInGallery;
                if (editorForm.ShowDialog() == DialogResult.OK)
                {
                    panel.AdvancedGradientDescription = editorForm.AdvancedGradientDescription;
                    panel.Alias = editorForm.Alias;
                    panel.StoreInGallery = editorForm.StoreInGallery;
                    // After the new values are copied in, the panel is cleared and the alias box
                    // updated. OnSelectedItemChanged then reports the style change, and the
                    // selector is invalidated to repaint.
                    panel.Clear();
                    this.aliasTextBox.Text = editorForm.Alias;
                    this.OnSelectedItemChanged(null, null);
                    this.gradientSelector.SmartInvalidate();
                }
            }
            this.UpdateCommandsState();
        }

        /// <summary>
        /// Edit, Delete and the alias box need a selected panel in Custom mode, so predefined
        /// panels cannot be changed through them.
        /// </summary>
        private void UpdateCommandsState()
        {
            bool hasSelection = this.gradientSelector.SelectedPanel != null;
            this.editCommand.Enabled = hasSelection && (this.predefinedComboBox.SelectedIndex == 0);
            this.deleteCommand.Enabled = hasSelection && (this.predefinedComboBox.SelectedIndex == 0);
            this.aliasTextBox.Enabled = hasSelection && (this.predefinedComboBox.SelectedIndex == 0);
            // A disabled alias box is emptied so it does not keep showing text while it cannot be
            // edited.
            if (!this.aliasTextBox.Enabled)
            {
                this.aliasTextBox.Text = "";
            }
            // Zoom buttons follow the scrollable selector's zoom limits and stay off when nothing
            // is selected.
            this.zoomInCommand.Enabled = hasSelection && this.scrollableImageSelector.CanZoomIn();
            this.zoomOutCommand.Enabled = hasSelection && this.scrollableImageSelector.CanZoomOut();
            // New is always available in Custom mode. In a predefined scheme it needs a selected
            // panel to copy.
            this.newCommand.Enabled = (hasSelection && (this.predefinedComboBox.SelectedIndex != 0)) || (this.predefinedComboBox.SelectedIndex == 0);
        }

        /// <summary>
        /// Called with null arguments by other handlers as well as by the selector's event. The
        /// alias box enabled here may be disabled again by UpdateCommandsState in a predefined
        /// scheme.
        /// </summary>
        private void OnSelectedItemChanged(object sender, EventArgs e)
        {
            NAdvancedGradientImagePanel selectedPanel = (NAdvancedGradientImagePanel)this.gradientSelector.SelectedPanel;
            if (selectedPanel != null)
            {
                this.aliasTextBox.Enabled = true;
                this.aliasTextBox.Text = selectedPanel.Alias;
            }
            else
            {
                this.aliasTextBox.Enabled = false;
                this.aliasTextBox.Text = "";
            }
            this.OnStyleChanged(sender, e);
            this.UpdateCommandsState();
        }

        /// <summary>
        /// The previous selection index survives the reload and is clamped to the new panel count:
        /// index 10 in a 4-panel scheme becomes 3. If nothing was selected or the gallery is empty,
        /// the index stays negative and no selection is set.
        /// </summary>
        private void OnPredefinedSelectedIndexChanged(object sender, EventArgs e)
        {
            int selectedPanelIndex = this.gradientSelector.SelectedPanelIndex;
            int selectedIndex = this.predefinedComboBox.SelectedIndex;
            if (selectedIndex == 0)
            {
                this.gradientSelector.LoadGradientsInSelector(true, 0);
                // The New command's tooltip follows its two roles: creating a panel in Custom
                // mode, copying one from a scheme.
                this.newCommand.Properties.Tooltip = "New";
            }
            else
            {
                this.gradientSelector.LoadGradientsInSelector(false, (AdvancedGradientScheme)(selectedIndex - 1));
                this.newCommand.Properties.Tooltip = "Add to Custom";
            }
            if (selectedPanelIndex >= this.gradientSelector.Panels.Count)
            {
                selectedPanelIndex = this.gradientSelector.Panels.Count - 1;
            }
            if (selectedPanelIndex >= 0)
            {
                this.gradientSelector.SelectedPanelIndex = selectedPanelIndex;
            }
            this.UpdateCommandsState();
            // Repaint and resync run after the selection is restored, so the alias box and
            // commands match the kept panel.
            this.gradientSelector.Invalidate();
            this.OnSelectedItemChanged(null, null);
        }

        private void OnMaterialButtonClick(object sender, EventArgs e)
        {
            base.EditMaterialStyle(sender, e);
        }

        private void OnTextureFillStyleButtonClick(object sender, EventArgs e)
        {
            base.EditTextureFillStyle(sender, e);
        }

        private void OnImageFiltersButtonClick(object sender, EventArgs e)
        {
            base.EditImageFilters(sender, e);
        }

        /// <summary>
        /// The toolbar sits inside the gallery group box, docked to its bottom edge, and routes its
        /// commands to OnToolbarCommandClick.
        /// </summary>
        private void InitializeToolbar()
        {
            this.managerToolbar = new NToolbar();
            this.managerToolbar.Dock = DockStyle.Bottom;
            this.managerToolbar.Location = new Point(0x3e8, 0x3e8);
            this.managerToolbar.Name = "AGManagerToolbar";
            this.managerToolbar.Size = new Size(20, 20);
            this.managerToolbar.AutoSize = false;
            this.managerToolbar.HasGripper = false;
            this.managerToolbar.CommandClick += new CommandEventHandler(this.OnToolbarCommandClick);
            // Icon order fixes the ImageIndex values below: 0 New, 1 Edit, 2 Delete, 3 Zoom in, 4
            // Zoom out.
            this.managerToolbar.ImageList = NImageProvider.CreateImageList(new string[] { "Framework.New.ico", "Framework.Edit.ico", "Framework.Delete.ico", "Framework.ZoomIn.ico", "Framework.ZoomOut.ico" }, new Size(0x10, 0x10));
            this.newCommand = new NCommand();
            this.newCommand.Properties.ImageIndex = 0;
            this.newCommand.Properties.Tooltip = "New";
            this.editCommand = new NCommand();
            this.editCommand.Properties.ImageIndex = 1;
            this.editCommand.Properties.Tooltip = "Edit";
            this.deleteCommand = new NCommand();
            this.deleteCommand.Properties.ImageIndex = 2;
            this.deleteCommand.Properties.Tooltip = "Delete";
            this.zoomInCommand = new NCommand();
            this.zoomInCommand.Properties.ImageIndex = 3;
            this.zoomInCommand.Properties.Tooltip = "Zoom in";
            this.zoomOutCommand = new NCommand();
            this.zoomOutCommand.Properties.ImageIndex = 4;
            this.zoomOutCommand.Properties.Tooltip = "Zoom out";
            // Toolbar order here (New, Delete, Edit, Zoom in, Zoom out) differs from the icon
            // order; each command's ImageIndex ties it to its icon.
            this.managerToolbar.Commands.AddRange(new NCommand[] { this.newCommand, this.deleteCommand, this.editCommand, this.zoomInCommand, this.zoomOutCommand });
            this.managerToolbar.Parent = this.previewGroupBox;
            // AutoSize is off, so the height is set by hand to the preferred height plus 4.
            this.managerToolbar.Height = this.managerToolbar.PrefferedSize.Height + 4;
            // Sending the toolbar to the back makes WinForms dock it before the Fill-docked
            // scrollable selector, so the selector takes only the space left above the toolbar.
            this.managerToolbar.SendToBack();
        }
    }
}
