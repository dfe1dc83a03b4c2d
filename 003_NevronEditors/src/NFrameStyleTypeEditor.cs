using System;
using System.Windows.Forms;

using Nevron.GraphicsCore;
using Nevron.Utility;

namespace Nevron.Editors
{
	/// <summary>
	/// Type editor for the NFrameStyle.
	/// </summary>
	public class NFrameStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NFrameStyleTypeEditor() : 
			base(typeof(NFrameStyle))
		{
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Edits the specified frame style.
		/// </summary>
		/// <param name="frameStyle">The frame style</param>
		/// <param name="frameStyleResult">This parameter defiens the resulting frame style</param>
		/// <returns>True if the frame style is edited, false otherwise</returns>
		public static bool Edit(NFrameStyle frameStyle, out NFrameStyle frameStyleResult)
		{
			object temp = null;

			// The boolean goes before the style here, which selects the other
			// NAttributeTypeEditor.Edit overload from the one the automaticStyle variant calls;
			// swapping the argument order changes which overload binds.
			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NFrameStyle), 
				false, 
				frameStyle,
				out temp);

			// The cast is unchecked in the sense that temp must hold an NFrameStyle or null; any
			// other type returned by the base editor throws InvalidCastException here.
			frameStyleResult = (NFrameStyle)temp;

