#region Using directives

using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.ComponentModel;

using Nevron.Utility;
using Nevron.GraphicsCore;
using Nevron.Graphics2D;
using Nevron.Editors;

#endregion

namespace Nevron.Grid
{
	#region NCellControl

	/// <summary>
	/// Abstraction of a cell control.
	/// INCellControl object could be assigned to a range of cells. 
	/// When a cell that has an INCellControl assigned to it is rendered the Measure() and Draw() functions are called instead of the grid indirectly calling the grid data interface for this cell.
	/// </summary>
	[Serializable(), ClassInterface(ClassInterfaceType.AutoDual)]
	public abstract class NCellControl : INCellControl, INReferenceHolder, ICloneable
	{
		#region Data

		/// <summary>
		/// Holds the provider last passed to UpdateReferences. The TextStyle setter in
		/// NCellTextControl attaches new styles to it.
		/// </summary>
		[NReferenceField()]
		protected INReferenceProvider m_Provider = null;

		#endregion

		#region Abstraction : INCellControl

		/// <summary>
		/// In that method the control needs to return the size of the specified value as it would have been drawn by the Draw() method.
		/// </summary>
		/// <param name="device">Device that specifies the device context for the control </param>
		/// <param name="obj">Object that is the value that needs to be measured</param>
		/// <returns>SizeF object that specifies the required area to draw the object</returns>
		public abstract SizeF Measure(NGraphicsDevice device, object obj);

        /// <summary>
        /// In that method the control needs to draw the object in the specified rectangle
        /// </summary>
        /// <param name="device">Device that specifies the device context for the control</param>
        /// <param name="rcBounds">RectangleF that specifies the bounding rectangle for the control</param>
        /// <param name="obj">object that specifies the value for the control</param>
		public abstract void Draw(NGraphicsDevice device, RectangleF rcBounds, object obj);

		/// <summary>
		/// In that method the control writes itself to the specified HTME map 
		/// </summary>
		/// <param name="htmlMapWriter">INHtmlMapWriter that specifies the HTML map to write to</param>
		/// <param name="rcBounds">RectangleF that specifies the bounding rectangle for the control</param>
		/// <param name="obj">object that specifies the value for the control</param>
		public abstract void WriteToImageMap(INHtmlMapWriter htmlMapWriter, RectangleF rcBounds, object obj);

		#endregion

		#region Constructors

		/// <summary>
		/// Default constructor
		/// </summary>
		public NCellControl()
		{
		}
		#endregion

		#region Implementation

        /// <summary>
        /// This method is an INReferenceHolder implementatation method.
        /// </summary>
        /// <param name="provider"></param>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			// The provider is stored before the helper runs, so GetReferenceProvider already
			// returns it while references are being updated.
			m_Provider = provider;

			NCloneHelper.UpdateReferences(this,provider);
		}
        /// <summary>
        /// This method is an INReferenceHolder implementatation method.
        /// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public virtual void CreateNonSerializedObjects()
		{
			NCloneHelper.CreateNonSerializedObjects(this);
		}
        /// <summary>
        /// This method is an INReferenceHolder implementatation method.
        /// </summary>
        /// <returns></returns>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		/// <summary>
		/// This function clones the current NCellControl object using the ML Toolkit serialization mechanics.
		/// </summary>
		/// <returns>An clone of the current NCellControl.</returns>
		public object Clone()
		{
			// The copy is deep, so it shares no mutable state such as a text style with this
			// control.
			return NCloneHelper.DeepClone(this);
		}

