using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;
using System;
using System.ComponentModel.Design;
using System.Windows.Forms;

namespace Nevron.Editors
{
    [System.ComponentModel.ToolboxItem(false)]
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public class NRectangleUC : System.Windows.Forms.UserControl
    {
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label1;
        internal NNumericUpDown SpinHeight;
        internal NNumericUpDown SpinY;
        internal NNumericUpDown SpinX;
        internal System.Windows.Forms.Label label4;
        internal NNumericUpDown SpinWidth;

        private System.ComponentModel.Container components = null;
        public NRectangleUC()
        {
            this.InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.SpinHeight = new NNumericUpDown();
            this.SpinY = new NNumericUpDown();
            this.SpinX = new NNumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.SpinWidth = new NNumericUpDown();
            ((System.ComponentModel.ISupportInitialize)this.SpinHeight).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinY).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinX).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinWidth).BeginInit();
            this.SuspendLayout();

            this.label3.Location = new System.Drawing.Point(122, 39);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(41, 15);
            this.label3.TabIndex = 6;
            this.label3.Text = "Height:";
            this.label2.Location = new System.Drawing.Point(7, 39);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(27, 15);
            this.label2.TabIndex = 4;
            this.label2.Text = "Y:";
            this.label1.Location = new System.Drawing.Point(7, 11);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(27, 15);
            this.label1.TabIndex = 0;
            this.label1.Text = "X:";
            this.SpinHeight.DecimalPlaces = 2;
            this.SpinHeight.Location = new System.Drawing.Point(167, 36);
            this.SpinHeight.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.SpinHeight.Name = "SpinHeight";
            this.SpinHeight.Size = new System.Drawing.Size(72, 20);
            this.SpinHeight.TabIndex = 7;
            this.SpinY.DecimalPlaces = 2;
            this.SpinY.Location = new System.Drawing.Point(34, 36);
            this.SpinY.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.SpinY.Minimum = new decimal(new int[] {
            1000000,
            0,
            0,
            -2147483648});
            this.SpinY.Name = "SpinY";
            this.SpinY.Size = new System.Drawing.Size(72, 20);
            this.SpinY.TabIndex = 5;
            this.SpinX.DecimalPlaces = 2;
            this.SpinX.Location = new System.Drawing.Point(34, 8);
            this.SpinX.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.SpinX.Minimum = new decimal(new int[] {
            1000000,
            0,
            0,
            -2147483648});
            this.SpinX.Name = "SpinX";
            this.SpinX.Size = new System.Drawing.Size(72, 20);
            this.SpinX.TabIndex = 1;
            this.label4.Location = new System.Drawing.Point(122, 11);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(41, 15);
            this.label4.TabIndex = 2;
            this.label4.Text = "Width:";
            this.SpinWidth.DecimalPlaces = 2;
            this.SpinWidth.Location = new System.Drawing.Point(167, 8);
            this.SpinWidth.Maximum = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.SpinWidth.Name = "SpinWidth";
            this.SpinWidth.Size = new System.Drawing.Size(72, 20);
            this.SpinWidth.TabIndex = 3;
            this.Controls.Add(this.label4);
            this.Controls.Add(this.SpinWidth);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.SpinHeight);
            this.Controls.Add(this.SpinY);
            this.Controls.Add(this.SpinX);
            this.Name = "NRectangleUC";
            this.Size = new System.Drawing.Size(247, 61);
            this.Load += new System.EventHandler(this.NRectangleUC_Load);
            ((System.ComponentModel.ISupportInitialize)this.SpinHeight).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinY).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinX).EndInit();
            ((System.ComponentModel.ISupportInitialize)this.SpinWidth).EndInit();
            this.ResumeLayout(false);
        }

        private void NRectangleUC_Load(object sender, System.EventArgs e)
        {
            NUIManager.ApplyPalette(this);
        }
    }

    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public class NRectangleFTypeEditor : System.Drawing.Design.UITypeEditor
    {
        public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(
            System.ComponentModel.ITypeDescriptorContext context)
        {
            return System.Drawing.Design.UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(
            System.ComponentModel.ITypeDescriptorContext context,
            System.IServiceProvider provider,
            object inObj)
        {
            NRectangleUC rectangleUC = new NRectangleUC();
            // inObj must be a RectangleF. A null or any other type throws on this cast before the
            // control is shown.
            System.Drawing.RectangleF rectangleF = (System.Drawing.RectangleF)inObj;
            try
            {
                // Setting Value outside the spin range throws. X and Y accept ±1,000,000, while
                // Width and Height accept 0 to 1000, so a negative or larger size cannot be
                // loaded.
                rectangleUC.SpinX.Value = (decimal)rectangleF.X;
                rectangleUC.SpinY.Value = (decimal)rectangleF.Y;
                rectangleUC.SpinWidth.Value = (decimal)rectangleF.Width;
                rectangleUC.SpinHeight.Value = (decimal)rectangleF.Height;
                // GetService can return null when the editor is used outside a design-time host.
                // Then DropDownControl throws, and the finally block still disposes the control.
                System.Windows.Forms.Design.IWindowsFormsEditorService service =
                    (System.Windows.Forms.Design.IWindowsFormsEditorService)
                    provider.GetService(typeof(System.Windows.Forms.Design.IWindowsFormsEditorService));
                service.DropDownControl(rectangleUC);
                // The values are read back whatever way the drop-down closed, so closing it always
                // commits the spins. The decimal-to-float conversion can round: for example, 0.1m
                // becomes 0.1f.
                rectangleF.X = (float)rectangleUC.SpinX.Value;
                rectangleF.Y = (float)rectangleUC.SpinY.Value;
                rectangleF.Width = (float)rectangleUC.SpinWidth.Value;
                rectangleF.Height = (float)rectangleUC.SpinHeight.Value;
            }
            finally
            {
                rectangleUC.Dispose();
            }
            return rectangleF;
        }
    }

    public class NSizeEditor : System.Windows.Forms.Form
    {
        private NButton OKButton;
        private NButton CloseButton;
        private NSizeEditorUC nSizeEditorUC1;

        private System.ComponentModel.Container components = null;
        /// <summary>
        /// The inner size control takes the manager argument for its width and height editors.
        /// </summary>
        public NSizeEditor(NMeasurementSystemManager measurementSystemManager)
        {
            this.InitializeComponent();
            this.nSizeEditorUC1.SetMeasurementSystemManager(measurementSystemManager);
            // Escape triggers CloseButton, which sets the result to Cancel.
            this.CancelButton = this.CloseButton;
        }

        public NSize NSize
        {
            get
            {
                return this.nSizeEditorUC1.NSize;
            }
            set
            {
                this.nSizeEditorUC1.NSize = value;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.OKButton = new NButton();
            this.CloseButton = new NButton();
            this.nSizeEditorUC1 = new NSizeEditorUC();
            this.SuspendLayout();
            this.OKButton.Location = new System.Drawing.Point(104, 64);
            this.OKButton.Name = "OKButton";
            this.OKButton.TabIndex = 1;
            this.OKButton.Text = "OK";
            this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
            this.CloseButton.Location = new System.Drawing.Point(184, 64);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.TabIndex = 2;
            this.CloseButton.Text = "Cancel";
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            this.nSizeEditorUC1.Location = new System.Drawing.Point(8, 8);
            this.nSizeEditorUC1.Name = "nSizeEditorUC1";
            this.nSizeEditorUC1.Size = new System.Drawing.Size(256, 48);
            this.nSizeEditorUC1.TabIndex = 0;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(266, 95);
            this.Controls.Add(this.nSizeEditorUC1);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.OKButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NSizeEditor";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Size editor";
            this.Load += new System.EventHandler(this.NSizeEditor_Load);
            this.ResumeLayout(false);
        }

        private void OKButton_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }

        private void CloseButton_Click(object sender, System.EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }

        private void NSizeEditor_Load(object sender, System.EventArgs e)
        {
            NUIManager.ApplyPalette(this);
        }
    }

    public class NSizeEditorUC : System.Windows.Forms.UserControl
    {
        private NLengthEditorUC WidthEditorUC;
        private NLengthEditorUC HeightEditorUC;

        private System.ComponentModel.Container components = null;
        public NSizeEditorUC()
        {
            this.InitializeComponent();
            this.SetMeasurementSystemManager(NMeasurementSystemManager.DefaultMeasurementSystemManager);
        }

        public NSizeEditorUC(NMeasurementSystemManager measurementSystemManager)
        {
            this.InitializeComponent();
            this.SetMeasurementSystemManager(measurementSystemManager);
        }

        [System.ComponentModel.DesignerSerializationVisibility(
            System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public NSize NSize
        {
            get
            {
                // A new NSize is built from the two editors on every read, so changing the
                // returned value does not affect the control.
                return new NSize(this.WidthEditorUC.Length, this.HeightEditorUC.Length);
            }
            set
            {
                // m_bUpdating suppresses NSizeChanged while both lengths are set in code. Without
                // it, one assignment would raise the event twice, and the first time the size
                // would be half-updated.
                this.m_bUpdating = true;
                this.WidthEditorUC.Length = value.Width;
                this.HeightEditorUC.Length = value.Height;
                this.m_bUpdating = false;
            }
        }
        private System.EventHandler nSizeChanged;
        private bool m_bUpdating = false;

        public event System.EventHandler NSizeChanged
        {
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.nSizeChanged += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.nSizeChanged -= value;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.WidthEditorUC = new NLengthEditorUC();
            this.HeightEditorUC = new NLengthEditorUC();
            this.SuspendLayout();
            this.WidthEditorUC.Location = new System.Drawing.Point(0, 0);
            this.WidthEditorUC.Name = "WidthEditorUC";
            this.WidthEditorUC.Size = new System.Drawing.Size(256, 24);
            this.WidthEditorUC.TabIndex = 0;
            this.WidthEditorUC.LengthChanged += new System.EventHandler(this.WidthEditorUC_LengthChanged);
            this.HeightEditorUC.Location = new System.Drawing.Point(0, 24);
            this.HeightEditorUC.Name = "HeightEditorUC";
            this.HeightEditorUC.Size = new System.Drawing.Size(256, 24);
            this.HeightEditorUC.TabIndex = 1;
            this.HeightEditorUC.LengthChanged += new System.EventHandler(this.HeightEditorUC_LengthChanged);
            this.Controls.Add(this.HeightEditorUC);
            this.Controls.Add(this.WidthEditorUC);
            this.Name = "NSizeEditorUC";
            this.Size = new System.Drawing.Size(256, 48);
            this.Load += new System.EventHandler(this.NSizeEditor_Load);
            this.ResumeLayout(false);
        }

        internal void SetMeasurementSystemManager(NMeasurementSystemManager measurementSystemManager)
        {
            this.WidthEditorUC.m_MeasurementSystemManager = measurementSystemManager;
            this.HeightEditorUC.m_MeasurementSystemManager = measurementSystemManager;
        }

        private void OnSizeChanged(object sender, System.EventArgs e)
        {
            // Raised with the child length editor as sender, not this control.
            if ((!this.m_bUpdating) && (this.nSizeChanged != null))
            {
                this.nSizeChanged(sender, e);
            }
        }

        private void NSizeEditor_Load(object sender, System.EventArgs e)
        {
            NUIManager.ApplyPalette(this);
            this.WidthEditorUC.LengthLabel.Text = "Width:";
            this.HeightEditorUC.LengthLabel.Text = "Height:";
        }

        private void WidthEditorUC_LengthChanged(object sender, System.EventArgs e)
        {
            this.OnSizeChanged(sender, e);
        }

        private void HeightEditorUC_LengthChanged(object sender, System.EventArgs e)
        {
            this.OnSizeChanged(sender, e);
        }
    }

    public class NSizeTypeEditor : System.Drawing.Design.UITypeEditor
    {
        public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(
            System.ComponentModel.ITypeDescriptorContext context)
        {
            return System.Drawing.Design.UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(
            System.ComponentModel.ITypeDescriptorContext context,
            System.IServiceProvider provider,
            object inObj)
        {
            NSizeEditor nSizeEditor = new NSizeEditor(
                NMeasurementSystemManager.ProvideMeasurementSystemManager(context));
            // On Cancel, the incoming value is returned unchanged.
            NSize nSize = (NSize)inObj;
            try
            {
                nSizeEditor.NSize = nSize;
                if (nSizeEditor.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    nSize = nSizeEditor.NSize;
                }
            }
            finally
            {
                nSizeEditor.Dispose();
            }
            return nSize;
        }
    }

    public class NMeasurementUnitButton : NControlDropDownButton
    {
        private NMeasurementUnit m_MeasurementUnit;
        private NMeasurementUnitEditorUC MeasurementUnitEditorUC;
        private System.EventHandler measurementUnitChanged;

        private System.ComponentModel.IContainer components = null;
        public NMeasurementUnitButton()
        {
            this.InitializeComponent();
            // ArrowClickOptions is set to false here, which changes how the arrow part of the
            // inherited drop-down button responds to clicks.
            this.ArrowClickOptions = false;
        }

        public NMeasurementUnit MeasurementUnit
        {
            get
            {
                return this.m_MeasurementUnit;
            }
        }

        public event System.EventHandler MeasurementUnitChanged
        {
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add
            {
                this.measurementUnitChanged += value;
            }
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove
            {
                this.measurementUnitChanged -= value;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        public void SetSystemManagerAndUnit(
            NMeasurementSystemManager measurementSystemManager,
            NMeasurementUnit measurementUnit)
        {
            // Each call builds a new drop-down editor; the CloseDropDown handler is attached once.
            this.m_MeasurementUnit = measurementUnit;
            this.Text = this.m_MeasurementUnit.Name;
            this.MeasurementUnitEditorUC = new NMeasurementUnitEditorUC(measurementSystemManager);
            this.MeasurementUnitEditorUC.MeasurementUnit = this.m_MeasurementUnit;
            this.DropDownControl = this.MeasurementUnitEditorUC;
            this.CloseDropDown -= new System.EventHandler(this.NMeasurementUnitButton_CloseDropDown);
            this.CloseDropDown += new System.EventHandler(
                this.NMeasurementUnitButton_CloseDropDown);
        }

        private void NMeasurementUnitButton_CloseDropDown(object sender, System.EventArgs e)
        {
            // Takes whatever unit the editor holds when the drop-down closes. The event fires even
            // if that unit has not changed.
            this.m_MeasurementUnit = this.MeasurementUnitEditorUC.MeasurementUnit;
            this.Text = this.m_MeasurementUnit.Name;
            if (this.measurementUnitChanged != null)
            {
                this.measurementUnitChanged(this, e);
            }
        }
    }

    // A second, modal copy of NMeasurementUnitTypeEditor: the drop-down one in NMeasurementUnitEditorUC.cs is built.
#if MODAL_MEASUREMENT_UNIT_EDITOR
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    public class NMeasurementUnitTypeEditor : System.Drawing.Design.UITypeEditor
    {
        public NMeasurementUnitTypeEditor()
        {
        }

        public override System.Drawing.Design.UITypeEditorEditStyle GetEditStyle(
            System.ComponentModel.ITypeDescriptorContext context)
        {
            return System.Drawing.Design.UITypeEditorEditStyle.Modal;
        }

        public override object EditValue(
            System.ComponentModel.ITypeDescriptorContext context,
            System.IServiceProvider provider,
            object inObj)
        {
            NObjectForm nObjectForm = new NObjectForm(true);
            if ((inObj as System.ICloneable) != null)
            {
                // The form works on a copy. Cancelling then returns the untouched inObj, and the
                // property owner never sees partial edits.
                nObjectForm.m_ObjectIn = (inObj as System.ICloneable).Clone();
            }
            else
            {
                nObjectForm.m_ObjectIn = inObj;
            }
            System.Windows.Forms.DialogResult result = nObjectForm.ShowDialog();
            // The form is disposed before m_ObjectOut is read. This works because m_ObjectOut is a
            // plain field that UpdateOutObject filled when OK was clicked, and Dispose does not
            // clear it.
            nObjectForm.Dispose();
            // Only Cancel falls back to the input. Any other result returns m_ObjectOut, which
            // stays null unless ButtonOK_Click ran.
            if (result == System.Windows.Forms.DialogResult.Cancel)
            {
                return inObj;
            }
            return nObjectForm.m_ObjectOut;
        }
    }
#endif

    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    [System.ComponentModel.ToolboxItem(false)]
    public class NObjectForm : System.Windows.Forms.Form
    {
        public object m_ObjectIn;
        public object m_Object;
        public object m_ObjectOut;
        public bool m_bAllowUserControl;
        public Nevron.Utility.INReferenceProvider m_ExplicitParent;
        private bool m_bTopLevel;
        public NUserControlBase m_UserControl;
        public NUserControlBase m_ExplicitUserControl;

        private System.Windows.Forms.PropertyGrid PropertyGrid;
        private NButton ButtonOK;
        private NButton ButtonCancel;
        private System.Windows.Forms.Panel ObjectPanel;
        private System.Windows.Forms.Panel panelButtons;

        private System.ComponentModel.Container components = null;
        public NObjectForm(bool bTopLevel, NUserControlBase explicitUserControl)
        {
            this.SetTopLevel(bTopLevel);
            this.m_ExplicitUserControl = explicitUserControl;
            this.m_bTopLevel = bTopLevel;
            this.m_bAllowUserControl = true;
            this.InitializeComponent();
            this.m_ObjectIn = null;
            this.m_Object = null;
            this.m_ObjectOut = null;
            this.m_ExplicitParent = null;
            this.Text = "";
        }

        public NObjectForm(bool bTopLevel)
        {
            this.SetTopLevel(bTopLevel);
            this.m_ExplicitUserControl = null;
            this.m_bTopLevel = bTopLevel;
            this.m_bAllowUserControl = true;
            this.InitializeComponent();
            this.m_ObjectIn = null;
            this.m_Object = null;
            this.m_ObjectOut = null;
            this.m_ExplicitParent = null;
            this.Text = "";
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                // The user control may come from the object or from the caller, not from this
                // form's container, so it is disposed explicitly here.
                if (this.m_UserControl != null)
                {
                    this.m_UserControl.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.ButtonOK = new NButton();
            this.ButtonCancel = new NButton();
            this.ObjectPanel = new System.Windows.Forms.Panel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            this.ButtonOK.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonOK.Location = new System.Drawing.Point(297, 10);
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.TabIndex = 26;
            this.ButtonOK.Text = "OK";
            this.ButtonOK.Click += new System.EventHandler(this.ButtonOK_Click);
            this.ButtonCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
            this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonCancel.Location = new System.Drawing.Point(379, 10);
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.TabIndex = 27;
            this.ButtonCancel.Text = "Cancel";
            this.ObjectPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ObjectPanel.Location = new System.Drawing.Point(0, 0);
            this.ObjectPanel.Name = "ObjectPanel";
            this.ObjectPanel.Size = new System.Drawing.Size(462, 307);
            this.ObjectPanel.TabIndex = 29;
            this.panelButtons.Controls.Add(this.ButtonOK);
            this.panelButtons.Controls.Add(this.ButtonCancel);
            this.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelButtons.Location = new System.Drawing.Point(0, 307);
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.Size = new System.Drawing.Size(462, 40);
            this.panelButtons.TabIndex = 30;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(462, 347);
            this.Controls.Add(this.ObjectPanel);
            this.Controls.Add(this.panelButtons);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "NObjectForm";
            this.ShowInTaskbar = false;
            this.Text = "NObjectForm";
            this.Load += new System.EventHandler(this.NObjectForm_Load);
            this.panelButtons.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        public void SetUserControl(NUserControlBase userControl)
        {
            this.m_UserControl = userControl;
            this.m_UserControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ObjectPanel.Controls.Add(this.m_UserControl);
        }

        public void UpdateFromInObject()
        {
            // An embedded (non-top-level) form hides and collapses the OK/Cancel panel, because
            // the host decides when changes are taken. This runs before the null check, so the
            // panel is hidden even when there is no object.
            if (!this.m_bTopLevel)
            {
                this.panelButtons.Enabled = false;
                this.panelButtons.Visible = false;
                this.panelButtons.Size = new System.Drawing.Size(0, 0);
            }
            // With no input object, nothing is built and the caption is left as it is.
            if (this.m_ObjectIn == null)
            {
                return;
            }
            // Assumes every object that reaches here implements ICloneable. EditValue passes a
            // non-cloneable value through unchanged, and when it does, this cast gives null and
            // the Clone call throws. Editing happens on this copy, so m_ObjectIn is left untouched
            // if the dialog is cancelled.
            this.m_Object = (this.m_ObjectIn as System.ICloneable).Clone();
            // The copy may hold references to its old parent. Rebinding them to m_ExplicitParent
            // lets the copy resolve them the same way the original did.
            if ((this.m_ExplicitParent != null) && (this.m_Object as Nevron.Utility.INReferenceHolder != null))
            {
                (this.m_Object as Nevron.Utility.INReferenceHolder).UpdateReferences(
                    this.m_ExplicitParent);
            }
            string caption = this.Text;
            // A control set through SetUserControl is reused as it is. Only the branch below
            // clears the panel and builds a new editor.
            if (this.m_UserControl != null)
            {
                this.m_UserControl.UpdateFromObject(this.m_Object);
                caption = this.m_UserControl.GetCaption();
            }
            else
            {
                this.ObjectPanel.Controls.Clear();
                // A control supplied by the object takes priority over m_ExplicitUserControl.
                // Setting m_bAllowUserControl to false forces the property grid for both.
                if ((this.m_Object as INUserControlProvider != null || this.m_ExplicitUserControl != null) && this.m_bAllowUserControl)
                {
                    if (this.m_Object as INUserControlProvider != null)
                    {
                        this.m_UserControl = (this.m_Object as INUserControlProvider).GetUserControl();
                    }
                    else
                    {
                        this.m_UserControl = this.m_ExplicitUserControl;
                    }
                    this.m_UserControl.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.ObjectPanel.Controls.Add(this.m_UserControl);
                    this.m_UserControl.UpdateFromObject(this.m_Object);
                    caption = this.m_UserControl.GetCaption();
                }
                else
                {
                    this.PropertyGrid = new System.Windows.Forms.PropertyGrid();
                    this.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill;
                    this.PropertyGrid.SelectedObject = this.m_Object;
                    this.ObjectPanel.Controls.Add(this.PropertyGrid);
                    this.PropertyGrid.Refresh();
                }
                // This fallback only runs when a new editor is built. A reused control may return
                // an empty caption, and that empty caption is kept.
                if (caption.Length == 0)
                {
                    caption = this.m_Object.GetType().ToString() + " Object Editor";
                }
                NUIManager.ApplyPalette(this.ObjectPanel);
            }
            this.Text = caption;
        }

        public void UpdateOutObject()
        {
            if (this.m_Object == null)
            {
                return;
            }
            // The user control that was shown, the object's own or the explicit one, writes the
            // edits back.
            if ((this.m_Object as INUserControlProvider != null || this.m_ExplicitUserControl != null) && this.m_bAllowUserControl)
            {
                this.m_UserControl.UpdateObject(ref this.m_Object);
            }
            // The result is cloned once more, so the caller never gets the instance bound to the
            // property grid or user control. Like the clone in UpdateFromInObject, this needs
            // m_Object to implement ICloneable.
            this.m_ObjectOut = (this.m_Object as System.ICloneable).Clone();
        }

        private void NObjectForm_Load(object sender, System.EventArgs e)
        {
            NUIManager.ApplyPalette(this);
            if (this.m_bTopLevel)
            {
                // Only a top-level form loads its object on Load. An embedded form must have
                // UpdateFromInObject called by its host.
                this.UpdateFromInObject();
            }
        }

        private void ButtonOK_Click(object sender, System.EventArgs e)
        {
            this.UpdateOutObject();
        }
    }
}
