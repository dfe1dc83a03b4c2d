using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Edits a shortcut in the shortcut page. The page works on a copy, which becomes the value on OK; the other
	/// shortcuts of the edited object's manager are searched for a clash.
	/// </summary>
	public class NShortcutVisualEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NShortcut shortcut = value as NShortcut;
			if (shortcut == null)
				return value;

			NShortcut copy = (NShortcut)shortcut.Clone();
			NShortcutPropertyPage page = new NShortcutPropertyPage(copy);
			page.m_Shortcuts = GetOtherProviders(context, shortcut);
			using (TemplateForm form = new TemplateForm(page))
			{
				if (form.ShowDialog() != DialogResult.OK)
					return value;
			}
			return copy;
		}

		/// <summary>
		/// The shortcut providers of the manager that the edited object (or the manager itself) belongs to,
		/// without the one that owns the edited shortcut.
		/// </summary>
		static ArrayList GetOtherProviders(ITypeDescriptorContext context, NShortcut edited)
		{
			if (context == null || context.Instance == null)
				return null;
			NCommandBarsManager manager = context.Instance as NCommandBarsManager;
			if (manager == null)
			{
				PropertyDescriptor pd = TypeDescriptor.GetProperties(context.Instance)["Manager"];
				manager = pd == null ? null : pd.GetValue(context.Instance) as NCommandBarsManager;
			}
			if (manager == null)
				return null;

			ArrayList result = new ArrayList();
			foreach (object o in manager.GetShortcutProviders())
			{
				INShortcutProvider item = o as INShortcutProvider;
				if (item != null && (object)item.Shortcut != (object)edited)
					result.Add(item);
			}
			return result;
		}
	}
}
