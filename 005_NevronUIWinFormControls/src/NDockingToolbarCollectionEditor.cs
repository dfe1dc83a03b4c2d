/*
 * A modal property-grid editor for a toolbar collection: it shows the collection's property page
 * in a TemplateForm dialog, then reports a component change and returns the same collection
 * object.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Edits the manager's toolbars in the toolbar collection page.
	/// </summary>
	public class NDockingToolbarCollectionEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NDockingToolbarCollection toolbars = value as NDockingToolbarCollection;
			// Any value that is not a toolbar collection is returned unchanged, and no dialog is
			// shown.
			if (toolbars == null)
				return value;

			using (TemplateForm form = new TemplateForm(toolbars.PropertyPage))
				form.ShowDialog();
			// The dialog's result is ignored, so the change is reported even after the dialog is
			// cancelled.
			if (context != null)
				context.OnComponentChanged();
			return value;
		}
	}
}
