using System;
using System.Text;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;
using System.Resources;
using System.Reflection;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// General system operations
	/// </summary>
	public class NUISystem
	{
		#region Control Cloning

		/// <summary>
		/// Copies fields, marked with the [NCloneableField] attribute 
		/// from one object to another
		/// </summary>
		/// <param name="from">from object</param>
		/// <param name="to">to object</param>
		public static void CopyCloneableFields(object from, object to)
		{
			// Get the fields from one control
			BindingFlags bindingFlags = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
			// Fields come from the source type, so the target must have the same fields, or
			// SetValue throws.
			FieldInfo[] fieldInfo = from.GetType().GetFields(bindingFlags);

			foreach(FieldInfo info in fieldInfo)
			{
				// With inherit set to true, an attribute declared on an overridden member also
				// counts.
				object[] attributes = info.GetCustomAttributes(typeof(NCloneableField), true);
				if(attributes.Length>0)
					info.SetValue(to, info.GetValue(from));
			}

		}

		/// <summary>
		/// Copies the first order control values for all non-contained controls
		/// </summary>
		/// <param name="from">from control</param>
		/// <param name="to">to contorl</param>
		public static void CopyControlValues(Control from, Control to)
		{
			to.Location			= from.Location;
			to.Size				= from.Size;
			to.Dock				= from.Dock;
			to.Anchor			= from.Anchor;
			to.Enabled			= from.Enabled;
			to.Text				= from.Text;
			to.Region			= from.Region;
			to.Font				= from.Font;
			to.AllowDrop		= from.AllowDrop;
		}

		/// <summary>
		/// Copies fields from one object to another
		/// </summary>
		/// <param name="from">from object (source)</param>
		/// <param name="to">to object (destination)</param>
		/// <returns>true if the fields were copied</returns>
		public static bool CopyFields(object from, object to)
		{
			// Get the fields from one control
			BindingFlags bindingFlags = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
			// Fields come from the target type and are read from the source, so the source must be
			// the same type or derive from it.
			FieldInfo[] fieldInfo = to.GetType().GetFields(bindingFlags);

			try
			{
				foreach(FieldInfo info in fieldInfo)
				{
					// skip all delegates and non serialized fields
					if(IsTypeDelegate(info.FieldType) || ((info.Attributes &System.Reflection.FieldAttributes.NotSerialized) == System.Reflection.FieldAttributes.NotSerialized))
						continue;

					// see if we have a custom attribute
					object[] attributes = info.GetCustomAttributes(typeof(NNonCloneableField), true);
					// Fields marked NNonCloneableField are left unchanged on the target.
					if(attributes.Length>0)
						continue;
					info.SetValue(to, info.GetValue(from));
				}

				return true;
			}
			catch(Exception ex)
			{
				// The first failure stops the copy, so fields already set stay copied and the rest
				// keep their old values.
				MessageBox.Show("Could not copy fields due to:\n" + ex.Message);
				return false;
			}
		}
		#endregion
		#region Serialization Helpers
		/// <summary>
		/// Returns a value indicating whether any visible property of the object graph should be serialized
		/// </summary>
		/// <param name="graph">object to serialize</param>
		/// <returns>true if a property should be serialized</returns>
		public static bool ShouldSerializeObject(object graph)
		{
			PropertyDescriptorCollection props = TypeDescriptor.GetProperties(graph);
			foreach (PropertyDescriptor prop in props)
			{
				// Hidden properties are never written by the designer, so they do not count toward
				// serialization.
				if (prop.SerializationVisibility==DesignerSerializationVisibility.Hidden)
					continue;
	
				DefaultValueAttribute defaultValueAttr = prop.Attributes[typeof(DefaultValueAttribute)] as DefaultValueAttribute;
				if (defaultValueAttr != null)
				{
					object value = prop.GetValue(graph);
					// A null value never counts as different from the default, even when the
					// default is not null.
					if (value != null && !value.Equals(defaultValueAttr.Value))
						return true;

				}
				else if (prop.ShouldSerializeValue(graph))
					return true;
			}

			return false;
		}
		/// <summary>
		/// Determines if a type is a delegate one
		/// </summary>
		/// <param name="t">type</param>
		/// <returns>true if the type is delegate</returns>
		public static bool IsTypeDelegate(Type t)
		{
			// Interfaces and value types can never derive from Delegate, so the walk up the base
			// types is skipped for them.
			if ((t.IsInterface)	|| t.IsValueType)
				return false;

			bool hasDelegateParent=false;
			Type parent = t.BaseType;
			// Walks up the base types; every delegate type derives from Delegate, usually through
			// MulticastDelegate.
			while(parent!=null && parent!=typeof(object))
			{
				if (parent == typeof(Delegate))
				{
					hasDelegateParent = true;
					break;
				}

				parent = parent.BaseType;
			}

			return hasDelegateParent;
		}
		#endregion
		#region Win32 helpers
		/// <summary>
		/// Returns a value indicating whether the OS is Win2000 or later
		/// </summary>
		public static bool IsWin2KOrLater
		{
			get
			{
				OperatingSystem os = Environment.OSVersion;
				if (os.Platform == PlatformID.Win32NT)
				{
					Version ver = os.Version;
					// NT major version 5 is Windows 2000.
					if (ver.Major >= 5)
						return true;
				}
				return false;
			}
		}
		#endregion

		#region Global Methods
		/// <summary>
		/// Extracts all white spaces from a string
		/// </summary>
		/// <param name="text">String</param>
		/// <returns>String containing only the white spaces of the specified text</returns>
		public static string ExtractWhiteSpaces(string text)
		{
			char[] chars = text.ToCharArray();

			int length = chars.Length;
			
			char c;
			System.Text.StringBuilder builder = new System.Text.StringBuilder(text.Length);
			for(int i = 0; i < length; i++)
			{
				c = chars[i];
				// Only the plain space character is kept; tabs and newlines are dropped.
				if(c == ' ')
					builder.Append(c);
			}
			return builder.ToString();
		}

		/// <summary>
		/// Returns the a location at which a rectangle occupying the specified screen location would appear at the center of the screen.
		/// </summary>
		/// <param name="size">Size of the rectangle</param>
		/// <returns>Location at which a rectangle occupying the specified screen location would appear at the center of the screen</returns>
		public static Point GetCenterScreenLocation(Size size)
		{
			Rectangle bounds = SystemInformation.VirtualScreen;

			// Uses the size of the whole virtual screen, which spans all monitors, and ignores its
			// origin; a 100 wide rectangle on a 1920 wide screen gets x = 910.
			int x = (bounds.Width - size.Width) / 2;
			int y = (bounds.Height - size.Height) / 2;

			return new Point(x, y);
		}

		/// <summary>
		/// Returns a location at which a rectangle occupying the specified screen location
		///	would appear at the center of the specified bounds.	
		/// </summary>
		/// <param name="bounds">Bounds</param>
		/// <param name="size">Size of the rectangle</param>
		/// <returns>Location at which a rectangle occupying the specified screen location
		///	would appear at the center of the specified bounds.</returns>
		public static Point GetCenterLocation(Rectangle bounds, Size size)
		{
			// A rectangle larger than the bounds gets a location before the top left corner of the
			// bounds.
			int x = bounds.Left + (bounds.Width - size.Width)/2;
			int y = bounds.Top + (bounds.Height - size.Height)/2;

			return new Point(x, y);
		}
		#endregion

	}
}
