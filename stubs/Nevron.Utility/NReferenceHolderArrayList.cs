// Stands in for NReferenceHolderArrayList of the outside Nevron.Utility library: a list of reference holders
// that binds each added item to the list's reference provider.
using System;
using System.Collections;

namespace Nevron.Utility
{
	[Serializable]
	public class NReferenceHolderArrayList : ArrayList
	{
		public override int Add(object value)
		{
			INReferenceHolder holder = value as INReferenceHolder;
			if (holder != null)
			{
				holder.UpdateReferences(m_Provider);
			}
			return base.Add(value);
		}

		/// <summary>
		/// Adds the item without binding it to the provider.
		/// </summary>
		public int AddNoRebind(object value)
		{
			return base.Add(value);
		}

		/// <summary>
		/// Binds the list and every reference holder in it to the provider.
		/// </summary>
		public void UpdateReferences(INReferenceProvider provider)
		{
			m_Provider = provider;
			foreach (object item in this)
			{
				INReferenceHolder holder = item as INReferenceHolder;
				if (holder != null)
				{
					holder.UpdateReferences(provider);
				}
			}
		}

		public INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		[NonSerialized]
		INReferenceProvider m_Provider;
	}
}
