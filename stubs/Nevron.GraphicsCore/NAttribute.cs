// Stands in for the common ground of the style objects of the outside Nevron.GraphicsCore library: each
// style is an attribute that copies itself deeply and hands a reference provider on to the styles it holds.
using System;
using Nevron.Utility;

namespace Nevron.GraphicsCore
{
	[Serializable]
	public abstract class NAttribute : INAttribute, ICloneable, INReferenceHolder
	{
		/// <summary>
		/// The name of the slot the style fills in its container: the style family's type name without the
		/// N prefix (NGradientFillStyle and NColorFillStyle are both "FillStyle").
		/// </summary>
		public string AttributeName
		{
			get
			{
				Type type = GetType();
				while (type.BaseType != typeof(NAttribute) && type.BaseType != typeof(NAppearanceStyle))
				{
					type = type.BaseType;
				}
				return type.Name.Substring(1);
			}
		}

		public virtual object Clone()
		{
			return NCloneHelper.DeepClone(this);
		}

		public virtual void UpdateReferences(INReferenceProvider provider)
		{
			NCloneHelper.UpdateReferences(this, provider);
		}

		public virtual void CreateNonSerializedObjects()
		{
			NCloneHelper.CreateNonSerializedObjects(this);
		}

		public virtual INReferenceProvider GetReferenceProvider()
		{
			return null;
		}
	}
}
