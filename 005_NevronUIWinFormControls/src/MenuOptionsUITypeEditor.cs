/*
 * Lets a property grid open a modal dialog for NMenuOptions, and tells the designer about a change
 * only when the dialog closes with OK.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Edits a command's child menu options in their dialog.
	/// </summary>
	public class MenuOptionsUITypeEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NMenuOptions options = value as NMenuOptions;
			// Without a context the dialog still runs, but no change is reported. The same object
			// is returned in every case.
			if (options != null && options.ShowEditor() == DialogResult.OK && context != null)
				context.OnComponentChanged();
			return value;
		}
	}
}
