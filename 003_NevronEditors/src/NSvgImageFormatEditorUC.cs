using System;
using System.ComponentModel;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor page for NSvgImageFormat, which has no settings of its own to show: it hands back a copy of the
	/// format it was given.
	/// </summary>
	public class NSvgImageFormatEditorUC : NStyleEditorUC
	{
		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				return (INAttribute)m_Format.Clone();
			}
			set
			{
				m_Format = value == null ? new NSvgImageFormat() : (NSvgImageFormat)((NSvgImageFormat)value).Clone();
			}
		}
		#endregion

		#region Fields
		private NSvgImageFormat m_Format = new NSvgImageFormat();
		#endregion
	}
}
