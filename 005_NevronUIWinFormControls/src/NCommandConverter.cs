using System;
using System.ComponentModel;
using System.Globalization;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Type converter of NCommand: expands its properties in property grids and shows its text.
	/// </summary>
	public class NCommandConverter : ExpandableObjectConverter
	{
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			NCommand command = value as NCommand;
			if(command != null && destinationType == typeof(string))
				return command.ToString();
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
}
