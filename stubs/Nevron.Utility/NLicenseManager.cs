// Stand-in for the licence manager of the outside Nevron.Utility library (NLicenseManager, NProduct,
// PlatformType, EditionType, ProductType). No licence key exists here: every product stays in
// evaluation mode and is never licensed.
using System;

namespace Nevron.Utility
{
	/// <summary>
	/// Platforms a licence request names.
	/// </summary>
	public enum PlatformType
	{
		AllPlatforms,
		DotNet
	}

	/// <summary>
	/// Editions a licence request names.
	/// </summary>
	public enum EditionType
	{
		All,
		Enterprise
	}

	/// <summary>
	/// Product kinds shown in an about box.
	/// </summary>
	public enum ProductType
	{
		Community
	}

	/// <summary>
	/// Holds the licence state of each product.
	/// </summary>
	public partial class NLicenseManager
	{
		public static readonly NLicenseManager Instance = new NLicenseManager();

		private readonly NProduct m_Chart = new NProduct();
		private readonly NProduct m_UserInterface = new NProduct();

		private NLicenseManager()
		{
		}

		public NProduct Chart
		{
			get { return m_Chart; }
		}

		public NProduct UserInterface
		{
			get { return m_UserInterface; }
		}
	}

	/// <summary>
	/// Licence state of one product. Without a licence key the product runs in evaluation mode.
	/// </summary>
	public partial class NProduct
	{
#pragma warning disable 0649
		private string m_LicenseKey;	// never set: no key is installed here
#pragma warning restore 0649

		internal NProduct()
		{
		}

		/// <summary>
		/// True while no licence key is installed.
		/// </summary>
		public bool EvaluationMode
		{
			get { return m_LicenseKey == null; }
		}

		/// <summary>
		/// True when a licensed host product covers this one; never without a key.
		/// </summary>
		public bool DependentLicensedMode
		{
			get { return m_LicenseKey != null; }
		}

		/// <summary>
		/// Asks for permission to create an instance of the type. Without a key the permission
		/// is given in evaluation mode; the caller reads EvaluationMode afterwards.
		/// </summary>
		public void RequestTypeInstantiationPermission(Type type, PlatformType platform, EditionType edition)
		{
			if (type == null)
				throw new ArgumentNullException("type");
		}
	}
}
