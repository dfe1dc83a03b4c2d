using System;
using System.ComponentModel;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// The component licence provider of the controls. A licence would come with a licensed product; none is
	/// installed, so the product stays in evaluation mode and every request is refused: LicenseManager.IsValid
	/// returns false and LicenseManager.Validate throws.
	/// </summary>
	public class NUILicenseProvider : LicenseProvider
	{
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (allowExceptions)
				throw new LicenseException(type, instance, "Nevron User Interface runs in evaluation mode: no licence is installed.");
			return null;
		}
	}

	/// <summary>
	/// The provider named by the colour bar, progress bar and status bar.
	/// </summary>
	public class NLicenseProvider : NUILicenseProvider
	{
	}

	/// <summary>
	/// The provider named by the colour pool and luminance bar.
	/// </summary>
	public class NRuntimeLicenseProvider : NUILicenseProvider
	{
	}

	/// <summary>
	/// The provider named by the scroll bars.
	/// </summary>
	public class NControlsLicenseProvider : NUILicenseProvider
	{
	}

	/// <summary>
	/// The provider named by the waiting bar.
	/// </summary>
	public class NNevronLicenseProvider : NUILicenseProvider
	{
	}

	/// <summary>
	/// The provider named by the panel bar.
	/// </summary>
	public class NPanelBar_LicenseProvider : NUILicenseProvider
	{
	}
}