		/// <summary>
		/// Overridable method called when the grid when this cell control is scaled.
		/// </summary>
		/// <param name="scaleX">Horizontal scale factor.</param>
		/// <param name="scaleY">Vertical scale factor.</param>
		public virtual void Scale(float scaleX, float scaleY)
		{
		}
		/// <summary>
		/// Called after BeforeMeasureGrid in order for the cell to do additional measurement
		/// work on the grid.
		/// </summary>
		/// <param name="device">Device to draw upon.</param>
		public virtual void BeforeMeasureGrid(NGraphicsDevice device)
		{	
		}
		/// <summary>
		/// Called after the grid was measured.
		/// </summary>
		/// <param name="device">Device to draw upon.</param>
		public virtual void AfterMeasureGrid(NGraphicsDevice device)
		{	
		}
         /// <summary>
        /// Called before rendering the grid.
        /// </summary>
        /// <param name="device">Device to draw upon.</param>
		public virtual void BeforeRenderGrid(NGraphicsDevice device)
		{
		}
        /// <summary>
		/// Called after the grid rendering.
		/// </summary>
        /// <param name="device">Device to draw upon.</param>
        public virtual void AfterRenderGrid(NGraphicsDevice device)
		{
		}
		/// <summary>
		/// Called before the scroll grid renders the current region.
		/// </summary>
		/// <param name="device">Device to draw upon.</param>
		public virtual void BeforeRenderRegion(NGraphicsDevice device)
		{
		}
		/// <summary>
		/// Called after the scroll grid renders the current region.
		/// </summary>
        /// <param name="device">Device to draw upon.</param>
		public virtual void AfterRenderRegion(NGraphicsDevice device)
		{
		}
		#endregion

	}

	#endregion

	#region NCellTextControl

	/// <summary>
	/// This class is a concrete INCellControl that represents a control that displays some text (string)
	/// </summary>
	public class NCellTextControl : NCellControl
	{
		#region Constructors
        /// <summary>
        /// Default constructor
        /// </summary>
		public NCellTextControl()
		{
			// Creating the style here means TextStyle never returns null; the setter keeps it that
			// way.
			m_TextStyle = new NTextStyle();
		}
		#endregion

		#region Properties

        /// <summary>
        /// Gets/sets NTextStyle object that determine the appearance of the text that will be drawn by this control.
        /// </summary>
        [Editor(typeof(NTextStyleTypeEditorNoAutomatic), typeof(System.Drawing.Design.UITypeEditor))]
        public NTextStyle TextStyle
		{
			get
			{
				return m_TextStyle;
			}
			set
			{
				if(value == null)
				{
                    throw new ArgumentNullException();
				}

				// The outgoing style is detached from the provider before it is replaced.
				m_TextStyle.UpdateReferences(null);
				m_TextStyle = value;
				// The new style gets its non-serialized objects and the current provider, so a
				// style set later behaves like the one made in the constructor.
				m_TextStyle.CreateNonSerializedObjects();
				m_TextStyle.UpdateReferences(m_Provider);
			}
		}
		#endregion

		#region Data

		protected NTextStyle m_TextStyle;

		#endregion

		#region Abstractions implementation : INCellControl

		/// <summary>
		/// Computes the size in pixels of a string using the current state
		/// of the NTextStyle member.
		/// </summary>
		/// <param name="device">The device used to measure the text.</param>
		/// <param name="obj">The text to draw. 1 pixel is added to the size to compensate for rounding issues with fonts.</param>
		/// <returns>SizeF object that specifies the required area to draw the object</returns>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public override SizeF Measure(NGraphicsDevice device, object obj)
		{
			// A value that is not a string throws InvalidCastException here, so this control
			// should only cover cells that hold strings.
			SizeF sz = device.TextStyleRenderer.MeasureString(m_TextStyle, (string)obj);
			// Both dimensions grow by one, e.g. a measured 40.3 x 12.6 becomes 41.3 x 13.6.
			return new SizeF(sz.Width + 1, sz.Height + 1); // Add 1 pixel to compensate for rounding issues in the font.
		}

        /// <summary>
        /// In that method the control needs to draw the object in the specified rectangle
        /// </summary>
        /// <param name="device">Device that specifies the device context for the control</param>
        /// <param name="rcBounds">RectangleF that specifies the bounding rectangle for the control</param>
        /// <param name="obj">object that specifies the value for the control</param>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public override void Draw(NGraphicsDevice device, RectangleF rcBounds, object obj)
		{
			// Draw does not add the extra pixel that Measure reports, so the bounds it receives
			// can be one pixel larger than the text.
			device.TextStyleRenderer.Render(m_TextStyle, rcBounds, 0, (string)obj);
		}

		/// <summary>
		/// The text control adds nothing to the HTML map.
		/// </summary>
		[ EditorBrowsable(EditorBrowsableState.Never)]
		public override void WriteToImageMap(INHtmlMapWriter htmlMapWriter, RectangleF rcBounds, object obj)
		{
		}
		#endregion
	}

	#endregion
}
