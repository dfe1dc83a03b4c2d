/*
 * Designer serializer whose Serialize and Deserialize both return null, so types that use it get
 * no generated code and nothing restored.
 */
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;
using System.CodeDom;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// This serializer does nothing.
	/// </summary>
	public class NDummySerializer : CodeDomSerializer
	{
		public NDummySerializer()
		{
		}

		public override object Deserialize(IDesignerSerializationManager manager, object codeObject) 
		{
			return null;
		}
		
		public override object Serialize(IDesignerSerializationManager manager, object value) 
		{
			return null;
		}
	}
}
