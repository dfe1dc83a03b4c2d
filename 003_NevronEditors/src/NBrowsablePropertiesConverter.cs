/*
 * An expandable type converter that, when a value is expanded, shows only its browsable
 * properties. It also drops any property whose attributes include EditorBrowsable(Never).
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Windows.Forms.Design;

namespace Nevron.Editors
{
	internal class NBrowsablePropertiesConverter : ExpandableObjectConverter
	{
		public NBrowsablePropertiesConverter()
		{
		}

		public override bool GetPropertiesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		public override PropertyDescriptorCollection GetProperties(ITypeDescriptorContext context, object value, Attribute[] attributes)
		{
			// With no context or no value it returns null, so no properties are listed.
			if (context == null || value == null)
			{
				return null; 
			}
			
			object obj = value;
			PropertyDescriptorCollection props = TypeDescriptor.GetProperties(obj, new Attribute[] {new BrowsableAttribute(true)});

			PropertyDescriptorCollection properties = new PropertyDescriptorCollection(null);

			for (int i = 0; i < props.Count; i++)
			{
				try
				{
					PropertyDescriptor descriptor = props[i];

					// Contains compares attributes by equality, so only the Never state is
					// filtered out and Advanced properties stay.
					if (!descriptor.Attributes.Contains(new EditorBrowsableAttribute(EditorBrowsableState.Never)))
					{
						properties.Add(descriptor);
					}
				}
				catch (Exception e)
				{
					// A property that throws here is reported in a message box and skipped, and
					// the loop goes on with the rest.
					MessageBox.Show (e.Message);
				}
			}

			return properties;
		}

	}
}
