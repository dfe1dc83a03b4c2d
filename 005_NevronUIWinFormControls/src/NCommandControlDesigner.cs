/*
 * Control designer base with a license check. After base initialization, it shows a design-time
 * error and disposes itself only when both DependentLicensedMode and EvaluationMode are true.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Nevron.Utility;

namespace Nevron.UI.WinForm.Controls
{
	[EditorBrowsableAttribute(EditorBrowsableState.Never)]
	public class NCommandControlDesigner : ControlDesigner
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
