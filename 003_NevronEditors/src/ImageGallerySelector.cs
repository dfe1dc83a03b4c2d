/*
 * Shows image tiles for a gallery. Init turns each ImageGalleryList entry whose file still exists
 * into an ImageFilePanel, and UpdateRegistry writes back the tiles flagged StoreInGallery.
 * FilePath and BitmapSrc let callers read the selected tile, or add and select a new one by file
 * path or by in-memory bitmap.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

namespace Nevron.Editors
{
	internal class ImageGallerySelector : ImageSelector
	{
		/// <summary>
		/// Public constructors
		/// </summary>
		public ImageGallerySelector(Size panelSize, Size panelDistance, LayoutStrategy layoutStrategy) : 
			base(panelSize, panelDistance, layoutStrategy)
		{
			this.Init();
			// Only this constructor enables the Delete key; the default one keeps the base default
			// of false.
			m_bAcceptDeleteButton = true;
		}

		// default contructor
		public ImageGallerySelector() : base(new Size(60,60),new Size(2,2), LayoutStrategy.lsHorizontalOverflow)
		{
			this.Init();
		}

		// gets the selected bitmap or adds a new bitmap and selects it
		internal Bitmap BitmapSrc
		{
			get
			{
				BitmapPanel selectedPanel = this.SelectedPanel as BitmapPanel;
				if(selectedPanel == null)
					return null;
				return selectedPanel.Bitmap;
			}
			set
			{
				if(value == null)
					return;
				// AddPanel already selects the new last tile and re-lays out the grid; the next
				// two lines do the same again.
				this.AddPanel(new BitmapPanel(this, 4, value));
				this.RearrangePanels();
				this.SelectedPanelIndex = this.m_arrPanels.Count-1;
			}
		}

		// gets the selected path or selects the matching item, adding it if missing
		internal string FilePath
		{
			get
			{
				// Returns an empty string when nothing is selected, when the selection is a
				// bitmap-only tile, or when the file no longer exists or cannot be checked.
				ImageFilePanel selectedPanel = this.SelectedPanel as ImageFilePanel;
				if(selectedPanel == null)
					return "";
				try
				{
					FileInfo fileInfo = new FileInfo(selectedPanel.FileName);
					if(fileInfo.Exists)
						return selectedPanel.FileName;
				}
				catch(Exception )
				{
					return "";
				}
				return "";
			}
			set
			{
				if(value == null || value == "")
					return;

				for(int i=0; i<this.m_arrPanels.Count; i++)
				{
					// Tiles added through BitmapSrc have no file and are skipped.
					ImageFilePanel panel = m_arrPanels[i] as ImageFilePanel;
					// Matching is an exact string comparison, so a differently cased or relative
					// path adds a new tile.
					if(panel != null && panel.FileName == value)
					{
						this.SelectedPanelIndex = i;
						return;
					}
				}
				// Tiles added by path pass false as the last argument, where Init passes true for
				// gallery entries.
				this.AddPanel(new ImageFilePanel(this, 4, value, "", false));
				this.RearrangePanels();
				this.SelectedPanelIndex = this.m_arrPanels.Count-1;
			}
		}
		internal void UpdateRegistry()
		{
			ImageFilePanel  panel;
			ImageGalleryList  list = new ImageGalleryList();
			list.Clear();
			for(int i=0; i<m_arrPanels.Count; i++)
			{
				panel = m_arrPanels[i] as ImageFilePanel;
				// Only file tiles flagged StoreInGallery are kept; bitmap tiles and unflagged file
				// tiles are left out of what is written.
				if(panel != null)
					if(panel.StoreInGallery)
						list.Add(new ImageGalleryItem(panel.FileName, panel.Alias));
			}
			list.WriteToRegistry();
		}
		protected void Init()
		{
			ImageGalleryList galleryList = new ImageGalleryList();
			this.m_arrPanels.Clear();
			for(int i=0;i<galleryList.Count;i++)
			{
				ImageFilePanel panel = null;
				ImageGalleryItem galleryItem = (ImageGalleryItem)galleryList[i];
				try
				{
					// Entries whose file is missing, or whose check throws, are skipped silently,
					// so fewer tiles may appear than the gallery lists.
					FileInfo fileInfo = new FileInfo(galleryItem.FileName);
					if(fileInfo.Exists)
						panel = new ImageFilePanel(this, 4, galleryItem.FileName, galleryItem.Alias, true);
				}
				catch(Exception)
				{
				}
				if(panel != null)
					this.m_arrPanels.Add(panel);
			}

			this.RearrangePanels();
		}
	}
}
