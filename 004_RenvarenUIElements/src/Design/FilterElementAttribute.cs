/*
 * Attribute for properties and classes, inherited by subclasses, holding an optional type name;
 * the parameterless constructor and the shared Default instance hold an empty string.
 */
using System;

namespace Renvaren.UIElements.Design
{
	[AttributeUsage(AttributeTargets.Property | AttributeTargets.Class, Inherited = true)]
	public class FilterElementAttribute : Attribute
	{
		private string m_typeName;

		#region Constructors

		public FilterElementAttribute()
		{
			m_typeName = string.Empty;
		}

		public FilterElementAttribute(string typeName)
		{
			m_typeName = typeName;
		}
		#endregion
		#region Properties

		public string TypeName
		{
			get { return m_typeName; }
		}
		#endregion

		public static readonly FilterElementAttribute Default = new FilterElementAttribute();
	}
}
