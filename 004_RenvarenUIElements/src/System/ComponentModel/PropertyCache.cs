using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Xml.Serialization;

namespace System.ComponentModel
{
	/// <summary>
	/// The properties of a type that UIWriter writes: simple values as XML attributes, and
	/// serializable objects and collections as child elements. Properties marked XmlIgnore or
	/// hidden from serialization are left out.
	/// </summary>
	public class PropertyCache
	{
		readonly PropertyDescriptorCollection m_attributes = new PropertyDescriptorCollection(null);
		readonly PropertyDescriptorCollection m_elements = new PropertyDescriptorCollection(null);

		public PropertyCache(Type t)
		{
			foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(t))
			{
				if (pd.Attributes[typeof(XmlIgnoreAttribute)] != null)
					continue;
				DesignerSerializationVisibility v = pd.SerializationVisibility;
				if (v == DesignerSerializationVisibility.Hidden)
					continue;
				Type pt = pd.PropertyType;
				if (IsSimple(pt))
				{
					if (!pd.IsReadOnly)
						m_attributes.Add(pd);
				}
				else if (typeof(Renvaren.UIElements.IUISerializable).IsAssignableFrom(pt) || typeof(IEnumerable).IsAssignableFrom(pt))
				{
					if (!pd.IsReadOnly || v == DesignerSerializationVisibility.Content)
						m_elements.Add(pd);
				}
			}
		}

		static bool IsSimple(Type t)
		{
			return t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(string[]) || t == typeof(decimal)
				|| t == typeof(DateTime) || t == typeof(Color) || t == typeof(Font) || t == typeof(Size) || t == typeof(Point)
				|| t == typeof(Rectangle) || t == typeof(Renvaren.UIElements.Thickness) || typeof(Image).IsAssignableFrom(t)
				|| t == typeof(Renvaren.Controls.ImageListEx);
		}

		public PropertyDescriptorCollection XmlAttributes { get { return m_attributes; } }
		public PropertyDescriptorCollection XmlElements { get { return m_elements; } }
	}

	/// <summary>The property caches of the types written so far.</summary>
	public class PropertyCacheCollection : Dictionary<Type, PropertyCache>
	{
		public PropertyCacheCollection()
		{
		}

		public PropertyCache Get(object o)
		{
			Type t = o.GetType();
			PropertyCache pc;
			if (!TryGetValue(t, out pc))
				this[t] = pc = new PropertyCache(t);
			return pc;
		}
	}
}