			return result;
		}
		/// <summary>
		/// Edits the specified frame style.
		/// </summary>
		/// <param name="frameStyle">The frame style.</param>
		/// <param name="automaticStyle">A value indicating if the style is automatic.</param>
		/// <param name="frameStyleResult">This parameter defiens the resulting frame style</param>
		/// <returns>True if the frame style is edited, false otherwise</returns>
		public static bool Edit(NFrameStyle frameStyle, bool automaticStyle, out NFrameStyle frameStyleResult)
		{
			object temp = null;

			// Same call shape as the two-argument Edit but with the style first and the caller's
			// automaticStyle flag passed through instead of a fixed false.
			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NFrameStyle), 
				frameStyle,
				automaticStyle,
				out temp);

			// The out value is assigned whatever the editor returned, even when result is false,
			// so callers should check the return value before using it.
			frameStyleResult = (NFrameStyle)temp;

			return result;
		}

		#endregion
	}

	/// <summary>
	/// Type editor for the NFrameStyle.
	/// The user cannot set the NFrameStyle.IsAutomatic property through this type editor
	/// </summary>
	public class NFrameStyleTypeEditorNoAutomatic : NFrameStyleTypeEditor
	{
		#region Properties

		/// <summary>
		/// Gets a value indicating whether the user could edit the IsAutomatic property.
		/// </summary>
		public override bool AllowAutomatic
		{
			get
			{
				// Returning false hides the IsAutomatic choice, so styles edited through this
				// editor are always custom.
				return false;
			}
		}

		#endregion
	}

	/// <summary>
	/// Type editor for the NImageFrameStyle.
	/// </summary>
	public class NImageFrameStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NImageFrameStyleTypeEditor() : 
			base(typeof(NImageFrameStyle))
		{
		}
		
		#endregion

		#region Public Methods

		/// <summary>
		/// Edits the specified image frame style.
		/// </summary>
		/// <param name="imageFrameStyle">The image frame style</param>
		/// <param name="imageFrameStyleResult">This parameter defiens the resulting image frame style</param>
		/// <returns>True if the image frame style is edited, false otherwise</returns>
		public static bool Edit(NImageFrameStyle imageFrameStyle, out NImageFrameStyle imageFrameStyleResult)
		{
			object temp = null;

			// The fixed false is passed before the style, matching the frame style overload that
			// does not take an automatic flag.
			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NImageFrameStyle), 
				false,				
				imageFrameStyle,
				out temp);

			// Assigned regardless of result; callers decide from the return value whether to keep
			// it.
			imageFrameStyleResult = (NImageFrameStyle)temp;

			return result;
		}
		/// <summary>
		/// Edits the specified image frame style.
		/// </summary>
		/// <param name="imageFrameStyle">The image frame style.</param>
		/// <param name="automaticStyle">A value indicating if the style is automatic.</param>
		/// <param name="imageFrameStyleResult">This parameter defiens the resulting image frame style</param>
		/// <returns>True if the image frame style is edited, false otherwise</returns>
		public static bool Edit(NImageFrameStyle imageFrameStyle, bool automaticStyle, out NImageFrameStyle imageFrameStyleResult)
		{
			object temp = null;

			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NImageFrameStyle), 
				imageFrameStyle,
				automaticStyle,
				out temp);

			imageFrameStyleResult = (NImageFrameStyle)temp;

			return result;
		}
		#endregion
	}

	/// <summary>
	/// Type editor for the NImageFrameStyle.
	/// The user cannot set the NImageFrameStyle.IsAutomatic property through this type editor
	/// </summary>
	public class NImageFrameStyleTypeEditorNoAutomatic : NImageFrameStyleTypeEditor
	{
		#region Properties

		/// <summary>
		/// Gets a value indicating whether the user could edit the IsAutomatic property.
		/// </summary>
		public override bool AllowAutomatic
		{
			get
			{
				// Returning false removes the IsAutomatic option for image frame styles edited
				// through this editor.
				return false;
			}
		}
		
		#endregion
	}

	/// <summary>
	/// Type editor for the NStandardFrameStyle.
	/// </summary>
	public class NStandardFrameStyleTypeEditor : NAppearanceStyleTypeEditor
	{
		#region Constructors

		/// <summary>
		/// Default constructor.
		/// </summary>
		public NStandardFrameStyleTypeEditor() : 
			base(typeof(NStandardFrameStyle))
		{
		}
		
		#endregion

		#region Public Methods

		/// <summary>
		/// Edits the specified standard frame style.
		/// </summary>
		/// <param name="standardFrameStyle">The standard frame style</param>
		/// <param name="standardFrameStyleResult">This parameter defiens the resulting standard frame style</param>
		/// <returns>True if the standard frame style is edited, false otherwise</returns>
		public static bool Edit(NStandardFrameStyle standardFrameStyle, out NStandardFrameStyle standardFrameStyleResult)
		{
			object temp = null;

			// The fixed false comes before the style, selecting the base overload without an
			// automatic flag.
			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NStandardFrameStyle), 
				false, 
				standardFrameStyle,
				out temp);

			standardFrameStyleResult = (NStandardFrameStyle)temp;

			return result;
		}
		/// <summary>
		/// Edits the specified standard frame style.
		/// </summary>
		/// <param name="standardFrameStyle">The standard frame style.</param>
		/// <param name="automaticStyle">A value indicating if the style is automatic.</param>
		/// <param name="standardFrameStyleResult">This parameter defiens the resulting standard frame style</param>
		/// <returns>True if the standard frame style is edited, false otherwise</returns>
		public static bool Edit(NStandardFrameStyle standardFrameStyle, bool automaticStyle, out NStandardFrameStyle standardFrameStyleResult)
		{
			object temp = null;

			bool result = NAttributeTypeEditor.Edit(
				typeof(NStylePreviewEditor), 
				typeof(NStandardFrameStyle), 
				standardFrameStyle,
				automaticStyle,
				out temp);

			// Assigned even when the edit is cancelled; the return value tells the caller whether
			// it is meaningful.
			standardFrameStyleResult = (NStandardFrameStyle)temp;

			return result;
		}

		#endregion
	}

	/// <summary>
	/// Type editor for the NStandardFrameStyle.
	/// The user cannot set the NStandardFrameStyle.IsAutomatic property through in type editor
	/// </summary>
	public class NStandardFrameStyleTypeEditorNoAutomatic : NStandardFrameStyleTypeEditor
	{
		#region Properties

		/// <summary>
		/// Gets a value indicating whether the user could edit the IsAutomatic property.
		/// </summary>
		public override bool AllowAutomatic
		{
			get
			{
				// Returning false removes the IsAutomatic option for standard frame styles edited
				// through this editor.
				return false;
			}
		}

		#endregion
	}
}
