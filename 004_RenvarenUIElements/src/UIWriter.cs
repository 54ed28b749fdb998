/*
 * Serializes UI element trees to XML. Save writes a root element carrying the screen DPI, then the
 * element tree, then every image the tree referenced. Properties are found through per-type
 * descriptor caches: attribute properties become XML attributes, and element properties become
 * nested objects, collections or Property elements. Values are converted to invariant strings by
 * ToString. Images are not written inline but replaced by generated reference names, and they are
 * collected in m_images so WriteImageCollection can write them once at the end.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.ComponentModel;
using System.Reflection;
using System.Drawing;
using System.IO;
using Renvaren.Controls;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	public class UIWriter : XmlTextWriter
	{
		/// <summary>
		/// Multipliers of 96 divided by the current DPI; at 192 DPI they are 0.5. Save sets both to
		/// 1 before writing.
		/// </summary>
		internal float X_DPIUnscale;
		internal float Y_DPIUnscale;

		PropertyCacheCollection m_propertiesCache;
		/// <summary>
		/// Maps each referenced image or image list to the reference name written in its place; the
		/// order of entries is the order of the ImageData output.
		/// </summary>
		Dictionary<object, string> m_images;
		/// <summary>
		/// Looked up by the index read from a system color in ToString(Color), so the position of
		/// each entry matters.
		/// </summary>
		internal string[] SystemColorNames;
		public UIWriter(System.IO.TextWriter w)
			: base(w)
		{
			X_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Width;
			Y_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Height;
			m_propertiesCache = new PropertyCacheCollection();
			m_images = new Dictionary<object, string>();
			SystemColorNames = new string[]
			{
				"ScrollBar",
				"Desktop",
				"ActiveCaption",
				"InactiveCaption",
				"Menu",
				"Window",
				"WindowFrame",
				"MenuText",
				"WindowText",
				"ActiveCaptionText",
				"ActiveBorder",
				"InactiveBorder",
				"AppWorkspace",
				"Highlight",
				"HighlightText",
				"Control",
				"ControlDark",
				"GrayText",
				"ControlText",
				"InactiveCaptionText",
				"ControlLightLight",
				"ControlDarkDark",
				"ControlLight",
				"InfoText",
				"Info",
				"", // not mapped to stock color name on this platform
				"HotTrack",
			};
		}

		public UIWriter(System.IO.Stream w, Encoding encoding)
			: base(w, encoding)
		{
			X_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Width;
			Y_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Height;
			m_propertiesCache = new PropertyCacheCollection();
			m_images = new Dictionary<object, string>();
			SystemColorNames = new string[]
			{
				"ScrollBar",
				"Desktop",
				"ActiveCaption",
				"InactiveCaption",
				"Menu",
				"Window",
				"WindowFrame",
				"MenuText",
				"WindowText",
				"ActiveCaptionText",
				"ActiveBorder",
				"InactiveBorder",
				"AppWorkspace",
				"Highlight",
				"HighlightText",
				"Control",
				"ControlDark",
				"GrayText",
				"ControlText",
				"InactiveCaptionText",
				"ControlLightLight",
				"ControlDarkDark",
				"ControlLight",
				"InfoText",
				"Info",
				"", // not mapped to stock color name on this platform
				"HotTrack",
			};
		}

		public UIWriter(string filename, Encoding encoding)
			: base(filename, encoding)
		{
			X_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Width;
			Y_DPIUnscale = 96.0f / GraphicsEx.CurrentDpi.Height;
			m_propertiesCache = new PropertyCacheCollection();
			m_images = new Dictionary<object, string>();
			SystemColorNames = new string[]
			{
				"ScrollBar",
				"Desktop",
				"ActiveCaption",
				"InactiveCaption",
				"Menu",
				"Window",
				"WindowFrame",
				"MenuText",
				"WindowText",
				"ActiveCaptionText",
				"ActiveBorder",
				"InactiveBorder",
				"AppWorkspace",
				"Highlight",
				"HighlightText",
				"Control",
				"ControlDark",
				"GrayText",
				"ControlText",
				"InactiveCaptionText",
				"ControlLightLight",
				"ControlDarkDark",
				"ControlLight",
				"InfoText",
				"Info",
				"", // not mapped to stock color name on this platform
				"HotTrack",
			};
		}

		/// <summary>
		/// Clears the cached descriptor lists and the image map before the base writer releases its
		/// output.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (m_propertiesCache != null)
				{
					foreach (KeyValuePair<Type, PropertyCache> kvPair in m_propertiesCache)
					{
						kvPair.Value.XmlAttributes.Clear();
						kvPair.Value.XmlElements.Clear();
					}
					m_propertiesCache.Clear();
				}
				if (m_images != null)
				{
					m_images.Clear();
				}
			}
			m_propertiesCache = null;
			m_images = null;
			base.Dispose(disposing);
		}

		/// <summary>
		/// Serializes fully into memory first, so the file is created or overwritten only after
		/// Save(element) returns without throwing.
		/// </summary>
		public static void Save(IUISerializable element, string filepath)
		{
			MemoryStream ms = null;
			if ((ms = new MemoryStream()) == null)
				throw new OutOfMemoryException();
			using (UIWriter writer = new UIWriter(ms, Encoding.UTF8))
			{
				writer.Save(element);
				using (FileStream fs = File.Open(filepath, FileMode.Create))
				{
					ms.WriteTo(fs);
					fs.Close();
				}
			}
		}

		public void Save(IUISerializable element)
		{
			Formatting = Formatting.Indented;

			Size dpi = GraphicsEx.CurrentDpi;

			// The DPI attribute records the capture DPI as "width,height", for example "96,96".
			WriteStartDocument();
			base.WriteStartElement("Renvaren.UIElements");

			X_DPIUnscale = 1.0f;
			Y_DPIUnscale = 1.0f;
			base.WriteAttributeString("DPI", string.Format("{0},{1}", dpi.Width, dpi.Height));
			element.WriteXml(this, "Element");

			// Written after the element tree, because only then does m_images hold every image the
			// tree referenced.
			WriteImageCollection("ImageData");
			WriteEndElement();
			WriteEndDocument();
			Flush();
		}

		/// <summary>
		/// Writes the integer as it is; neither this nor WriteUnscaledY applies the DPI
		/// multipliers.
		/// </summary>
		internal void WriteUnscaledX(string name, int value)
		{
			base.WriteAttributeString(name, value.ToString());
		}

		internal void WriteUnscaledY(string name, int value)
		{
			base.WriteAttributeString(name, value.ToString());
		}

		internal void WriteAttributeString(string name, Color col)
		{
			base.WriteAttributeString(name, ToString(col));
		}

		internal PropertyCache GetProperties(object parent)
		{
			return m_propertiesCache.Get(parent);
		}

		/// <summary>
		/// Writes each attribute property of parent that has a value and reports
		/// ShouldSerializeValue, using the descriptors cached for parent's type.
		/// </summary>
		internal void WriteAttributes(PropertyCache cache, object parent)
		{
			PropertyDescriptorCollection atts = m_propertiesCache.Get(parent).XmlAttributes;
			foreach (PropertyDescriptor att in atts)
			{
				object value = att.GetValue(parent);
				if (value != null && att.ShouldSerializeValue(parent))
					base.WriteAttributeString(att.Name, ToString(value));
			}
		}

		/// <summary>
		/// Writes attribute properties first, when asked, because XML attributes must come before
		/// any child element.
		/// </summary>
		internal void WriteProperties(object data, bool attributes)
		{
			PropertyCache cache = m_propertiesCache.Get(data);
			if (attributes)
				WriteAttributes(cache, data);
			WriteProperties(cache, data);
		}

		internal void WriteProperties(PropertyCache cache, object data)
		{
			PropertyDescriptorCollection props = cache.XmlElements;
			foreach (PropertyDescriptor prop in props)
			{
				if (prop.ShouldSerializeValue(data))
				{
					object value = prop.GetValue(data);
					if (value != null)
					{
						// Values that serialize themselves get an element named after the
						// property; strings and string arrays are excluded from the collection
						// branch so they stay single values.
						if (value is IUISerializable)
						{
							((IUISerializable)value).WriteXml(this, prop.Name);
						}
						else
						{
							if (value is IEnumerable && !(value is string || value is string[]))
								WriteCollection((IEnumerable)value, prop.Name, "Item", !prop.IsReadOnly);
							else
							{
								base.WriteStartElement("Property");
								base.WriteAttributeString("Name", prop.Name);
								base.WriteAttributeString("Value", ToString(value));
								WriteEndElement();
							}
						}
					}
				}
			}
		}

		internal void WriteType(object data)
		{
			Type type = data.GetType();
			string TName = type.FullName;
			// Types from an assembly whose main module name starts with "renvaren.uielements."
			// drop the first 20 characters of the full name, the length of "Renvaren.UIElements.";
			// types from other assemblies also get the assembly name.
			if (!type.Assembly.ManifestModule.Name.ToLower().StartsWith("renvaren.uielements."))
			{
				string AName = type.Assembly.GetName().Name;
				base.WriteAttributeString("Assembly", AName);
				base.WriteAttributeString("Type", TName);
			}
			else
			{
				base.WriteAttributeString("Type", TName.Substring(20));
			}
		}


		internal void WriteCollection(IEnumerable lst, string collectionName, string itemName, bool bWriteType)
		{
			// An empty collection writes nothing, not even its wrapper element. A null
			// collectionName writes the items straight into the current element.
			IEnumerator enm = lst.GetEnumerator();
			if (enm != null)
			{
				enm.Reset();
				if (!enm.MoveNext())
					return;
				if (collectionName != null)
					base.WriteStartElement(collectionName);
				if (bWriteType)
					WriteType(lst);
				do
				{
					object value = enm.Current;
					// Items that cannot serialize themselves get an element with their type, their
					// attribute properties and their nested properties.
					if (value is IUISerializable)
						((IUISerializable)value).WriteXml(this, itemName);
					else
					{
						base.WriteStartElement(itemName);
						WriteType(value);
						WriteProperties(value, true);
						WriteEndElement();
					}
				} while (enm.MoveNext());

				if (collectionName != null)
					WriteEndElement();
			}
		}

		/// <summary>
		/// Returns null for null and DBNull, which callers treat as no value. Rectangle(1,2,30,40)
		/// becomes "1,2,30,40", Point and Size become "x,y" pairs, and images or image lists become
		/// reference names. Anything else is formatted with the invariant culture.
		/// </summary>
		internal string ToString(object value)
		{
			if (value == null || value == DBNull.Value)
				return null;
			if (value is Color)
				return ToString((Color)value);
			if (value is Font)
				return FontToName((Font)value);
			if (value is string[])
				return string.Join(",", (string[])value);
			if (value is Thickness)
				return ((Thickness)value).ToShortString();
			if (value is Rectangle)
				return string.Format("{0},{1},{2},{3}", ((Rectangle)value).X, ((Rectangle)value).Y, ((Rectangle)value).Width, ((Rectangle)value).Height);
			if (value is Point)
				return string.Format("{0},{1}", ((Point)value).X, ((Point)value).Y);
			if (value is Size)
				return string.Format("{0},{1}", ((Size)value).Width, ((Size)value).Height);
			if (value is Image)
				return WriteImageSource(value);
			if (value is ImageListEx)
				return WriteImageSource(value);
			return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0}", value);
		}

		/// <summary>
		/// Gives each distinct object one name on first sight: the first image is ImageRef_1, the
		/// second ImageRef_2, and a repeated object gets its earlier name back.
		/// </summary>
		internal string WriteImageSource(object value)
		{
			if (value == null)
				return null;
			string name;
			if (!m_images.TryGetValue(value, out name))
			{
				name = "ImageRef_" + (m_images.Count + 1).ToString();
				m_images.Add(value, name);
			}
			return name;
		}

		/// <summary>
		/// Encodes the image as PNG in base64 text. If saving fails, nothing is written, so the
		/// reference name has no matching Image element.
		/// </summary>
		internal void WriteImageElement(Image image, string name)
		{
			using (MemoryStream nm = new MemoryStream())
			{
				try
				{
					image.SaveEx(nm, ImageFormatEx.Png);
				}
				catch
				{
					return;
				}
				byte[] buffer = nm.ToArray();
				base.WriteStartElement("Image");
				if (name != null)
					base.WriteAttributeString("Name", name);
				base.WriteValue(Convert.ToBase64String(buffer));
				base.WriteEndElement();
				buffer = null;
			}
		}

		internal void WriteImageCollection(string elementName)
		{
			if (m_images.Count == 0)
				return;
			base.WriteStartElement(elementName);
			foreach (KeyValuePair<object, string> kvPair in m_images)
			{
				object value = kvPair.Key;
				Image img = value as Image;
				if (img != null)
				{
					WriteImageElement(img, kvPair.Value);
				}
				else if (value is ImageListEx)
				{
					ImageListEx imgLst = (ImageListEx)value;
					Size size = imgLst.ImageSize;
					// Image sizes are scaled by the multipliers. At 144 DPI a factor of 0.667
					// turns 24 into 16, but during Save the factor is 1 and sizes stay as they
					// are.
					size.Width = (int)(X_DPIUnscale * size.Width);
					size.Height = (int)(Y_DPIUnscale * size.Height);
					base.WriteStartElement("ImageList");
					base.WriteAttributeString("Name", kvPair.Value);
					base.WriteAttributeString("ImageSize", string.Format("{0},{1}", size.Width, size.Height));
					for (int i = 0; i < imgLst.Images.Count; i++)
					{
						img = imgLst.Images[i];
						// The list's images are written without names, so they are identified only
						// by their order.
						WriteImageElement(img, null);
					}
					WriteEndElement();
				}
			}
			WriteEndElement();
		}

		internal string FontToName(Font value)
		{
			// Uses the invariant culture so the size keeps a period decimal point. Example:
			// "Tahoma,9,Regular".
			return string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}", value.Name, value.Size, value.Style);
		}

		internal string ToString(Color color)
		{
			// Any color with zero alpha is written as "Transparent", whatever its RGB values.
			if (color.A == 0)
				return "Transparent";
			if (color.IsSystemColor)
			{
				try
				{
					// this is the only way to get internal stock color?
					FieldInfo info = color.GetType().GetField("m_clr", BindingFlags.NonPublic | BindingFlags.Instance);
					// Reads the system color's private stored value through reflection and uses it
					// as an index into SystemColorNames. Any failure, including a missing field,
					// falls through to the hexadecimal form.
					object obj = info.GetValue(color);
					info = obj.GetType().GetField("m_nVal", BindingFlags.NonPublic | BindingFlags.Instance);
					int val = (int)info.GetValue(obj);
					return SystemColorNames[val];
				}
				catch { }
			}
			// Same unpadded hexadecimal ARGB form that UIThemeStyle.Write uses, for example
			// "#FF00FF00" for opaque green.
			return string.Format("#{0:X}", (color.ToArgb()));
		}

	}
}
