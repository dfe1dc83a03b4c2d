using System;
using System.ComponentModel;
using Nevron.Utility;
using Nevron.GraphicsCore;

namespace Nevron.Editors
{
	/// <summary>
	/// Editor page for NInteractivityStyle, which has no settings of its own to show: it hands back a copy of
	/// the style it was given.
	/// </summary>
	public class NInteractivityStyleEditorUC : NStyleEditorUC
	{
		#region Properties
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override INAttribute Style
		{
			get
			{
				return (INAttribute)m_Style.Clone();
			}
			set
			{
				m_Style = value == null ? new NInteractivityStyle() : (NInteractivityStyle)((NInteractivityStyle)value).Clone();
			}
		}
		#endregion

		#region Fields
		private NInteractivityStyle m_Style = new NInteractivityStyle();
		#endregion
	}
}
