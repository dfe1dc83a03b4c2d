using System.Drawing;

namespace Nevron.Editors
{
	/// <summary>
	/// Panel that shows a bitmap inside its outline. Derived panels draw the bitmap on request; a panel
	/// made with a bitmap shows that bitmap.
	/// </summary>
	internal class BitmapPanel : NPanel
	{
		#region Constructors
		public BitmapPanel(ImageSelector imageSelector, int nDistanceFromBorder) : base(imageSelector, nDistanceFromBorder)
		{
			m_bOwnsBitmap = true;
		}
		public BitmapPanel(ImageSelector imageSelector, int nDistanceFromBorder, Bitmap bitmap) : base(imageSelector, nDistanceFromBorder)
		{
			m_Bitmap = bitmap;
		}
		#endregion

		#region Properties
		public Bitmap Bitmap
		{
			get
			{
				return m_Bitmap;
			}
		}
		#endregion

		#region Overrides
		/// <summary>
		/// Requests the bitmap when there is none or, where the size matters, when its size no longer fits the
		/// panel, then draws it stretched inside the outline.
		/// </summary>
		public override void OnPanelPaintContents(Graphics graphics)
		{
			Rectangle paintRect = GetPaintRectangle();
			Size szBitmap = new Size(paintRect.Width - 1, paintRect.Height - 1);
			if (szBitmap.Width <= 0 || szBitmap.Height <= 0)
			{
				return;
			}
			if (m_Bitmap == null || (IsBitmapSizeRelevant() && m_Bitmap.Size != szBitmap))
			{
				OnRequestBitmap(szBitmap);
			}
			if (m_Bitmap != null)
			{
				graphics.DrawImage(m_Bitmap, new Rectangle(paintRect.X + 1, paintRect.Y + 1, szBitmap.Width, szBitmap.Height));
			}
			graphics.DrawRectangle(Pens.Black, paintRect);
		}
		/// <summary>
		/// Drops a requested bitmap so that it is drawn again; a given bitmap stays.
		/// </summary>
		public override void Clear()
		{
			if (m_Bitmap != null && m_bOwnsBitmap)
			{
				m_Bitmap.Dispose();
				m_Bitmap = null;
			}
			Invalidate();
		}
		#endregion

		#region Overridables
		/// <summary>
		/// Makes m_Bitmap for the given size. A panel made with a bitmap keeps it.
		/// </summary>
		protected virtual void OnRequestBitmap(Size szBitmapSize)
		{
		}
		/// <summary>
		/// Whether the bitmap is made for the panel's size (and made again when that changes).
		/// </summary>
		protected virtual bool IsBitmapSizeRelevant()
		{
			return m_bOwnsBitmap;
		}
		#endregion

		#region Data
		protected Bitmap m_Bitmap;
		private readonly bool m_bOwnsBitmap;
		#endregion
	}
}
