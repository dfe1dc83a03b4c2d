/*
 * Pairs a default color with a custom color and a flag that chooses between them. Color works out
 * which one is in force, and the Light, Dark and GetGrayed members derive shades from that result,
 * so they follow whichever color applies.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Describes a color used by generic chrepresentation element. 
	/// </summary>
	[Serializable]
	public class NColorInfo
	{
		public NColorInfo()
		{
			m_bUseDefault = true;
			CustomColor = Color.Empty;
			DefaultColor = Color.Empty;
		}
		public NColorInfo(Color def)
		{
			// Both colors start as def, so clearing IsDefault later still yields def until
			// CustomColor is changed.
			DefaultColor = CustomColor = def;
			m_bUseDefault = true;
		}
		public NColorInfo(NColorInfo info)
		{
			DefaultColor = info.DefaultColor;
			CustomColor = info.CustomColor;
			// The flag is copied as well, so the copy resolves to the same Color.
			m_bUseDefault = info.m_bUseDefault;
		}
		public override int GetHashCode()
		{
			return base.GetHashCode ();
		}

		public override bool Equals(object obj)
		{
			if(!(obj is NColorInfo) )
			{
				return false;
			}
			else
			{
				NColorInfo info = obj as NColorInfo;
				if(info.DefaultColor == DefaultColor &&
					info.CustomColor == CustomColor &&
					info.m_bUseDefault == m_bUseDefault)
				{
					return true;
				}
				else
				{
					return false;
				}
			}
		}

		public Color Light { get { return ControlPaint.Light(Color); } }
		public Color LightLight { get { return ControlPaint.LightLight (Color); } }
		public Color Dark { get { return ControlPaint.Dark(Color); } }
		public Color DarkDark { get { return ControlPaint.DarkDark (Color); } }


		public Color Color
		{
			get
			{
				if(m_bUseDefault)
				{
					return DefaultColor;
				}
				else
				{
					// Color.Empty stands for "no custom color": with IsDefault false and
					// CustomColor empty, DefaultColor is returned instead.
					if(CustomColor != Color.Empty)
					{
						return CustomColor;
					}
					else
					{
						return DefaultColor;
					}
				}
			}
		}

		public Color GetGrayed(int level)
		{
			return NColorHelper.IncreaseBrightness(Color,level);
		}

		/// <summary>
		/// While set, Color is the DefaultColor.
		/// </summary>
		public bool IsDefault
		{
			get { return m_bUseDefault; }
			set { m_bUseDefault = value; }
		}

		public Color DefaultColor;
		public Color CustomColor;
		internal bool m_bUseDefault;
	}
}
