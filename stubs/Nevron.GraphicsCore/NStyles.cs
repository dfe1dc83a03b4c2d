// Stands in for the style objects of the outside Nevron.GraphicsCore library: fill, colour fill,
// stroke, font and text styles (plain data that the drawing device reads).
using System;
using System.Drawing;
using Nevron.Utility;

namespace Nevron.GraphicsCore
{
	[Serializable]
	public abstract class NFillStyle
	{
		public abstract bool IsTransparent();
	}

	[Serializable]
	public class NColorFillStyle : NFillStyle
	{
		public NColorFillStyle(Color color)
		{
			m_Color = color;
		}

		public Color Color
		{
			get { return m_Color; }
		}

		public override bool IsTransparent()
		{
			return m_Color.A == 0;
		}

		Color m_Color;
	}

	[Serializable]
	public class NStrokeStyle
	{
		/// <summary>
		/// The width is in pixels.
		/// </summary>
		public NStrokeStyle(float width, Color color)
		{
			m_Width = new NLength(width, NGraphicsUnit.Pixel);
			m_Color = color;
		}

		public NLength m_Width;
		public Color m_Color;
	}

	[Serializable]
	public class NFontStyle
	{
		public NFontStyle()
		{
			m_Name = "Arial";
			m_EmSize = new NLength(9, NGraphicsUnit.Point);
			m_Style = FontStyle.Regular;
		}

		public string Name
		{
			get { return m_Name; }
		}

		public NLength EmSize
		{
			get { return m_EmSize; }
		}

		public FontStyle Style
		{
			get { return m_Style; }
		}

		string m_Name;
		NLength m_EmSize;
		FontStyle m_Style;
	}

	/// <summary>
	/// Font and fill of drawn text.
	/// </summary>
	[Serializable]
	public class NTextStyle : INReferenceHolder
	{
		public NTextStyle()
		{
			m_FontStyle = new NFontStyle();
			m_FillStyle = new NColorFillStyle(Color.Black);
		}

		public NFontStyle FontStyle
		{
			get { return m_FontStyle; }
		}

		public void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			lIIl1llI1.UpdateReferences(this, provider);
		}

		public void CreateNonSerializedObjects()
		{
			lIIl1llI1.CreateNonSerializedObjects(this);
		}

		public INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		public NFillStyle m_FillStyle;
		NFontStyle m_FontStyle;
		[NonSerialized]
		[NReferenceField]
		INReferenceProvider m_Provider;
	}
}
