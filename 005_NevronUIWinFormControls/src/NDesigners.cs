/*
 * Groups design-time support. Empty designer subclasses attach the shared command-control designer
 * to particular controls. Property-grid editors paint an image-list preview by index, open the
 * modal editor of a border or palette, create list box items, and edit PaletteInheritance flags as
 * a checked drop-down list.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Designers of the controls. They apply the design-time licence check of NCommandControlDesigner.
	/// </summary>
	internal class NButtonDesigner : NCommandControlDesigner
	{
	}

	internal class NColorBarDesigner : NCommandControlDesigner
	{
	}

	internal class NProgressBarDesigner : NCommandControlDesigner
	{
	}

	internal class NScrollBarDesigner : NCommandControlDesigner
	{
	}

	/// <summary>
	/// Shows in the property grid the image that an ImageIndex names in the ImageList of the edited object.
	/// </summary>
	public class NImageIndexEditor : UITypeEditor
	{
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override void PaintValue(PaintValueEventArgs e)
		{
			ImageList list = GetImageList(e.Context);
			// Nothing is painted when no image list is found or when the value is not a boxed int.
			if (list == null || !(e.Value is int))
				return;
			int index = (int)e.Value;
			// Indices outside 0..Count-1, such as -1, draw nothing.
			if (index >= 0 && index < list.Images.Count)
				e.Graphics.DrawImage(list.Images[index], e.Bounds);
		}

		protected virtual ImageList GetImageList(ITypeDescriptorContext context)
		{
			if (context == null || context.Instance == null)
				return null;
			// The list is looked up through the edited object's property named "ImageList". An
			// object without that property, or whose value is not an ImageList, yields null.
			// Derived editors can override this lookup.
			PropertyDescriptor pd = TypeDescriptor.GetProperties(context.Instance)["ImageList"];
			return pd == null ? null : pd.GetValue(context.Instance) as ImageList;
		}
	}

	public class NImageListIndexEditor : NImageIndexEditor
	{
	}

	/// <summary>
	/// Edits a control border in its editor dialog.
	/// </summary>
	public class NControlBorderTypeEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NControlBorder border = value as NControlBorder;
			// The same reference is returned whatever the dialog does, so any edits must act on
			// the border object itself.
			if (border != null)
				border.ShowEditor();
			return value;
		}
	}

	/// <summary>
	/// Edits a palette in its editor dialog.
	/// </summary>
	public class NPaletteEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			NPalette palette = value as NPalette;
			// OnComponentChanged is raised only for an OK result with a context, which tells the
			// designer the component changed. Cancel or a null context returns the value with no
			// notice.
			if (palette != null && palette.ShowEditor() == DialogResult.OK && context != null)
				context.OnComponentChanged();
			return value;
		}
	}

	/// <summary>
	/// Adds NListBoxItem objects to a list's items.
	/// </summary>
	public class NListBoxItemCollectionEditor : CollectionEditor
	{
		public NListBoxItemCollectionEditor(Type type) : base(type)
		{
		}

		/// <summary>
		/// The editor's Add button creates NListBoxItem instances, whatever the collection's own
		/// item type.
		/// </summary>
		protected override Type CreateCollectionItemType()
		{
			return typeof(NListBoxItem);
		}
	}

	/// <summary>
	/// Shows a PaletteInheritance as its combined flags.
	/// </summary>
	public class PaletteInheritanceConverter : EnumConverter
	{
		public PaletteInheritanceConverter() : base(typeof(PaletteInheritance))
		{
		}
	}

	/// <summary>
	/// Edits the PaletteInheritance flags in a drop-down list of check boxes.
	/// </summary>
	public class PaletteInheritanceEditor : UITypeEditor
	{
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			// Without an editor service, or for a value that is not a PaletteInheritance, the
			// value comes back unchanged.
			IWindowsFormsEditorService service = provider == null ? null : (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			if (service == null || !(value is PaletteInheritance))
				return value;

			PaletteInheritance flags = (PaletteInheritance)value;
			// The result is rebuilt from these three flags only, so any other bit set in the
			// incoming value is not carried over.
			PaletteInheritance[] parts = { PaletteInheritance.Style3D, PaletteInheritance.UseThemes, PaletteInheritance.ColorTable };
			CheckedListBox list = new CheckedListBox();
			list.CheckOnClick = true;
			// Each item starts checked when its bit is set; Style3D | ColorTable checks the first
			// and third items.
			foreach (PaletteInheritance part in parts)
				list.Items.Add(part, (flags & part) != 0);

			// DropDownControl blocks until the drop-down closes, so the check marks read below are
			// the user's final choice.
			service.DropDownControl(list);

			// Checking only UseThemes yields UseThemes; unchecking every item yields None.
			flags = PaletteInheritance.None;
			foreach (PaletteInheritance part in list.CheckedItems)
				flags |= part;
			list.Dispose();
			return flags;
		}
	}
}

namespace Nevron.UI.WinForm.Controls.Design
{
	internal class NColorPoolDesigner : NCommandControlDesigner
	{
	}
}

namespace Nevron.WinForm.Design
{
	/// <summary>
	/// The base type is fully qualified because this namespace has no using for the controls
	/// namespace.
	/// </summary>
	internal class NWaitingBarDesigner : Nevron.UI.WinForm.Controls.NCommandControlDesigner
	{
	}
}
