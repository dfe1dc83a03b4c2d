/*
 * A registry that maps each style type to its editor control type, preview control type, preview
 * renderer type and captions. NStyleInfo stores these types and creates instances of them with
 * Activator. NAppearanceStyleInfo always sets the preview control to NAppearanceStylePreviewUC,
 * while NAttributeStyleInfo leaves both preview types null. NStyleInfoCollection is a single
 * shared list that its private constructor fills in a fixed order. FindStyleInfoForType returns
 * the first entry whose type accepts the queried type and that the filter does not reject, so the
 * order of registration decides which entry wins.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Summary description for NStyleEditors.
	/// </summary>
	public class NStyleInfo
	{
		#region Fields

		/// <summary>
		/// Contains the caption of the StylePreviewEditor form
		/// </summary>
		public string	EditorCaption;

		/// <summary>
		/// Contains the caption of the tag page of the current style type
		/// </summary>
		public string	TabPageCaption;

		/// <summary>
		/// Contains the type of the style
		/// </summary>
		public Type 	Type;

		/// <summary>
		///	Contains the user control type of the style
		/// </summary>
		public Type 	UserControlType;

		/// <summary>
		/// Contains the preview control type of the style
		/// </summary>
		public Type 	PreviewControlType;

		/// <summary>
		/// Contains the preview renderer of the style
		/// </summary>
		public Type		PreviewRendererType;

		#endregion

		#region Constructors

		/// <summary>
		/// The arguments are stored as given, with no checks; a null type only causes a failure
		/// later, when something is created from it.
		/// </summary>
		public NStyleInfo(Type type, string editorCaption, string tabPageCaption, 
			Type userControlType, Type previewControlType, Type previewRendererType)
		{
			EditorCaption = editorCaption;
			TabPageCaption = tabPageCaption;
			Type = type;
			UserControlType = userControlType;
			PreviewControlType = previewControlType;
			PreviewRendererType = previewRendererType;
		}

		#endregion

		#region Public Methods

		public NStylePreviewUC CreatePreviewControl()
		{
			// The type needs a public parameterless constructor. For an NAttributeStyleInfo this
			// type is null, and Activator.CreateInstance throws ArgumentNullException.
			return (NStylePreviewUC)Activator.CreateInstance(PreviewControlType);
		}

		public NStylePreviewRenderer CreateStylePreviewRenderer()
		{
			// The same holds here: the type needs a public parameterless constructor and is null
			// for an NAttributeStyleInfo.
			return (NStylePreviewRenderer)Activator.CreateInstance(PreviewRendererType);
		}

		public NStyleEditorUC CreateStyleUserControl()
		{
			// The cast throws if the registered type does not derive from NStyleEditorUC.
			return (NStyleEditorUC)Activator.CreateInstance(UserControlType);
		}
		#endregion
	}

	public class NAppearanceStyleInfo : NStyleInfo
	{
		#region Constructors

		public NAppearanceStyleInfo(Type type, string editorCaption, string tabPageCaption, 
											Type userControlType, Type previewRendererType)
									: base(type, 
											editorCaption, 
											tabPageCaption, 
											userControlType, 
											typeof(NAppearanceStylePreviewUC), 
											previewRendererType)
		{
		}

		#endregion
	}

	/// <summary>
	/// An entry for a style that has an editor but no preview control or renderer.
	/// </summary>
	public class NAttributeStyleInfo : NStyleInfo
	{
		#region Constructors

		public NAttributeStyleInfo(Type type, string editorCaption, string tabPageCaption, Type userControlType)
			: base(type, editorCaption, tabPageCaption, userControlType, null, null)
		{
		}

		#endregion
	}

	/// <summary>
	/// The style information collection
	/// </summary>
	public class NStyleInfoCollection : ArrayList
	{
		#region Instance

		/// <summary>
		/// Created once, when the class is first used. The constructor is private, so this is the
		/// only instance.
		/// </summary>
		public static NStyleInfoCollection	Instance = new NStyleInfoCollection();

		#endregion

		#region Constructors

		/// <summary>
		/// The order of entries matters. A base type registered before one of its derived types
		/// would be matched first when the derived type is looked up.
		/// </summary>
		private NStyleInfoCollection()
		{
			Add(new NAttributeStyleInfo(
				typeof(Nevron.GraphicsCore.NInteractivityStyle),
				"Interactivity Style Editor",
				"Interactivity Style",
				typeof(NInteractivityStyleEditorUC)));

			Add(new NAttributeStyleInfo(
				typeof(Nevron.GraphicsCore.NImageFiltersStyle),
				"Image Filters Style Editor",
				"Image Filters Style",
				typeof(NImageFiltersStyleEditorUC)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NFillStyle),
				"Fill Style Editor",
				"Fill Style",
				typeof(NFillStyleEditorUC),
				typeof(NFillStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NStrokeStyle), 
				"Stroke Style Editor",
				"Stroke Style",
				typeof(NStrokeStyleEditorUC),
				typeof(NStrokeStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NShadowStyle), 
				"Shadow Style Editor",
				"Shadow Style",
				typeof(NShadowStyleEditorUC),
				typeof(NShadowStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NFrameStyle), 
				"Frame Style Editor",
				"Frame Style",
				typeof(NFrameStyleEditorUC),
				typeof(NFrameStylePreviewRenderer)));

			// This entry uses the same preview renderer type as the frame style entry, as does the
			// next one. NAppearanceStylePreviewUC therefore keeps its existing renderer when it
			// switches between these styles.
			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NImageFrameStyle), 
				"Image Frame Style Editor",
				"Image Frame Style",
				typeof(NImageFrameStyleEditorUC),
				typeof(NFrameStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NStandardFrameStyle), 
				"Standard Frame Style Editor",
				"Standard Frame Style",
				typeof(NStandardFrameStyleEditorUC),
				typeof(NFrameStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NBackgroundStyle), 
				"Background Style Editor",
				"Background Style",
				typeof(NBackgroundStyleEditorUC),
				typeof(NBackgroundStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NBackplaneStyle), 
				"Backplane Style Editor",
				"Backplane Style",
				typeof(NBackplaneStyleEditorUC),
				typeof(NBackplaneStylePreviewRenderer)));

			Add(new NAppearanceStyleInfo(
				typeof(Nevron.GraphicsCore.NTextStyle), 
				"Text Style Editor",
				"Text Style",
				typeof(NTextStyleEditorUC),
				typeof(NTextStylePreviewRenderer)));

			// The font and string format of a text style, which the text style editor edits in place, can also
			// be edited on their own.
			Add(new NAttributeStyleInfo(
				typeof(Nevron.GraphicsCore.NFontStyle),
				"Font Style Editor",
				"Font Style",
				typeof(NFontStyleEditorUC)));
			Add(new NAttributeStyleInfo(
				typeof(Nevron.GraphicsCore.NStringFormatStyle),
				"String Format Style Editor",
				"String Format Style",
				typeof(NStringFormatStyleEditorUC)));
			// Entries are not limited to GraphicsCore types; any type can be registered.
			Add(new NAttributeStyleInfo(
				typeof(Nevron.Utility.NValueFormatter), 
				"Value Formatter Editor",
				"Value Formatter",
				typeof(NValueFormatterEditorUC)));
		}

		#endregion

		#region Public Methods

		public NStyleInfo FindStyleInfoForType(Type type, INStyleInfoFilter styleInfoFilter)
		{
			for (int i = 0; i < this.Count; i++)
			{
				NStyleInfo si = (NStyleInfo)this[i];

				// IsAssignableFrom matches the registered type itself and every type derived from
				// it.
				if (si.Type.IsAssignableFrom(type))
				{
					// A filter that returns true rejects the entry and the search moves on. With a
					// null filter, the first match is returned.
					if (styleInfoFilter == null || !styleInfoFilter.FilterStyleInfo(si))
						return si;
				}
			}

			// Null when nothing matches; NAppearanceStylePreviewUC then keeps the renderer it
			// already had.
			return null;
		}

		#endregion
	}
}
