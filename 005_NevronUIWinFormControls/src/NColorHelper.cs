/*
 * Static colour arithmetic used when painting the controls. It covers alpha blending over a
 * background, linear interpolation, brightness shifts, grey values, and lighter or darker shades
 * through ControlPaint. It also converts between RGB and hue–saturation–luminance. RGB channels
 * are bytes from 0 to 255, while the HSL side uses floats from 0 to 1 for hue, saturation and
 * luminance, which lets SetLuminance round-trip a colour through ColorToHSL and HLStoRGB. A static
 * constructor fills a 256-entry grey table once, and two properties read caption gradient colours
 * from the operating system. Methods that build a colour from channel values return it fully
 * opaque.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	public class NColorHelper
	{
		/// <summary>
		/// Blends front over back as if front were drawn with the given alpha (0–255) and returns
		/// the opaque result. Each channel is front*alpha/255 + back*(255-alpha)/255, truncated to
		/// a byte; for example, red (255,0,0) over blue (0,0,255) at alpha 51 gives (51,0,204).
		/// </summary>
		public static Color CalculateColor(Color front, Color back, int alpha)
		{
			// Solid color obtained when the front color has the same alpha.
			float fSrcR = front.R;
			float fSrcG = front.G;
			float fSrcB = front.B;
			
			float fDstR = back.R;
			float fDstG = back.G;
			float fDstB = back.B;

			float fRr = (fSrcR * alpha) / 255 + fDstR * ((255 - alpha) / 255f);
			float fRg = (fSrcG * alpha) / 255 + fDstG * ((255 - alpha) / 255f);
			float fRb = (fSrcB * alpha) / 255 + fDstB * ((255 - alpha) / 255f);

			byte r = (byte)fRr;
			byte g = (byte)fRg;
			byte b = (byte)fRb;

			return Color.FromArgb(255, r, g, b);
		}

		/// <summary>
		/// Interpolates between two colors
		/// </summary>
		public static Color InterpolateColors(Color color1, Color color2, float percentage)
		{
			int R1 = color1.R;
			int G1 = color1.G;
			int B1 = color1.B;

			int R2 = color2.R;
			int G2 = color2.G;
			int B2 = color2.B;

			// Percentage 0 yields color1's channels and 1 yields color2's; Convert.ToByte rounds
			// to the nearest integer with halves going to the even value, so 0.5 between 0 and 255
			// gives 128, and a result outside 0–255 throws OverflowException.
			byte newR = Convert.ToByte(R1 + (R2-R1)*percentage);
			byte newG = Convert.ToByte(G1 + (G2-G1)*percentage);
			byte newB = Convert.ToByte(B1 + (B2-B1)*percentage);

			Color newColor = Color.FromArgb(newR, newG, newB);

			return newColor;
		}

		/// <summary>
		/// Darkens c2 by interpolating 14% toward black unless it is darker than c1 by more than
		/// percent. For example, c1 brightness 0.8 and percent 0.1 give a threshold of 0.7, so a c2
		/// of brightness 0.75 is darkened and one of 0.6 is returned unchanged.
		/// </summary>
		public static Color AdjustColor(Color c1, Color c2, float percent)
		{
			float brightness1 = c1.GetBrightness();
			float brightness2 = c2.GetBrightness();

			if (brightness2 > (brightness1 - percent))
			{
				c2 = NColorHelper.InterpolateColors(c2, Color.Black, 0.14f);
			}

			return c2;
		}

		/// <summary>
		/// Increases the brightness of a color with the given level
		/// </summary>
		public static Color IncreaseBrightness(Color color1, int level)
		{
			int R1 = color1.R;
			int G1 = color1.G;
			int B1 = color1.B;
			
			// Each channel is shifted by level and clamped at 255, so 200 with level 80 gives 255;
			// a negative sum becomes its absolute value, so 10 with level -30 gives 20.
			int newR = Math.Abs(R1 + level);
			int newG = Math.Abs(G1 + level);
			int newB = Math.Abs(B1 + level);

			if (newR > 255)
				newR = 255;
			if (newG > 255)
				newG = 255;
			if (newB > 255)
				newB = 255;

			byte Red = Convert.ToByte(newR);
			byte Green = Convert.ToByte(newG);
			byte Blue = Convert.ToByte(newB);

			Color newColor = Color.FromArgb(Red, Green, Blue);
			return newColor;
		}

		/// <summary>
		/// Converts a color to grayscale on the given brightness level
		/// </summary>
		public static Color ToGrayScale(Color value, float brightness)
		{
			// Brightness is expected in 0–1 and is scaled to a byte by truncation, so 0.5 gives
			// 127.5 and then grey (127,127,127).
			float rb = (float)(brightness * 255);

			int Red = (byte)rb;
			int Green = (byte)rb;
			int Blue = (byte)rb;
			return Color.FromArgb(Red, Green, Blue);
		}

		#region XP Color Calculations
		/// <summary>
		/// Lookup table where index i holds the opaque grey (i,i,i); it is filled once by the
		/// static constructor.
		/// </summary>
		static public Color[] GrayscaleColors;

		/// <summary>
		/// Returns a Win32 COLORREF, which ColorTranslator.FromWin32 turns into a Color in the
		/// properties below.
		/// </summary>
		[DllImport("user32.dll", CharSet=CharSet.Auto)]
		static extern int GetSysColor(int nIndex);

		static NColorHelper()
		{
			GrayscaleColors = new Color[256];

			for (int i = 0; i < 256; i++)
			{
				GrayscaleColors[i] = Color.FromArgb(i, i, i);
			}
		}

		static public Color ActiveCaptionGradient
		{
			get
			{
				// On systems older than Windows 2000 the result is Color.Empty, so callers have to
				// handle an empty colour.
				if (!NUISystem.IsWin2KOrLater)
				{
					return Color.Empty;
				}

				return ColorTranslator.FromWin32(GetSysColor(27/*COLOR_GRADIENTACTIVECAPTION*/));
			}
		}

		static public Color InactiveCaptionGradient
		{
			get
			{
				if (!NUISystem.IsWin2KOrLater)
				{
					return Color.Empty;
				}

				return ColorTranslator.FromWin32(GetSysColor(28/*COLOR_GRADIENTINACTIVECAPTION*/));
			}
		}

		static public Color Light(Color c)
		{
			// Lightens by a fixed 40% through ControlPaint; Dark and DarkDark below use 30% and
			// 60%.
			return ControlPaint.Light(c, 0.40f);
		}

		public static Color LightLight(Color c)
		{
			return ControlPaint.LightLight(c);
		}

		static public Color Dark(Color c)
		{
			return ControlPaint.Dark(c, 0.30f);
		}

		public static Color DarkDark(Color c)
		{
			return ControlPaint.Dark(c, 0.6f);
		}

		/// <summary>
		/// Compares channel values only, so a named colour such as Color.Red equals
		/// Color.FromArgb(255,0,0) here, unlike Color's own equality, which also compares name and
		/// known-colour state.
		/// </summary>
		public static bool AreEqual(Color c1, Color c2, bool compareAlpha)
		{
			if(compareAlpha)
			{
				return (c1.R == c2.R && c1.G == c2.G && c1.B == c2.B && c1.A == c2.A);
			}
			else
			{
				return (c1.R == c2.R && c1.G == c2.G && c1.B == c2.B);
			}
		}

		#region COLOR CALCULATION
		public struct RGB 
		{
			public int Red, Green, Blue;
			public RGB(int R, int G, int B) 
			{
				Red = R;
				Green = G;
				Blue = B;
			}
		}

		/// <summary>
		/// The constructor takes ints but stores them as floats.
		/// </summary>
		public struct HSL 
		{
			public float Hue, Saturation, Luminance;
			public HSL(int hue, int sat, int lum) 
			{
				Hue = hue;
				Saturation = sat;
				Luminance = lum;
			}
		}

		/// <summary>
		/// Computes one RGB channel from hue h and the m1/m2 bounds worked out by HLStoRGB. h is
		/// first wrapped once into 0–1; the channel rises from m1 to m2 over the first sixth, stays
		/// at m2 up to one half, falls back to m1 by two thirds, and is m1 after that.
		/// </summary>
		public static float HueToRGB(float m1, float m2, float h)
		{
			if (h < 0) h += 1;
			if (h > 1) h -= 1;

			if (6.0 * h < 1) {
				return (m1 + (m2 - m1) * h * 6f);
			}

			if (2.0 * h < 1)
				return m2;

			if (3.0 * h < 2.0)
				return (m1 + (m2 - m1) * ((2.0f/3.0f) - h) * 6f);

			return m1;
		}

		/// <summary>
		/// Parameters come in hue, luminance, saturation order, all in 0–1. For example, H=0,
		/// L=0.5, S=1 gives m2=1 and m1=0; red samples h=1/3 and gets m2, green samples 0 and gets
		/// m1, blue samples -1/3, which wraps to 2/3 and gets m1, so the result is (255,0,0).
		/// </summary>
		public static Color HLStoRGB(float H, float L, float S)
		{
			float R = 0f;
			float G = 0f;
			float B = 0f;
			float m1 = 0;
			float m2 = 0;

			// Zero saturation is a grey whose channels all equal the luminance.
			if (S == 0)           
			{
				R = L;
				G = L;
				B = L;
			}               
			else            
			{
				if (L <= 0.5)                   
				{
					m2 = L * (1 + S);
					}
				else
				{
					m2 = L + S - L * S;
				}
                   
				m1 = 2 * L - m2;
				R = HueToRGB(m1, m2, H + (1.0f/3.0f));
				G = HueToRGB(m1, m2, H);
				B = HueToRGB(m1, m2, H - (1.0f/3.0f));                
			}
  
			Color color = Color.FromArgb((byte)(R*255), (byte)(G*255), (byte)(B*255));
			return color;
		}

		/// <summary>
		/// Writes hue, saturation and luminance in 0–1 through the ref parameters. Pure red gives
		/// max=1 and min=0, so lum=0.5, sat=(1-0)/(2-1-0)=1 and hue=0.
		/// </summary>
		public static void ColorToHSL(Color c, ref float hue, ref float sat, ref float lum)
		{
			float r = (float)c.R;
			r /= 255;
			float g = (float)c.G;
			g /= 255;
			float b = (float)c.B;
			b /= 255; 
			float max = Math.Max(r, Math.Max(g, b));
			float min = Math.Min(r, Math.Min(g, b));

			lum = (float)((max + min) / 2.0);

			// Equal channels mean a grey: saturation is 0 and hue is set to 0.
			if (max == min)
			{
				sat = 0;
				hue = 0; //undefined hue
				return;
			}

			if (lum < 0.5)
			{
				sat = (max - min) / (max + min);
			}
			else
			{
				sat = (max - min) / (2 - max - min);
			}
			float delta = max - min;

			// The hue sector is picked by the largest channel, and dividing by 6 maps it to 0–1. A
			// negative value wraps, so (255,0,128) gives roughly -0.5/6 = -0.083 and then 0.917.
			if (r == max)
			{
				hue = (g - b) / delta;

			}
			else if (g == max)
			{
				hue = 2 + (b - r) / delta;
			}
			else
			{
			hue = 4 + (r - g) / delta;
			}
			hue = hue / 6;
			if (hue < 0)
			{
				hue = hue + 1;
			}

		}

		/// <summary>
		/// Keeps the colour's hue and saturation and replaces its luminance. The colour is rebuilt
		/// by HLStoRGB, so it comes back opaque.
		/// </summary>
		public static void SetLuminance(ref Color c, float luminance)
		{
			float hue = 0f, sat = 0f, lum = 0f;
			ColorToHSL(c, ref hue, ref sat, ref lum);
			c = HLStoRGB(hue, luminance, sat);
		}
		#endregion
		#endregion
	}
}
