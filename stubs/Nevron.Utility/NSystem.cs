// Stands in for the small helpers of the outside Nevron.Utility library: NSystem (ranges, enum names),
// NNameConverter (type names shown as words), NImageIndexAttribute (the icon index of a class) and
// NColorStringConverter (colours as text).
using System;
using System.Drawing;
using System.Globalization;
using System.Text;

namespace Nevron.Utility
{
	public class NSystem
	{
		public static void EnsureRange(float min, float max, ref float value)
		{
			if (value < min)
			{
				value = min;
			}
			else if (value > max)
			{
				value = max;
			}
		}

		public static int EnumStringToValue(Type enumType, string name)
		{
			return Convert.ToInt32(Enum.Parse(enumType, name));
		}

		public static string EnumValueToString(Type enumType, int value)
		{
			return Enum.GetName(enumType, value);
		}
	}

	public class NNameConverter
	{
		/// <summary>
		/// Turns a (full) type name such as Nevron.GraphicsCore.NFillStyle into words ("Fill Style"): the namespace
		/// and the N prefix go, a trailing "Style" goes when removeStyle is set, and the words are parted by spaces
		/// when separateWords is set.
		/// </summary>
		public static string TypeNameToName(string typeName, bool removeStyle, bool separateWords)
		{
			string name = typeName.Substring(typeName.LastIndexOf('.') + 1);
			if (name.Length > 1 && name[0] == 'N' && char.IsUpper(name[1]))
			{
				name = name.Substring(1);
			}
			if (removeStyle && name.EndsWith("Style") && name.Length > 5)
			{
				name = name.Substring(0, name.Length - 5);
			}
			if (!separateWords)
			{
				return name;
			}
			StringBuilder words = new StringBuilder();
			for (int i = 0; i < name.Length; i++)
			{
				if (i > 0 && char.IsUpper(name[i]) && !char.IsUpper(name[i - 1]))
				{
					words.Append(' ');
				}
				words.Append(name[i]);
			}
			return words.ToString();
		}
	}

	/// <summary>
	/// Writes a colour as its ARGB value in hexadecimal and reads it back.
	/// </summary>
	public class NColorStringConverter
	{
		public static string Color2String(Color color)
		{
			return color.ToArgb().ToString("X8", CultureInfo.InvariantCulture);
		}

		public static Color String2Color(string text)
		{
			return Color.FromArgb(int.Parse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture));
		}
	}

	/// <summary>
	/// The index of a class's icon in its image list.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public sealed class NImageIndexAttribute : Attribute
	{
		public NImageIndexAttribute(int imageIndex)
		{
			m_nImageIndex = imageIndex;
		}

		public int ImageIndex
		{
			get { return m_nImageIndex; }
		}

		/// <summary>
		/// -1 when the type has no index.
		/// </summary>
		public static int GetImageIndexFromType(Type type)
		{
			NImageIndexAttribute attribute = (NImageIndexAttribute)Attribute.GetCustomAttribute(type, typeof(NImageIndexAttribute));
			return attribute == null ? -1 : attribute.ImageIndex;
		}

		readonly int m_nImageIndex;
	}
}
