/*
 * Parent-control designer base with the same license check as NCommandControlDesigner. After base
 * initialization, it shows an error and disposes itself only when DependentLicensedMode and
 * EvaluationMode are both true.
 */
using System;

using System.Drawing.Design;
using System.Windows.Forms.Design;

using System.Resources;

using System.ComponentModel;
using System.ComponentModel.Design;

using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Summary description for ParentControlDesigner.
	/// </summary>
	public class NParentControlDesigner : System.Windows.Forms.Design.ParentControlDesigner
	{
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);

			NProduct prod = NLicenseManager.Instance.UserInterface;

			if(!prod.DependentLicensedMode || !prod.EvaluationMode)
				return;

			UnlicensedAccess();
		}
		internal void UnlicensedAccess()
		{
			DisplayError(new Exception("Unauthorized access to design-time support. You should have a valid license fro Nevron User Interface!"));
			Dispose();
		}
	}
}
