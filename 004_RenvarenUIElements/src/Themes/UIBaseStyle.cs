/*
 * Stores style settings as an ordered list of name/value entries, which subclasses decode into
 * concrete drawing objects, and writes the entries as XML. Add always appends, while Set replaces
 * the first entry with a matching name or appends a new one; Get and Set both scan the list
 * linearly. m_lastDecodedIndex marks how far a subclass decoder has consumed the list, and Set
 * moves it back so that a changed entry is decoded again. Entries a decoder recognizes are flagged
 * KnownProperty and left out of WriteXml. The IDictionary indexer and Add turn keys into strings
 * with Convert.ToString and use the same lookup.
 */
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System;
using System.Xml;
using Renvaren.Drawing;

namespace Renvaren.UIElements.Themes
{
	public class UIBaseStyle : IDisposable, IDictionary, IUISerializable
	{
		internal InternalStyleFlags m_flags;
		/// <summary>
		/// Index of the first entry not yet decoded by a subclass; entries at or past it are
		/// decoded on the next read.
		/// </summary>
		protected int m_lastDecodedIndex = 0;
		internal static Size DeviceDPI = GraphicsEx.CurrentDpi;
		/// <summary>
		/// Scales a 96-DPI value to the current device DPI with integer division, so 10 at 120 DPI
		/// gives 1200 / 96 = 12, with the fraction dropped.
		/// </summary>
		internal static int DPIScaleX(int x)
		{
			return (x * DeviceDPI.Width) / 96;
		}

		internal static int DPIScaleY(int y)
		{
			return (y * DeviceDPI.Height) / 96;
		}

		public virtual void Dispose()
		{
		}

		public void Add(string propertyName, object value)
		{
			m_styleValues.Add(new StyleValue(propertyName, value));
		}

		/// <summary>
		/// Returns the value of the first entry whose name matches under string.Compare, or null if
		/// none matches; later duplicates added by Add are never reached.
		/// </summary>
		public object Get(string propertyName)
		{
			int i = 0, iSize = m_styleValues.Count;
			while (i < iSize)
			{
				StyleValue sv = m_styleValues[i];
				if (string.Compare(propertyName, sv.Name) == 0)
					return sv.Value;
				i++;
			}
			return null;
		}

		public object Set(string propertyName, object value)
		{
			int i = 0, iSize = m_styleValues.Count;
			while (i < iSize)
			{
				StyleValue sv = m_styleValues[i];
				if (string.Compare(propertyName, sv.Name) == 0)
				{
					// Moving the decode index back to this entry makes the next decode pass apply
					// the new value; e.g. with 5 entries decoded, setting entry 2 sets the index
					// to 2, so entries 2 to 4 are decoded again.
					if (m_lastDecodedIndex > i)
						m_lastDecodedIndex = i;
					sv.Value = value;
					return sv.Value;
				}
				i++;
			}
			// A new entry is appended past the decode index, so it is picked up by the next decode
			// without moving the index.
			m_styleValues.Add(new StyleValue(propertyName, value));
			return value;
		}
		/// <summary>
		/// Replaces this style's entries with those of src and clears the flags and decode index so
		/// that every entry is decoded afresh.
		/// </summary>
		internal virtual void Copy(UIBaseStyle src)
		{
			m_styleValues.Clear();
			int i = 0, iSize = src.m_styleValues.Count;
			while (i < iSize)
			{
				// Only the StyleValue references are copied, so both styles hold the same entry
				// objects and a Set on one changes the value seen by the other.
				m_styleValues.Add(src.m_styleValues[i]);
				i++;
			}
			m_flags = InternalStyleFlags.Empty;
			m_lastDecodedIndex = 0;
		}

		protected internal class StyleValue : IUISerializable
		{
			public string Name;
			public object Value;
			/// <summary>
			/// Set by a subclass decoder when it recognizes the name; WriteXml skips such entries.
			/// </summary>
			public bool KnownProperty;
			public UIStyledProperty Property;
			public StyleValue(string name, object value)
			{
				Name = name;
				Value = value;
				Property = null;
			}

			public StyleValue(UIReader reader)
			{
				ReadXml(reader);
			}
			public virtual void WriteXml(UIWriter writer, string name)
			{
				// A null value has nothing to write, so no element is written for it.
				if (Value == null)
					return;
				System.Type valueType = Value.GetType();
				// A nested style writes itself under the entry's name instead of a Property
				// element.
				if (Value is UIBaseStyle)
				{
					((UIBaseStyle)Value).WriteXml(writer, name);
					return;
				}
				writer.WriteStartElement("Property");
				writer.WriteAttributeString("Name", Name);
				// The value's exact type is matched, and each recognized type gets its own
				// attribute name, which ReadXml uses to pick the matching parser.
				if (valueType == typeof(Color))
				{
					writer.WriteAttributeString("Color", writer.ToString(Value));
				}
				else if (valueType == typeof(Font))
				{
					writer.WriteAttributeString("Font", writer.ToString(Value));
				}
				else if (valueType == typeof(Thickness))
				{
					writer.WriteAttributeString("Thickness", writer.ToString(Value));
				}
				else if (valueType == typeof(Rectangle))
				{
					writer.WriteAttributeString("Rectangle", writer.ToString(Value));
				}
				else if (valueType == typeof(Size))
				{
					writer.WriteAttributeString("Size", writer.ToString(Value));
				}
				else if (valueType == typeof(Point))
				{
					writer.WriteAttributeString("Point", writer.ToString(Value));
				}
				else if (valueType == typeof(int))
				{
					writer.WriteAttributeString("Int", writer.ToString(Value));
				}
				else
				{
					// Any other type is written with its type information so ReadXml can recreate
					// it, followed either by its own serialized content or a Value string.
					writer.WriteType(Value);
					if (Value is IUISerializable)
					{
						((IUISerializable)Value).WriteXml(writer, null);
					}
					else
					{
						writer.WriteAttributeString("Value", writer.ToString(Value));
					}
				}
				writer.WriteEndElement();
			}


