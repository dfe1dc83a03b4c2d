/*
 * Shows an image file in a selector panel. When a bitmap is requested it loads the file, stretches
 * it to the requested size, keeps that copy in m_OriginalBitmap and renders the displayed m_Bitmap
 * from it through an NImageFillStyle, applying m_nAlpha when the alpha channel is enabled.
 * SetAlpha rebuilds the preview from the kept copy without rereading the file, while assigning
 * FileName drops both bitmaps so the next request reloads. Clones start with no bitmaps and build
 * their own.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

using Nevron.GraphicsCore;

namespace Nevron.Editors
{
    /// <summary>
    /// Panel that displays an image loaded from a file
    /// </summary>
    internal class ImageFilePanel : BitmapPanel
    {
        #region Constructors

        /// <summary>
        /// Only stores the arguments; nothing is read from disk until a bitmap is requested.
        /// </summary>
        public ImageFilePanel(ImageSelector imageSelector,
            int nDistanceFromBorder,
            string sFileName,
            string sAlias,
            bool bStoreInGallery)
            : base(imageSelector, nDistanceFromBorder)
        {
            m_sFileName = sFileName;
            m_sAlias = sAlias;
            m_bStoreInGallery = bStoreInGallery;
        }
        #endregion

        #region Properties
        public bool StoreInGallery
        {
            get
            {
                return m_bStoreInGallery;
            }
            set
            {
                m_bStoreInGallery = value;
            }
        }
        public string FileName
        {
            get
            {
                return m_sFileName;
            }
            set
            {
                m_sFileName = value;
                // Disposing both cached bitmaps here makes the next OnRequestBitmap load the new
                // file instead of showing the old image.
                if (m_Bitmap != null)
                {
                    m_Bitmap.Dispose();
                    m_Bitmap = null;
                }
                if (m_OriginalBitmap != null)
                {
                    m_OriginalBitmap.Dispose();
                    m_OriginalBitmap = null;
                }
            }
        }
        public string Alias
        {
            get
            {
                return m_sAlias;
            }
            set
            {
                m_sAlias = value;
            }
        }
        #endregion

        #region Overrides
        protected override void OnRequestBitmap(Size szBitmapSize)
        {
            if (m_Bitmap != null)
            {
                m_Bitmap.Dispose();
                m_Bitmap = null;
            }

            if (m_OriginalBitmap != null)
            {
                m_OriginalBitmap.Dispose();
                m_OriginalBitmap = null;
            }

            m_OriginalBitmap = GetThumbImage(szBitmapSize);

            NImageFillStyle imageStyle;
            if (m_bEnableAlphaChannel)
            {
                // The cast keeps only the low byte, so in an unchecked context an alpha of 300
                // becomes 44; m_nAlpha stays 0 until SetAlpha is called.
                imageStyle = new NImageFillStyle(m_OriginalBitmap, (byte)m_nAlpha);
            }
            else
            {
                imageStyle = new NImageFillStyle(m_OriginalBitmap);
            }
            m_Bitmap = imageStyle.CreatePreview(szBitmapSize, Color.Black, 0);

            imageStyle.Dispose();
        }
        public override object Clone()
        {
            // MemberwiseClone shares the bitmap references, and nulling them keeps the clone from
            // disposing or drawing the original's bitmaps.
            ImageFilePanel id = (ImageFilePanel)this.MemberwiseClone();

            id.m_Bitmap = null;
            id.m_OriginalBitmap = null;

            return id;
        }
        public override void Dispose()
        {
            if (m_OriginalBitmap != null)
            {
                m_OriginalBitmap.Dispose();
                m_OriginalBitmap = null;
            }
        }
        public override void SetAlpha(int nAlpha)
        {
            // Before any bitmap is loaded only the value is stored, and it applies on the next
            // OnRequestBitmap.
            m_nAlpha = nAlpha;
            if (m_Bitmap != null)
            {
                m_Bitmap.Dispose();
                m_Bitmap = null;
            }

            if (m_OriginalBitmap != null)
            {
                NImageFillStyle imageStyle;
                if (m_bEnableAlphaChannel)
                {
                    imageStyle = new NImageFillStyle(m_OriginalBitmap, (byte)m_nAlpha);
                }
                else
                {
                    imageStyle = new NImageFillStyle(m_OriginalBitmap);
                }
                m_Bitmap = imageStyle.CreatePreview(new Size(m_OriginalBitmap.Width, m_OriginalBitmap.Height),
                                                                   Color.Black, 0);

                imageStyle.Dispose();
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// The file image is stretched to exactly the requested size, so its aspect ratio is lost:
        /// a 200x100 file drawn into 40x40 is shrunk five times across but only 2.5 times down. The
        /// caller owns the returned 32-bit ARGB bitmap.
        /// </summary>
        public Bitmap GetThumbImage(Size szBitmapSize)
        {
            Bitmap bmpNew = new Bitmap(szBitmapSize.Width, szBitmapSize.Height, PixelFormat.Format32bppArgb);
            Bitmap bmpOriginal = new Bitmap(m_sFileName);
            Graphics gr = Graphics.FromImage(bmpNew);

            gr.InterpolationMode = InterpolationMode.High;
            gr.DrawImage(bmpOriginal, new Rectangle(0, 0, szBitmapSize.Width, szBitmapSize.Height));
            gr.Dispose();
            // The file-backed bitmap is disposed right away, so the file is not held open after
            // the thumbnail is made.
            bmpOriginal.Dispose();

            return bmpNew;
        }

        #endregion

        #region Data
        protected string m_sFileName;
        protected string m_sAlias;
        protected bool m_bStoreInGallery;
        protected int m_nAlpha;
        protected Bitmap m_OriginalBitmap;
        #endregion
    }
}
