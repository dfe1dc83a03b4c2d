using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;

using Nevron.Utility;

namespace Nevron.Editors
{
	///<summary>
	/// This class extends UITypeEditor and provides a modal style editor window for any
	/// style data class (NStyle derived class). To use this class:
	/// 1. Use the EditorAttribute attribute to specify that a property is edited
	/// using a style editor.
	/// 2. In the EditorAttribute attribute specify that UITypeEditor should be derived 
	/// by this class.
	/// 3. Let a style editor (for example Nevron.Editors.TextStyleEditor) handle the modified event
	/// and assign the returned style to the object property in the handler.
	///</summary>
	// A class that provides a modal style editor for a certain attribute
	// For key description of editing see UITypeEditor class
	public abstract class NAttributeTypeEditor : UITypeEditor
	{
		protected Type m_StyleType;
		protected Type m_StyleEditorType;

		/// <summary>
		/// The editor type must be a Form that implements INAttributeEditor; otherwise editing
		/// returns the input unchanged.
		/// </summary>
		public NAttributeTypeEditor(Type styleType, Type styleEditorType)
		{
			m_StyleType = styleType;
			m_StyleEditorType = styleEditorType;
		}

		#region UITypeEditor Overrides
	
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}
		/// <summary>
		/// Returns the input object when the editor cannot be created or the dialog is cancelled,
		/// so the property stays as it was.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object inObj)
		{
			//initialize an editor
			INAttributeEditor editor = Activator.CreateInstance(m_StyleEditorType) as INAttributeEditor;
			Form mainFrame = editor as Form;

			if (editor == null || mainFrame == null)
			{
				return inObj;
			}

			// The type must be prepared before the attribute is assigned.
			editor.PrepareToEditType(m_StyleType);

			//pass the style as an argument to the editor
			editor.Attribute = (INAttribute)inObj;
			editor.AllowAutomatic = AllowAutomatic;

			mainFrame.StartPosition = FormStartPosition.CenterParent; 

			// Only Cancel counts as cancelled; any other dialog result returns the edited
			// attribute.
			if (mainFrame.ShowDialog() == DialogResult.Cancel)
			{
				//editor cancelled
				return inObj;
			}

			//return the result
			return editor.Attribute;
		}

		/// <summary>
		/// Returns true only when the dialog closed with a result other than Cancel; on failure
		/// outObj is the input.
		/// </summary>
		public static bool Edit(Type attributeEditorType, Type attrubuteType, bool allowAutomatic, object inObj, out object outObj)
		{
			//initialize an editor
			INAttributeEditor editor = Activator.CreateInstance(attributeEditorType) as INAttributeEditor;
			Form mainFrame = editor as Form;

			if (editor == null || mainFrame == null)
			{
				outObj = inObj;
				return false;
			}

			editor.PrepareToEditType(attrubuteType);
			
			//pass the style as an argument to the editor
			editor.Attribute = (INAttribute)inObj;
			editor.AllowAutomatic = allowAutomatic;

			mainFrame.StartPosition = FormStartPosition.CenterParent; 

			if (mainFrame.ShowDialog() == DialogResult.Cancel)
			{
				//editor cancelled
				outObj = inObj;
				return false;
			}

			//return the result
			outObj = editor.Attribute;
			return true;
		}

		/// <summary>
		/// In automatic mode the input is handed over as the automatic attribute, and a failure or
		/// cancel yields null rather than the input.
		/// </summary>
		public static bool Edit(Type attributeEditorType, Type attrubuteType, object inObj, bool automaticStyle, out object outObj)
		{
			//initialize an editor
			INAttributeEditor editor = Activator.CreateInstance(attributeEditorType) as INAttributeEditor;
			Form mainFrame = editor as Form;

			if (editor == null || mainFrame == null)
			{
				outObj = automaticStyle ? null : inObj;
				return false;
			}

			editor.PrepareToEditType(attrubuteType);
			
			//pass the style as an argument to the editor
			if (automaticStyle)
			{
				editor.SetAutomaticAttribute((INAttribute)inObj);
			}
			else
			{
				editor.Attribute = (INAttribute)inObj;
			}

			mainFrame.StartPosition = FormStartPosition.CenterParent; 

			if (mainFrame.ShowDialog() == DialogResult.Cancel)
			{
				//editor cancelled
				outObj = automaticStyle ? null : inObj;
				return false;
			}

			//return the result
			outObj = editor.Attribute;
			return true;
		}

		#endregion

		#region Properties

		/// <summary>
		/// Passed to the editor by EditValue and by the first Edit overload; the automatic-mode
		/// overload does not set it.
		/// </summary>
		public virtual bool AllowAutomatic
		{
			get
			{
				return true;	
			}
		}

		#endregion
	}
}