			/// <summary>
			/// Rebuilds the entry from one element's attributes; a typed attribute such as Color or
			/// Int sets Value directly, and Value, Assembly and Type are only gathered for the
			/// generic path below.
			/// </summary>
			public virtual void ReadXml(UIReader reader)
			{
				bool emptyElement = reader.IsEmptyElement;
				String assemblyName = null;
				String typeName = null;
				String valueString = null;
				this.Value = null;
				this.Name = null;
				this.Property = null;

				while (reader.MoveToNextAttribute())
				{
					switch (reader.Name)
					{
						case "Name":	Name = reader.Value; break;
						case "Color":	Value = reader.ToColor(reader.Value); break;
						case "Font":	Value = System.ComponentModel.DVConversion.FontFromString(reader.Value); break;
						case "Thickness":	Value = new Thickness(reader.Value); break;
						case "Rectangle":	Value = System.ComponentModel.DVConversion.RectangleFromString(reader.Value); break;
						case "Size":	Value = System.ComponentModel.DVConversion.SizeFromString(reader.Value); break;
						case "Point":	Value = System.ComponentModel.DVConversion.PointFromString(reader.Value); break;
						case "Int":	Value = System.Int32.Parse(reader.Value, System.Globalization.NumberStyles.Integer); break;
						case "Value":	valueString = reader.Value; break;
						case "Assembly": assemblyName = reader.Value; break;
						case "Type": typeName = reader.Value; break;
					}
				}

				// The generic path runs only when no typed attribute was found; if the type cannot
				// be resolved, Value stays null.
				if (Value == null && typeName != null)
				{
					Type type = reader.GetType(assemblyName, typeName);
					if (type != null)
					{
						if (valueString != null)
						{
							Value = reader.ParseValue(type, valueString);
						}
						else
						{
							Object o = reader.CreateObject(type);
							
							// An empty element has no children to read; otherwise each child
							// element up to the closing tag is handed to the created object when
							// it is IUISerializable.
							if (!emptyElement)
							{
								while (reader.Read() && reader.NodeType != XmlNodeType.EndElement)
								{
									if (reader.NodeType == XmlNodeType.Element)
									{
										if (o is IUISerializable)
											((IUISerializable)o).ReadXml(reader);
									}
								}
							}
							Value = o;
						}
					}
				}
			}
		}

		/// <summary>
		/// Writes each non-null entry not flagged KnownProperty; an empty list writes nothing.
		/// </summary>
		public virtual void WriteXml(UIWriter writer, string name)
		{
			int iSize = m_styleValues.Count;
			if (iSize == 0)
				return;
			for (int i = 0; i < iSize; ++i)
			{
				StyleValue sv = m_styleValues[i];
				if (null != sv && !sv.KnownProperty)
				{
					sv.WriteXml(writer, sv.Name);
				}
			}
		}

		public virtual void ReadXml(UIReader reader)
		{
		}

		protected List<StyleValue> m_styleValues = new List<StyleValue>();

		#region implicitly implementing IDictionary
		public object this[string propertyName]
		{
			get	{ return Get(propertyName); }
			set { Set(propertyName, value); }
		}
		public override bool Equals(Object obj)
		{
			return base.Equals(obj);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// The key is converted with Convert.ToString and appended like Add, without checking for
		/// an existing name.
		/// </summary>
		void IDictionary.Add(Object key, Object value)
		{
			Add(Convert.ToString(key), value);
		}

		void IDictionary.Clear()
		{
			throw new NotImplementedException();
		}

		bool IDictionary.Contains(Object key)
		{
			throw new NotImplementedException();
		}

		IDictionaryEnumerator IDictionary.GetEnumerator()
		{
			throw new NotImplementedException();
		}

		bool IDictionary.IsFixedSize
		{
			get { throw new NotImplementedException(); }
		}

		bool IDictionary.IsReadOnly
		{
			get { throw new NotImplementedException(); }
		}

		ICollection IDictionary.Keys
		{
			get { throw new NotImplementedException(); }
		}

		void IDictionary.Remove(Object key)
		{
			throw new NotImplementedException();
		}

		ICollection IDictionary.Values
		{
			get { throw new NotImplementedException(); }
		}

		Object IDictionary.this[Object key]
		{
			get
			{
				return this[Convert.ToString(key)];
			}
			set
			{
				this[Convert.ToString(key)] = value;
			}
		}

		void ICollection.CopyTo(Array array, int index)
		{
			throw new NotImplementedException();
		}

		int ICollection.Count
		{
			get { throw new NotImplementedException(); }
		}

		bool ICollection.IsSynchronized
		{
			get { throw new NotImplementedException(); }
		}

		Object ICollection.SyncRoot
		{
			get { throw new NotImplementedException(); }
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			throw new NotImplementedException();
		}

		#endregion
	}
}
