/*
 * Holds a text appearance made of a font, a fore colour and a shadow colour, plus a cached
 * measured font height. Property setters raise PropertyChanged, and the data can be read from and
 * written to a "Text" XML element. A null font and colours with zero alpha mean "not set": IsEmpty
 * tests for all three, WriteXml leaves them out, and the colour setters turn Color.Empty into
 * Transparent. Constructors, Reset and Move assign fields directly and raise no events; Copy and
 * the UseDefine attribute in ReadXml go through the setters.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using Renvaren.Drawing;
using Renvaren.UIElements.Themes;
using Renvaren.UIElements.Design;

namespace Renvaren.UIElements
{
	[FilterElement("Renvaren.UIElements.Design.FilterElement")]
	public class UIText : IUISerializable
	{
		public UIText()
		{
		}

		public UIText(UIText src)
		{
			// The cached font height is not copied, so the copy measures it again on its first
			// FontHeight call.
			m_font = src.m_font;
			m_foreColor = src.m_foreColor;
			m_foreShadow = src.m_foreShadow;
		}

		public UIText(Color foreColor)
		{
			m_foreColor = foreColor;
		}

		internal UIText(UIReader reader)
		{
			ReadXml(reader);
		}

		public void Reset()
		{
			m_fontHeight = 0;
			m_font = null;
			m_foreColor = Color.Transparent;
			m_foreShadow = Color.Transparent;
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsEmpty 
		{ 
			get 
			{ 
				return (m_foreColor.A == 0 && m_foreShadow.A == 0 && m_font == null); 
			} 
		}

		public bool Equals(UIText obj)
		{
			//----------------------
			if (obj == null)
				return IsEmpty;
			//----------------------
			UIText val = (UIText)obj;
			//----------------------
			if (m_foreColor != val.m_foreColor || m_foreShadow != val.m_foreShadow)
				return false;
			//----------------------
			if (m_font == val.m_font)
				return true;
			//----------------------
			if (m_font != null && val.m_font != null && m_font.Equals(val.m_font))
				return true;
			//----------------------
			return false;
		}
		public UIText Clone()
		{
			return new UIText(this);
		}

		internal void Copy(UIText src)
		{
			Font = src.Font;
			//----------------------
			if (!UIElement.WinCEPlatform)
			{
				ForeColor = CopyColor(src, "ForeColor", src.m_foreColor);
				ForeShadow = CopyColor(src, "ForeShadow", src.m_foreShadow);
			}
			else
			{
				ForeColor = src.ForeColor;
				ForeShadow = src.ForeShadow;
			}
		}

		private static Color CopyColor(UIText gc, string name, Color defaultColor)
		{
			PropertyDescriptor prop = TypeDescriptor.GetProperties(gc)[name];
			// If no property with that name is found, the raw field value passed in is used.
			if (prop != null)
				return (Color)prop.GetValue(gc);
			return defaultColor;
		}
		internal void Move(UIText text)
		{
			// Takes over the font and cached height, and clears the source's font reference; the
			// source keeps its colours.
			Reset();
			m_font = text.m_font;
			m_fontHeight = text.m_fontHeight;
			m_foreColor = text.m_foreColor;
			m_foreShadow = text.m_foreShadow;
			text.m_font = null;
		}
		public virtual Font Font
		{
			get
			{
				return m_font;
			}
			set
			{
				if (m_font != value)
				{
					m_font = value;
					// The cached height belongs to the old font, so it is cleared and measured
					// again on demand.
					m_fontHeight = 0;
					OnPropertyChanged(TextProperty.Font);
				}
			}
		}
		protected virtual bool ShouldSerializeFont()
		{
			return Font != null;
		}
		public virtual void ResetFont()
		{
			Font = null;
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool TransparentForeColor
		{
			get
			{
				return m_foreColor.A == 0;
			}
		}
		public Color ForeColor
		{
			get
			{
				return m_foreColor;
			}
			set
			{
				// Stored as Transparent so that alpha checks in IsEmpty and WriteXml treat an
				// empty colour as unset.
				if (value.IsEmpty)
					value = Color.Transparent;
				if (m_foreColor != value)
				{
					m_foreColor = value;
					OnPropertyChanged(TextProperty.ForeColor);
				}
			}
		}
		public Color ForeShadow
		{
			get
			{
				return m_foreShadow;
			}
			set
			{
				if (value.IsEmpty)
					value = Color.Transparent;
				if (m_foreShadow != value)
				{
					m_foreShadow = value;
					OnPropertyChanged(TextProperty.ShadowForeColor);
				}
			}
		}
		public int FontHeight(System.Windows.Forms.Control ctrl)
		{
			// Measures "Q" once through a temporary Graphics and caches the height; it returns 0
			// while there is no font or control.
			if (m_fontHeight == 0 && m_font != null && ctrl != null)
			{
				using (System.Drawing.Graphics gx = ctrl.CreateGraphics())
				{
					m_fontHeight = GraphicsEx.MeasureString(gx, "Q", m_font, false).Height;
				}
			}
			return m_fontHeight;
		}
		public void ReadXml(UIReader reader)
		{
			// Reset first, so attributes missing from the element keep their defaults; attributes
			// are applied in order, so later ones overwrite earlier ones.
			Reset();
			while (reader.MoveToNextAttribute())
			{
				switch (reader.Name)
				{
					case "ForeColor":
						m_foreColor = reader.ToColor(reader.Value);
						break;
					case "ForeShadow":
						m_foreShadow = reader.ToColor(reader.Value);
						break;
					case "Font":
						m_font = DVConversion.FontFromString(reader.Value);
						break;
					case "UseDefine":
						object obj = reader.GetStackObject(reader.Value);
						// UseDefine copies a stored UIText through Copy, which raises
						// PropertyChanged for each changed value.
						if (obj is UIText)
							Copy((UIText)obj);
						break;
				}
			}
		}
		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement("Text");
			if (name != null)
				writer.WriteAttributeString("Name", name);
			// Only set values are written: colours with non-zero alpha and a non-null font.
			if (m_foreColor.A != 0)
				writer.WriteAttributeString("ForeColor", m_foreColor);
			if (m_foreShadow.A != 0)
				writer.WriteAttributeString("ForeShadow", m_foreShadow);
			if (m_font != null)
				writer.WriteAttributeString("Font", writer.FontToName(m_font));
			writer.WriteEndElement();
		}

		public event UITextEventHandler PropertyChanged;
		protected virtual void OnPropertyChanged(TextProperty property)
		{
			//----------------------
			UITextEventHandler handler = PropertyChanged;
			//----------------------
			if (handler != null)
				handler(this, new UITextEventArgs(property));
		}
		internal bool HasPropertyChangedEvent { get { return PropertyChanged != null; } }

		private Color m_foreColor = Color.Transparent;
		private Color m_foreShadow = Color.Transparent;
		private Font m_font;
		private int m_fontHeight;
	}
}
