/*
 * A three-value visibility enum declared inside the System.ComponentModel namespace.
 */
namespace System.ComponentModel
{
	public enum DesignerSerializationVisibility
	{
		Content = 0,
		Hidden = 1,
		Visible = 2
	}
}
