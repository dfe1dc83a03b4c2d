// Stands in for Nevron.Utility.NUtility (outside library): the empty base that Nevron.UI.WinForm.Controls.NUtility extends.
namespace Nevron.Utility
{
	public class NUtility
	{
	}
}
