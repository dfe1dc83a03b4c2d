/*
 * Stores style values in a hashtable, keyed by arbitrary objects. Merge overwrites or adds each
 * key taken from the other style. Clone copies only the key and value references, so the clone and
 * the source share value objects.
 */
using System;
using System.Collections;
using System.ComponentModel;

namespace Nevron.Grid
{
	[EditorBrowsable(EditorBrowsableState.Never)]
	public class NStyle : Hashtable, ICloneable
	{
		public NStyle()
		{
		}

		public void Merge(NStyle style)
		{
			foreach (object key in style.Keys)
			{
				this[key] = style[key];
			}
		}

		public override object Clone()
		{
			NStyle nStyle = new NStyle();
			foreach (object key in base.Keys)
			{
				nStyle[key] = this[key];
			}
			return nStyle;
		}
	}
}
