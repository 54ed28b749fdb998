/*
 * Reads a UI description from XML and builds objects from it by reflection. Load reads a file or
 * stream into a reader, and DecodeContent finds the Renvaren.UIElements root and derives DPI scale
 * factors from its DPI attribute. For each child element, DecodeContent either reads an ImageData
 * block into a UIResources collection, or creates the object named by its Type attribute and lets
 * it read itself through IUISerializable. Property values are set by name through TypeDescriptor,
 * with ParseValue converting attribute strings. Image properties are only recorded while reading
 * and are assigned when a matching named Image appears in ImageData. Named image lists and stock
 * objects such as colors and brushes are shared through per-reader tables, which Dispose releases.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.Xml;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.Globalization;

using Renvaren.UIElements.Themes;
using Renvaren.UIElements.Controls;
using Renvaren.Drawing;
using Renvaren.Controls;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Spezialization of XmlTextReader.
	/// </summary>
	public class UIReader : XmlTextReader, IDisposable
	{
		#region Constructors
		/// <summary>
		/// Each constructor sets XmlResolver to null so the reader does not resolve external
		/// resources such as DTDs or entities referenced by the XML.
		/// </summary>
		public UIReader(Stream input) : base(input) { XmlResolver = null; }
		public UIReader(string url) : base(url) { XmlResolver = null; }
		public UIReader(TextReader input) : base(input) { XmlResolver = null; }
		protected UIReader(XmlNameTable nt) : base(nt) { XmlResolver = null; }
		public UIReader(Stream input, XmlNameTable nt) : base(input, nt) { XmlResolver = null; }
		public UIReader(string url, Stream input) : base(url, input) { XmlResolver = null; }
		public UIReader(string url, TextReader input) : base(url, input) { XmlResolver = null; }
		public UIReader(string url, XmlNameTable nt) : base(url, nt) { XmlResolver = null; }
		public UIReader(TextReader input, XmlNameTable nt) : base(input, nt) { XmlResolver = null; }
		public UIReader(Stream xmlFragment, XmlNodeType fragType, XmlParserContext context) : base(xmlFragment, fragType, context) { XmlResolver = null; }
		public UIReader(string url, Stream input, XmlNameTable nt) : base(url, input, nt) { XmlResolver = null; }
		public UIReader(string url, TextReader input, XmlNameTable nt) : base(url, input, nt) { XmlResolver = null; }
		public UIReader(string xmlFragment, XmlNodeType fragType, XmlParserContext context) : base(xmlFragment, fragType, context) { XmlResolver = null; }
		#endregion
		#region IDisposable Members

		/// <summary>
		/// Disposes the stock object table only if some call has created it.
		/// </summary>
		public virtual void Dispose()
		{
			if (m_stack != null)
				m_stack.ClearAndDispose();
		}

		#endregion

		/// <summary>
		/// Form layout is suspended while the control is added, and auto scroll is turned off
		/// first. If the root object is not a UIElementControl, nothing is added and null is
		/// returned.
		/// </summary>
		static public UIElementControl Load(Form form, Stream xmlStream, out UIResources images)
		{
			UIElementControl ui = null;

			form.SuspendLayout();
			form.AutoScroll = false;

			object o = UIReader.Load(xmlStream, out images);
			if (o is UIElementControl)
			{
				ui = (UIElementControl)o;
				ui.SuspendElementLayout();
				//add it to the form
				form.Controls.Add((Control)(ui));
				ui.ResumeElementLayout(false);
			}
			form.ResumeLayout(false);

			return ui;
		}

		static public Object Load(string path, out UIResources images)
		{
			path.LastIndexOf('\\');

			images = null;
			// The file is copied into a memory stream whose length is set beforehand, so GetBuffer
			// exposes exactly size bytes. A zero-length file returns null, with images null.
			using (FileStream str = File.OpenRead(path))
			{
				int size = (int)str.Length;
				if (size <= 0)
				{
					return null;
				}

				using (MemoryStream s = new MemoryStream())
				{
					s.SetLength(size);
					str.Read(s.GetBuffer(), 0, (int)s.Length);
					str.Close();
					return Load(s, out images);
				}
			}
		}
		
		static public Object Load(Stream stream, out UIResources images)
		{
			using (UIReader r = new UIReader(stream))
			{
				return r.DecodeContent(out images);
			}
		}

		/// <summary>
		/// Returns the last top-level object created under the root, because returnvalue is
		/// overwritten for each non-ImageData child. images stays null unless an ImageData element
		/// is present.
		/// </summary>
		public Object DecodeContent(out UIResources images)
		{
			Object returnvalue = null;

			Size parentDpi = GraphicsEx.CurrentDpi;
			// Without a DPI attribute, the file is taken as authored at 96 DPI.
			Size originalDpi = new Size(96, 96);
			bNeedScale = false;
			images = null;
			if (ReadToDescendant("Renvaren.UIElements"))
			{
				String s = this["DPI"];

				bool bDpiDiffer = false;
				SizeF s1 = SizeF.Empty;

				if (!String.IsNullOrEmpty(s))
				{
					originalDpi = DVConversion.SizeFromString(s);
				}
				if (originalDpi != Size.Empty)
				{
					// scaleFactor compares the authored DPI with 96 and is applied to each created
					// UIElement. s1 compares the current DPI with the authored DPI and is applied
					// to a root control afterwards. Example: authored 120 on a 96 screen gives
					// scaleFactor 1.25 and s1 0.8.
					this.scaleFactor.Width = originalDpi.Width / 96.0f;
					this.scaleFactor.Height = originalDpi.Height / 96.0f;

					s1.Width = (float)(parentDpi.Width) / (float)originalDpi.Width;
					s1.Height = (float)(parentDpi.Height) / (float)originalDpi.Height;

					bNeedScale = scaleFactor.Width != 1.0f || scaleFactor.Height != 1.0f;
					bDpiDiffer = (originalDpi != parentDpi);
				}
				if (!IsEmptyElement)
				{
					while (Read() && (NodeType != XmlNodeType.EndElement))
					{
						if (NodeType == XmlNodeType.Element)
						{
							if (Name == "ImageData")
							{
								ReadImageData(out images);
							}
							else
							{
								returnvalue = CreateObject(this["Type"]);
								if (returnvalue is UIElementControl)
								{
									UIElementControl c = (UIElementControl)returnvalue;
									c.SuspendElementLayout();

									c.ReadXml(this);

									// If the DPI differs, the whole control is scaled by s1,
									// optionally after resetting the theme's scale flags. If the
									// DPI matches but is not 96, the control is only marked as
									// scaled.
									if (bDpiDiffer)
									{
                                        if (m_bScaleBorders)
                                            UIThemeManager.CurrentTheme.ResetScaleFlags();
 										c.Scale(s1);
									}
									else if (parentDpi.Width != 96 || parentDpi.Height != 96)
									{
										c.IsScaled = true;
									}
									c.ResumeElementLayout(true);
								}
								else if (returnvalue is IUISerializable)
								{
									((IUISerializable)returnvalue).ReadXml(this);
								}
							}
						}
					}
				}
			}
			Close();

			return returnvalue;
		}

		/// <summary>
		/// Creates and initializes the stock object table on first access, as AddObjectToStack and
		/// GetStackObject also do.
		/// </summary>
		internal XmlObjects StockObjects
		{
			get
			{
				if (m_stack == null)
				{
					m_stack = new XmlObjects();
					m_stack.Initialize();
				}
				return m_stack;
			}
		}

		internal void AddObjectToStack(string nameText, object obj)
		{
			if (m_stack == null)
			{
				m_stack = new XmlObjects();
				m_stack.Initialize();
			}
			m_stack[nameText] = obj;
		}

		internal object GetStackObject(string name)
		{
			if (m_stack == null)
			{
				m_stack = new XmlObjects();
				m_stack.Initialize();
			}
			object obj;
			// A missing name yields null rather than throwing.
			if (m_stack.TryGetValue(name, out obj) == false)
			{
				return null;
			}
			return obj;
		}

		/// <summary>
		/// A missing or empty attribute yields 0; other text goes through Convert.ToInt32.
		/// </summary>
		internal int AttributeToInt(string name)
		{
			name = this[name];
			if (String.IsNullOrEmpty(name))
				return 0;
			return Convert.ToInt32(name);
		}

		/// <summary>
		/// A missing or empty attribute yields defValue.
		/// </summary>
		internal int AttributeToInt(string name, int defValue)
		{
			name = this[name];
			if (String.IsNullOrEmpty(name))
				return defValue;
			return Convert.ToInt32(name);
		}

		/// <summary>
		/// Only an absent attribute leaves val unchanged; parsing ignores case.
		/// </summary>
		internal void AttributeToEnum(Type enumType, string name, ref object val)
		{
			if ((name = this[name]) != null)
				val = Enum.Parse(enumType, name, true);
		}

		internal object AttributeToEnum(Type enumType, string name, object defaultVal)
		{
			name = this[name];
			if (String.IsNullOrEmpty(name))
				return defaultVal;
			return Enum.Parse(enumType, name, true);
		}


		/// <summary>
		/// Each Image child is decoded, added to images and assigned to every registered property
		/// whose image name matches its Name attribute. Each ImageList reuses the list of that name
		/// created earlier by GetImageList, or a new ImageListEx, and is filled from its nested
		/// Image elements.
		/// </summary>
		private void ReadImageData(out UIResources images)
		{
			images = new UIResources();
			while (Read() && (NodeType != XmlNodeType.EndElement))
			{
				if (NodeType == XmlNodeType.Element)
				{
					string sName = this["Name"];
					if (Name == "Image")
					{
						System.Drawing.Image image = ReadImageData();
						if (image != null)
						{
							images.Add(image);
							if (m_imgList != null)
							{
								foreach (ImageProperties i in m_imgList)
								{
									if (sName == i.imageName)
									{
										// The assignment happens only if the property exists and
										// its type is exactly Image.
										PropertyDescriptor pd = TypeDescriptor.GetProperties(i.parent)[i.propertyName];
										if (pd != null && pd.PropertyType == typeof(System.Drawing.Image))
											pd.SetValue(i.parent, image);
									}
								}
							}
						}
					}
					else if (Name == "ImageList")
					{
						Component comp = null;
						if (m_htImageLists.Contains(sName))
							comp = m_htImageLists[sName] as Component;
						if (comp == null)
							comp = new ImageListEx();

						if (comp is ImageListEx)
						{
							string imageSize = this["ImageSize"];
							((ImageListEx)comp).ImageSize = (imageSize != null) ? DVConversion.SizeFromString(imageSize) : new Size(16, 16);
							((ISupportInitialize)comp).BeginInit();

						}
						// The list is added to images before its children are read, so it is
						// present even if no image decodes.
						images.Add(comp);
						while (Read() && (NodeType != XmlNodeType.EndElement))
						{
							if (NodeType == XmlNodeType.Element && Name == "Image")
							{
								System.Drawing.Image image = ReadImageData();
								if (image != null)
								{
									if (comp is ImageListEx)
									{
										((ImageListEx)comp).Images.Add(image);
									}
									else if (comp is ImageList)
									{
										((ImageList)comp).Images.Add(image);
									}
								}
							}
						}
						if (comp is ImageListEx)
							((ISupportInitialize)comp).EndInit();
					}
				}
			}
		}

		/// <summary>
		/// Decodes the base64 content of the current element in 8000-byte chunks into memory and
		/// builds a bitmap. Any exception leaves the result null, and the callers then skip the
		/// image.
		/// </summary>
		private System.Drawing.Image ReadImageData()
		{
			Bitmap bitmap = null;
			byte[] buffer = new byte[8000];
			try
			{
				using (MemoryStream imgDatam = new MemoryStream())
				{
					int iRead;
					while ((iRead = this.ReadBase64(buffer, 0, 8000)) > 0) 
						imgDatam.Write(buffer, 0, iRead);
					
					imgDatam.Position = 0;
					
					bitmap = BitmapEx.FromStream(imgDatam);
				}
			}
			catch { }
			buffer = null;
			
			return bitmap;
		}

		/// <summary>
		/// Records a deferred assignment that takes effect only when ReadImageData meets an Image
		/// with the same name. These registrations must therefore happen before the ImageData
		/// element is read.
		/// </summary>
		public void RegisterImageLoad (object parent, string property, string sName)
		{
			if (m_imgList == null)
				m_imgList = new List<ImageProperties>();
			m_imgList.Add(new ImageProperties(parent, property, sName));
		}

		/// <summary>
		/// Repeated calls with one name return the same component, so the first call decides its
		/// kind: an ImageListEx at 96 DPI when type is empty or names ImageListEx, otherwise a
		/// plain ImageList. An empty name gives null.
		/// </summary>
		public Component GetImageList(string sName, string type)
		{
			Component component;
			if (sName == null || sName == "")
				return null;
			if (m_htImageLists.Contains(sName))
			{
				component = (Component)m_htImageLists[sName];
				return component;
			}
			component = null;
			if (string.IsNullOrEmpty(type) || string.Compare(type, typeof(ImageListEx).Name) == 0)
			{
				component = new ImageListEx();
				((ImageListEx)component).AutoScaleDimensions = new SizeF(96.0f, 96.0f);
			}
			else
				component = new ImageList();
			m_htImageLists.Add(sName, component);
			return component;
		}

		/// <summary>
		/// Shares the name table with GetImageList, so a name first seen here maps to a plain
		/// ImageList.
		/// </summary>
		public ImageList ImageListFromString(string sList)
		{
			if (sList == null || sList == "")
				return null;
			if (m_htImageLists.Contains(sList))
				return (ImageList)m_htImageLists[sList];
			ImageList imageList = new ImageList();
			m_htImageLists.Add(sList, imageList);
			return imageList;
		}

		private Component ReadImageList()
		{
			try
			{
				// The Source attribute takes precedence over Value as the list name.
				string sValue = this["Source"];
				if (sValue == null)
					sValue = this["Value"];

				return GetImageList(sValue, this["Type"]);
			}
			catch { return null; }
		}

		internal System.Drawing.Color ToColor(string col)
		{
			System.Drawing.Color returnvalue;
			// A leading # is parsed as a hex ARGB value, e.g. #FF0000FF is opaque blue, while six
			// digits leave alpha at zero. Other text is looked up as a named stock object, falling
			// back to Transparent.
			if (col[0] == '#')
			{
				Int32 numericalvalue = Int32.Parse(col.Substring(1), System.Globalization.NumberStyles.HexNumber);
				returnvalue = System.Drawing.Color.FromArgb(numericalvalue);
			}
			else
			{
				object stackObject = GetStackObject(col);
				returnvalue = (stackObject is Color) ? (Color)stackObject : Color.Transparent;
			}
			return returnvalue;
		}

		/// <summary>
		/// A named brush is copied into a new UIBrush, giving the caller its own instance.
		/// Gradients and colors from the table are wrapped, and an unknown name or missing table
		/// gives null.
		/// </summary>
		internal UIBrush ToUIBrush(string value)
		{
			if (value[0] == '#')
				return new UIBrush(ToColor(value));
			else
			{
				object val;
				UIBrush tempStore = null;
				if (m_stack != null && m_stack.TryGetValue(value, out val))
				{
					if (val is UIBrush)
					{
						tempStore = new UIBrush((short)0);
						tempStore.Copy((UIBrush)val);
					}
					else if (val is GradientColor)
						tempStore = new UIBrush((Renvaren.Drawing.GradientColor)val);
					else if (val is System.Drawing.Color)
						tempStore = new UIBrush((Color)val);
				}
				return tempStore;
			}
		}

		internal UIText ToUIText(string value)
		{
			UIText tempStore = null;
			// Like ToUIBrush: a hex value sets only the fore color, while a named UIText is copied
			// and a named color wrapped.
			if (value[0] == '#')
			{
				tempStore = new UIText();
				tempStore.ForeColor = this.ToColor(value);
			}
			else
			{
				object val;
				if (m_stack != null && m_stack.TryGetValue(value, out val))
				{
					if (val is UIText)
						tempStore = new UIText((UIText)val);
					else if (val is System.Drawing.Color)
						tempStore = new UIText((System.Drawing.Color)val);
				}
			}
			return tempStore;
		}
		
		/// <summary>
		/// DBNull and unknown property names are ignored. Image properties are not parsed but
		/// registered for deferred loading by name. Other values go through ParseValue, and a null
		/// result leaves the property unchanged.
		/// </summary>
		internal void SetProperty(object obj, string name, object value)
		{
			if (value == DBNull.Value)
				return;
			PropertyDescriptor prop = TypeDescriptor.GetProperties(obj)[name];
			if (prop != null)
			{
				if (typeof(Image).IsAssignableFrom(prop.PropertyType))
				{
					this.RegisterImageLoad(obj, name, (string)value);
					return;

				}
				object value2 = ParseValue(prop.PropertyType, (string)value);
				if (value2 != null)
					prop.SetValue(obj, value2);
			}
		}

		/// <summary>
		/// With an assembly name, the type is looked up there under its given name. Without one,
		/// the Renvaren.UIElements namespace is prefixed and Type.GetType resolves it.
		/// </summary>
		internal Type GetType(string assembly, string sType)
		{
			Type t;
			if (!string.IsNullOrEmpty(assembly))
			{
				Assembly a = Assembly.Load(assembly);
				if (a != null)
					return a.GetType(sType);
			}
			else
				sType = "Renvaren.UIElements." + sType;

			t = Type.GetType(sType);
			return t;
		}

		/// <summary>
		/// Checks known types in order, then falls back to Convert.ChangeType with the invariant
		/// culture, then the current culture, and finally returns the raw string. The image list
		/// types read the current element's Source or Value attribute instead of value.
		/// </summary>
		internal object ParseValue(Type type, string value)
		{
                if (type == typeof(Color))
                    return ToColor(value);
                if (type.IsSubclassOf(typeof(Enum)))
                    return DVConversion.EnumFromString(type, value);
                if (type == typeof(Font))
                    return DVConversion.FontFromString(value);
                if (type == typeof(DateTime))
                    return DVConversion.DateTimeFromString(value);
                if (type == typeof(string))
                    return value;
                if (type == typeof(string[]))
                    return DVConversion.StringDataFromString(value);
                if (type == typeof(Thickness))
                    return new Thickness(value);
                if (type == typeof(Rectangle))
                    return DVConversion.RectangleFromString(value);
                if (type == typeof(Size))
                    return DVConversion.SizeFromString(value);
                if (type == typeof(Point))
                    return DVConversion.PointFromString(value);
                if (type == typeof(ImageListEx))
                    return ReadImageList() as ImageListEx;
                if (type == typeof(ImageList))
                    return ReadImageList() as ImageList;
                try
                {
                    return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
                }
                catch
                {
                    try
                    {
                        return Convert.ChangeType(value, type, CultureInfo.CurrentCulture);
                    }
                    catch
                    {
                        return value;
                    }
                }
		}

		/// <summary>
		/// Handles a child element named after a property. Read-only IUISerializable values read
		/// themselves. Enumerable properties get a fresh collection of the element's Type when
		/// writable, or reuse the existing one, and are filled from Item children. Anything else is
		/// skipped to its end tag. Every path returns false, and exceptions end handling silently.
		/// </summary>
		internal bool SetProperty(object parent, string propertyName)
		{
			PropertyDescriptor pd = TypeDescriptor.GetProperties(parent).Find(propertyName, false);
			if (pd == null)
			{
				SkipToEndElement();
				return false;
			}
			else
			{
				try
				{
					if (typeof(IUISerializable).IsAssignableFrom(pd.PropertyType) && pd.IsReadOnly)
					{
						IUISerializable s = (IUISerializable)pd.GetValue(parent);
						s.ReadXml(this);
					}
					else if (typeof(IEnumerable).IsAssignableFrom(pd.PropertyType))
					{
						IList collection = null;
						if (!pd.IsReadOnly)
						{
							Type t = GetType(this["Type"]);
							ConstructorInfo ci = t.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
							if (ci != null)
							{
								collection = (IList)ci.Invoke(new object[0]);
							}
							else
							{
								SkipToEndElement();
								return false;
							}

							pd.SetValue(parent, collection);
						}
						else
						{
							collection = (IList)pd.GetValue(parent);
						}

						// A collection that reads itself takes precedence over the generic Item
						// loop.
						if (collection is IUISerializable)
						{
							((IUISerializable)collection).ReadXml(this);
						}
						else if (collection != null)
						{
							this.ReadCollection(collection, "Item", null);
						}
					}
					else
					{
						SkipToEndElement();
					}
				}
				catch (Exception)
				{ 

				}
			}

			return false;
		}

		private void SkipToEndElement()
		{
			// Only a start tag is skipped, so a second call for the same element stays put.
			if (NodeType != XmlNodeType.Element || IsEmptyElement)
				return;
			int depth = Depth;
			while (Read() && !(NodeType == XmlNodeType.EndElement && Depth == depth))
			{
			}
		}

		private Type GetType(string elementType)
		{
			// A name without a comma is not assembly-qualified and is prefixed with the
			// Renvaren.UIElements namespace.
			if (elementType.IndexOf(',') < 0)
				elementType = "Renvaren.UIElements." + elementType;
			return Type.GetType(elementType);
		}
		/// <summary>
		/// Clears the collection, then adds one item per itemName child until the first end tag.
		/// Items come from t's parameterless constructor, or from the child's Type attribute when t
		/// is null, and are added only if they implement IUISerializable.
		/// </summary>
		public void ReadCollection(IList collection, string itemName, Type t)
		{
			collection.Clear();
			while (Read())
			{
				if (NodeType == XmlNodeType.Element && Name == itemName)
				{

					object item = null;
					if (t != null)
					{
						ConstructorInfo ci = t.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
						if (ci != null)
						{
							item = ci.Invoke(new object[0]);
						}
					}
					else
						item = CreateObject(this["Type"]);

					if (item is IUISerializable)
					{
						((IUISerializable)item).ReadXml(this);
						collection.Add(item);
					}
				}
				else if (NodeType == XmlNodeType.EndElement)
					return;
			}
		}

		internal void ReadProperties(object obj, bool bAttributes)
		{
			// IsEmptyElement is read before moving onto attributes, where it no longer describes
			// the element.
			bool bEmpty = IsEmptyElement;

			// Attributes other than Type and Name become properties. Then, unless the element is
			// empty, Property children set Name to Value and other children are read as nested
			// properties, stopping at the first end tag.
			if (bAttributes)
			{
				while (MoveToNextAttribute())
				{
					string name = Name;
					if (name != "Type" && name != "Name")
						SetProperty(obj, name, Value);
				}
			}

			if (!bEmpty)
			{
				while (Read())
				{
					if (NodeType == XmlNodeType.Element)
					{
						string name = Name;
						if (name == "Property")
						{
							SetProperty(obj, this["Name"], this["Value"]);
						}
						else
						{
							SetProperty(obj, name);
						}
					}
					else if (this.NodeType == XmlNodeType.EndElement)
						return;
				}
			}
		}
		/// <summary>
		/// Any failure to resolve or construct the type returns null. When the file's DPI is not
		/// 96, each new UIElement is scaled by scaleFactor right after construction and its scale
		/// flag is reset.
		/// </summary>
		internal Object CreateObject(string elementType)
		{
			object obj = null;
			if (elementType == null)
			{
				return null;
			}
            try
            {
                Type type = GetType(elementType);

				ConstructorInfo ci = type.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
				if (ci != null)
				{
					obj = ci.Invoke(new object[0]);
					if (bNeedScale && obj is UIElement)
					{
						((UIElement)obj).Scale(scaleFactor);
						((UIElement)obj).ResetScaleFlag();
					}
				}
				return obj;
            }
            catch (Exception)
            {
            }
            return null;
		}

 
		/// <summary>
		/// Same as the string overload but for an already resolved type, and without DPI scaling.
		/// </summary>
		internal Object CreateObject(Type t)
		{
			object obj = null;
			if (t == null)
			{
				return null;
			}
            try
            {
                ConstructorInfo ci = t.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
				if (ci != null)
				{
					obj = ci.Invoke(new object[0]);
				}
				return obj;
            }
            catch (Exception)
            {
            }
            return null;
		}

		/// <summary>
		/// Creates the value of a Collection property, or reuses it when read-only. The value then
		/// either reads itself or has Object and typed children added to it; a nested Collection
		/// element ends reading with null.
		/// </summary>
		private object SetProperty(object parent, PropertyDescriptor pd)
		{
			object returnValue = null;

			if (!pd.IsReadOnly)
			{
				Type t = GetType(this["Type"]);

				ConstructorInfo ci = t.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
				if (ci != null)
				{
					returnValue = ci.Invoke(new object[0]);
				}

				pd.SetValue(parent, returnValue);
			}
			else
			{
				returnValue = (IList)pd.GetValue(parent);
			}

			if (returnValue is IUISerializable)
			{
				((IUISerializable)returnValue).ReadXml(this);
			}
			else if (returnValue is IList)
			{
				while (Read())
				{
					if (NodeType == XmlNodeType.Element)
					{
						try
						{
							switch (Name)
							{
								case "Collection":
									return null;
								case "Property":
									SetProperty(returnValue, this["Name"], this["Value"]);
									break;
								case "Object":
									Object obj = ReadObject(this["Type"]);
									((IList)returnValue).Add(obj);
									break;
								default:
									{
										string type = this["Type"];
										// Without a Type attribute, the element name is taken as
										// the type name.
										if (type == null)
											type = Name;
										object o = ReadObject(type);
										((IList)returnValue).Add(o);
									}
									break;
							}
						}
						catch
						{
						}
					}
					else if (NodeType == XmlNodeType.EndElement)
						break;
				}
			}
			return returnValue;
		}

		/// <summary>
		/// Constructs the named type and fills it from Property, Collection and property-named
		/// children. A nested Object element returns the object early.
		/// </summary>
		private object ReadObject(string type)
		{
			object returnvalue = null;

			Type t = GetType(type);

			ConstructorInfo ci = t.GetConstructor(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new Type[0], null);
			if (ci != null)
			{
				returnvalue = ci.Invoke(new object[0]);
			}

			if (returnvalue is IUISerializable)
			{
				((IUISerializable)returnvalue).ReadXml(this);
			}
			else while (Read())
				{
					if (NodeType == XmlNodeType.Element)
					{
						try
						{
							switch (Name)
							{
								case "Object":
									return returnvalue;

								case "Property":
									SetProperty(returnvalue, this["Name"], this["Value"]);
									break;
								case "Collection":
									PropertyDescriptor pd = TypeDescriptor.GetProperties(returnvalue).Find(this["Name"], false);
									SetProperty(returnvalue, pd);
									break;
								default:
									SetProperty(returnvalue, this.Name);
									break;
							}
						}
						catch
						{
						}
					}
					else if (NodeType == XmlNodeType.EndElement)
						break;
				}
			return returnvalue;
		}

		/// <summary>
		/// One deferred image assignment: the target object, the property name and the Name of the
		/// Image element to wait for.
		/// </summary>
		private class ImageProperties
		{
			public object parent;
			public string propertyName;
			public string imageName;
            public ImageProperties(object p, string pName, string iName)
			{
				parent = p;
				propertyName = pName;
				imageName = iName;
			}
		}
		/// <summary>
		/// Set per DecodeContent call; true when scaleFactor differs from 1, which makes
		/// CreateObject scale new UIElements.
		/// </summary>
		bool bNeedScale;
		XmlObjects m_stack;
		private SizeF scaleFactor = SizeF.Empty;
		internal string m_folder;
		/// <summary>
		/// Name-to-list table shared by GetImageList, ImageListFromString and ReadImageData, so a
		/// list referenced by a property and one filled in ImageData are the same instance.
		/// </summary>
		private Hashtable m_htImageLists = new Hashtable();
		private List<ImageProperties> m_imgList;
		/// <summary>
		/// When true, DecodeContent resets the current theme's scale flags before scaling a root
		/// control.
		/// </summary>
		internal bool m_bScaleBorders = true;
	}
}
