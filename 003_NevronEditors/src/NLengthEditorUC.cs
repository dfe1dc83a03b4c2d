/*
 * Edits a length as a number plus a measurement unit, where the unit button lists the units of the
 * manager held in the public field. Reading Length combines the spin box value with the unit
 * button's current unit. Assigning it updates both controls and raises LengthChanged. An edit in
 * either control also raises LengthChanged.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Nevron.GraphicsCore;
using Nevron.UI.WinForm.Controls;

namespace Nevron.Editors
{
	/// <summary>
	/// Edits an NLength: a label, the value and a button that drops down the unit editor.
	/// </summary>
	public class NLengthEditorUC : UserControl
	{
		#region Constructors
		public NLengthEditorUC()
		{
			InitializeComponent();
			m_MeasurementSystemManager = NMeasurementSystemManager.DefaultMeasurementSystemManager;
			Length = new NLength(0, NGraphicsUnit.Point);
		}
		#endregion

		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public NLength Length
		{
			get
			{
				return new NLength((float)LengthValueNumericUpDown.Value, m_UnitButton.MeasurementUnit.GraphicsUnit);
			}
			set
			{
				// The unit editor lists the units of the manager set last.
				NMeasurementUnit unit = m_MeasurementSystemManager.GetUnit(value.Unit);
				// The unit button is reset only when the unit or the manager differs from the last
				// one given to it, so a new manager takes effect on the next Length assignment.
				if (unit != m_UnitButton.MeasurementUnit || m_MeasurementSystemManager != m_UnitManager)
				{
					m_UnitManager = m_MeasurementSystemManager;
					m_UnitButton.SetSystemManagerAndUnit(m_MeasurementSystemManager, unit);
				}
				decimal number = (decimal)value.Value;
				// Values are clamped into the spin box range of -10000 to 10000, so 12345 is shown
				// as 10000.
				LengthValueNumericUpDown.Value = Math.Max(LengthValueNumericUpDown.Minimum, Math.Min(LengthValueNumericUpDown.Maximum, number));
				OnLengthChanged(this, EventArgs.Empty);
			}
		}

		public Label LengthLabel
		{
			get { return m_Label; }
		}

		public NNumericUpDown LengthValueNumericUpDown
		{
			get { return m_NumericUpDown; }
		}
		#endregion

		#region Events
		public event EventHandler LengthChanged;
		#endregion

		#region Implementation
		private void OnLengthChanged(object sender, EventArgs e)
		{
			if (LengthChanged != null)
			{
				LengthChanged(this, e);
			}
		}

		private void InitializeComponent()
		{
			this.m_Label = new Label();
			this.m_NumericUpDown = new NNumericUpDown();
			this.m_UnitButton = new NMeasurementUnitButton();
			((ISupportInitialize)(this.m_NumericUpDown)).BeginInit();
			this.SuspendLayout();
			this.m_Label.Location = new System.Drawing.Point(0, 2);
			this.m_Label.Name = "LengthLabel";
			this.m_Label.Size = new System.Drawing.Size(72, 20);
			this.m_Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.m_NumericUpDown.DecimalPlaces = 2;
			this.m_NumericUpDown.Minimum = -10000;
			this.m_NumericUpDown.Maximum = 10000;
			this.m_NumericUpDown.Location = new System.Drawing.Point(74, 2);
			this.m_NumericUpDown.Name = "LengthValueNumericUpDown";
			this.m_NumericUpDown.Size = new System.Drawing.Size(80, 20);
			this.m_NumericUpDown.TabIndex = 0;
			this.m_NumericUpDown.ValueChanged += new EventHandler(this.OnLengthChanged);
			this.m_UnitButton.Location = new System.Drawing.Point(158, 1);
			this.m_UnitButton.Name = "MeasurementUnitButton";
			this.m_UnitButton.Size = new System.Drawing.Size(96, 22);
			this.m_UnitButton.TabIndex = 1;
			this.m_UnitButton.MeasurementUnitChanged += new EventHandler(this.OnLengthChanged);
			this.Controls.Add(this.m_Label);
			this.Controls.Add(this.m_NumericUpDown);
			this.Controls.Add(this.m_UnitButton);
			this.Name = "NLengthEditorUC";
			this.Size = new System.Drawing.Size(256, 24);
			((ISupportInitialize)(this.m_NumericUpDown)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#region Fields
		/// <summary>
		/// The manager whose units the unit button offers; set before Length.
		/// </summary>
		public NMeasurementSystemManager m_MeasurementSystemManager;
		private NMeasurementSystemManager m_UnitManager;
		private Label m_Label;
		private NNumericUpDown m_NumericUpDown;
		private NMeasurementUnitButton m_UnitButton;
		#endregion
	}
}
