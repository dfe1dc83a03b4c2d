using System;
using System.Drawing;
using System.Windows.Forms;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Specialized implementation of NSerializationData for persisting a NImageList object.
	/// </summary>
	[Serializable]
	public class NImageListData : NSerializationData
	{
		#region Constructors
		public NImageListData() {}

		public NImageListData(ImageList list)
		{
			m_ImageList = list;

			SaveData();
		}

		#endregion

		#region NSerializationData Overrides
		/// <summary>
		/// Overriden to save the state of the image list.
		/// </summary>
		public override void SaveData()
		{
			if (m_ImageList == null)
				return;

			m_Type = m_ImageList.GetType();

			m_TransparentColor = m_ImageList.TransparentColor;
			m_ImageSize = m_ImageList.ImageSize;
			m_ImageStream = m_ImageList.ImageStream;
			m_ColorDepth = m_ImageList.ColorDepth;
		}

		/// <summary>
		/// Overriden to apply the saved state to the image list.
		/// </summary>
		public override void LoadData()
		{
			if (m_ImageList == null)
				return;

			m_ImageList.TransparentColor = m_TransparentColor;
			m_ImageList.ImageSize = m_ImageSize;
			m_ImageList.ColorDepth = m_ColorDepth;
			// In Windows Forms, changing ImageSize or ColorDepth recreates the list handle and
			// drops its images. The stream is therefore applied last so the saved images survive.
			m_ImageList.ImageStream = m_ImageStream;
		}

		/// <summary>
		/// Overriden to create an image list instance.
		/// </summary>
		/// <returns>The image list created by the method</returns>
		public override object CreateObject()
		{
			// m_Type is the runtime type recorded by SaveData, so a subclass of ImageList comes
			// back as the same type. Passing true allows a non-public parameterless constructor.
			m_ImageList = (ImageList)Activator.CreateInstance(m_Type, true);

			LoadData();

			return m_ImageList;
		}

		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the image list.
		/// </summary>
		public ImageList ImageList
		{
			get
			{
				return m_ImageList;
			}
			set
			{
				m_ImageList = value;
			}
		}

		#endregion

		#region Fields
		internal ColorDepth m_ColorDepth;
		internal Size m_ImageSize;
		internal Color m_TransparentColor;
		internal ImageListStreamer m_ImageStream;
		/// <summary>
		/// The list itself is not serialized. After deserialization it stays null until
		/// CreateObject or the ImageList setter supplies one, and SaveData and LoadData do nothing
		/// while it is null.
		/// </summary>
		[NonSerialized]
		internal ImageList m_ImageList;
		#endregion
	}
}
