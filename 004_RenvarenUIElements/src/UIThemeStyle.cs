/*
 * Holds a theme's colors, fonts and shape settings, and converts the colors to and from XML. The
 * colors come either from system colors or from one base color shifted lighter or darker per
 * channel by GetColor. Both constructors end by calling the overridable InitFonts. WriteXml writes
 * one Color element per color and then the roller style. ReadXml reads those elements back until
 * the enclosing end tag and also records each color it reads in the reader's stock objects under
 * the color's name.
 */
using System.Diagnostics;
using System.Drawing;
using System.Xml;

namespace Renvaren.UIElements
{
	internal class UIThemeStyle : IUISerializable
	{
		#region Colors
		/// <summary>
		/// Shared theme built from system colors by the parameterless constructor.
		/// </summary>
		static public UIThemeStyle Default = new UIThemeStyle();

		public Color Window;
		public Color WindowText;
		public Color Control;
		public Color Border;
		public Color Text;
		public Color DisabledBorder;
		public Color DisabledText;
		public Color FocusedBorder;
		public Color SelectedBkgnd;
		public Color SelectedText;

		public UIRollerStyle Roller = UIRollerStyle.Empty;

		/// <summary>
		/// These six start transparent. The system-color constructor sets only the three Pressed
		/// colors among them, and the base-color constructor sets FocusedBkgnd, PressedBkgnd and
		/// PressedBorder.
		/// </summary>
		public Color DisabledBkgnd = Color.Transparent;
		public Color FocusedBkgnd = Color.Transparent;
		public Color FocusedText = Color.Transparent;
		public Color PressedBkgnd = Color.Transparent;
		public Color PressedBorder = Color.Transparent;
		public Color PressedText = Color.Transparent;
		#endregion

		#region Fonts

		protected Font m_ToolbarText;
		public Font ToolbarText { [DebuggerStepThrough] get { return m_ToolbarText; } }

		protected Font m_SelectedToolbarText;
		public Font SelectedToolbarText { [DebuggerStepThrough] get { return m_SelectedToolbarText; } }

		protected Font m_TitleFont;
		public Font TitleFont { [DebuggerStepThrough] get { return m_TitleFont; } }

		protected Font m_OptionText;
		public Font OptionText { [DebuggerStepThrough] get { return m_OptionText; } }

		protected Font m_OptionLabel;
		public Font OptionLabel { [DebuggerStepThrough] get { return m_OptionLabel; } }

		protected Font m_LinkLabel;
		public Font LinkLabel { [DebuggerStepThrough] get { return m_LinkLabel; } }

		protected Font m_DefaultText;
		public Font DefaultText { [DebuggerStepThrough] get { return m_DefaultText; } }

		#endregion

		#region Shapes

		public int RoundCornerRadius = -1;

		public AppearanceStyle Style = AppearanceStyle.Default;
		#endregion


		/// <summary>
		/// Tracks the desktop's system colors; DisabledBkgnd, FocusedBkgnd and FocusedText keep
		/// their transparent defaults.
		/// </summary>
		public UIThemeStyle()
		{
			Control = SystemColors.Control;
			Window = SystemColors.Window;
			Border = SystemColors.WindowFrame;
			Text = SystemColors.ControlText;
			WindowText = SystemColors.WindowText;
			DisabledBorder = SystemColors.InactiveBorder;
			DisabledText = SystemColors.GrayText;
			FocusedBorder = SystemColors.Highlight;
			PressedBkgnd = SystemColors.WindowText;
			PressedBorder = Color.Transparent;
			PressedText = SystemColors.Window;
			SelectedBkgnd = SystemColors.Highlight;
			SelectedText = SystemColors.HighlightText;

			InitFonts();
		}

		public UIThemeStyle(Color baseColor)
		{
			int R = baseColor.R;
			int G = baseColor.G;
			int B = baseColor.B;
			// Very dark or very light bases are first moved 48 steps toward the middle, so the
			// derived shades have room on both sides. Example: (20,20,20) has average 20 and
			// becomes (68,68,68) with average 68.
			int nBaseAverage = (R + G + B) / 3;
			if (nBaseAverage < 40)
			{
				baseColor = GetColor(48, baseColor);
				nBaseAverage += 48;
			}
			else if (nBaseAverage > 210)
			{
				baseColor = GetColor(-48, baseColor);
				nBaseAverage -= 48;
			}

			Control = baseColor;
			// A shift of -128 clamps at zero per channel, so the (68,68,68) base gives a black
			// border.
			Border = GetColor(-128, baseColor);
			// Text is shifted away from the base's brightness for contrast: the (68,68,68) base
			// has an average of at most 128, so its text is (196,196,196).
			Text = nBaseAverage > 128 ? GetColor(-128, baseColor) : GetColor(128, baseColor);
			Window = Color.White;
			WindowText = Border;

			DisabledText = Color.DarkGray;
			DisabledBorder = Color.Transparent;

			// Focused and pressed backgrounds share one shade, 37 steps darker than the base, and
			// the focus border uses that shade too.
			FocusedBkgnd = GetColor(-37, baseColor);
			FocusedBorder = FocusedBkgnd;

			PressedBkgnd = FocusedBkgnd;
			PressedBorder = Color.Transparent;

			SelectedBkgnd = GetColor(-64, baseColor);
			SelectedText = GetColor(128, baseColor);

			InitFonts();
		}

		/// <summary>
		/// Override to supply other fonts; both constructors call this last, so an override runs
		/// before a derived class's constructor body.
		/// </summary>
		protected virtual void InitFonts()
		{
			m_DefaultText = new Font("Tahoma", 9, FontStyle.Regular);
			m_LinkLabel = new Font("Tahoma", 9, FontStyle.Underline);
			m_TitleFont = new Font("Tahoma", 12, FontStyle.Regular);
			m_ToolbarText = new Font("Tahoma", 8, FontStyle.Regular);
			m_SelectedToolbarText = new Font("Tahoma", 8, FontStyle.Bold);

			// These two share the Font instances of DefaultText and TitleFont instead of getting
			// fonts of their own.
			m_OptionLabel = m_DefaultText;
			m_OptionText = m_TitleFont;
		}

		#region IUISerializable Members

		/// <summary>
		/// Writes every color field, including the ones still transparent, as Name/Value pairs
		/// inside an element called name, followed by the roller style.
		/// </summary>
		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			Write(writer, "Control", Control);
			Write(writer, "Border", Border);
			Write(writer, "Window", Window);
			Write(writer, "WindowText", WindowText);
			Write(writer, "Text", Text);

			Write(writer, "DisabledBorder", DisabledBorder);
			Write(writer, "DisabledBkgnd", DisabledBkgnd);
			Write(writer, "DisabledText", DisabledText);

			Write(writer, "FocusedBorder", FocusedBorder);
			Write(writer, "FocusedBkgnd", FocusedBkgnd);
			Write(writer, "FocusedText", FocusedText);

			Write(writer, "PressedBkgnd", PressedBkgnd);
			Write(writer, "PressedBorder", PressedBorder);
			Write(writer, "PressedText", PressedText);

			Write(writer, "SelectedBkgnd", SelectedBkgnd);
			Write(writer, "SelectedText", SelectedText);

			Roller.WriteXml(writer, "RollerStyle");
			writer.WriteEndElement();
		}

		/// <summary>
		/// Reads child elements until the first end element, which is taken to close this style.
		/// Color elements with an unknown Name are ignored, and a missing color keeps its current
		/// value.
		/// </summary>
		public void ReadXml(UIReader reader)
		{
			XmlObjects objs = reader.StockObjects;
			while (reader.Read())
			{
				if (reader.NodeType == XmlNodeType.Element)
				{
					if (reader.Name == "Color")
					{
						string sName = reader["Name"];
						string sColor = reader["Value"];
						// The value is parsed before the name is checked, so the reader's ToColor
						// runs for every Color element.
						Color col = reader.ToColor(sColor);

						switch (sName)
						{
						case "Control": Read(objs, sName, col, ref Control); break;
						case "Border": Read(objs, sName, col, ref Border); break;
						case "Window": Read(objs, sName, col, ref Window); break;
						case "WindowText": Read(objs, sName, col, ref WindowText); break;
						case "Text": Read(objs, sName, col, ref Text); break;

						case "DisabledBorder": Read(objs, sName, col, ref DisabledBorder); break;
						case "DisabledBkgnd": Read(objs, sName, col, ref DisabledBkgnd); break;
						case "DisabledText": Read(objs, sName, col, ref DisabledText); break;

						case "FocusedBorder": Read(objs, sName, col, ref FocusedBorder); break;
						case "FocusedBkgnd": Read(objs, sName, col, ref FocusedBkgnd); break;
						case "FocusedText": Read(objs, sName, col, ref FocusedText); break;

						case "PressedBkgnd": Read(objs, sName, col, ref PressedBkgnd); break;
						case "PressedBorder": Read(objs, sName, col, ref PressedBorder); break;
						case "PressedText": Read(objs, sName, col, ref PressedText); break;

						case "SelectedBkgnd": Read(objs, sName, col, ref SelectedBkgnd); break;
						case "SelectedText": Read(objs, sName, col, ref SelectedText); break;
						}
					}
					else if (reader.Name == "RollerStyle")
					{
						Roller.ReadXml(reader);
					}
				}
				else if (reader.NodeType == XmlNodeType.EndElement)
				{
					break;
				}
			}

		}

		// internal methods

		internal void Write(UIWriter writer, string name, Color col)
		{
			writer.WriteStartElement("Color");
			writer.WriteAttributeString("Name", name);
			// Writes ARGB as hexadecimal without zero padding: opaque red is "#FFFF0000", and
			// Color.Transparent gives "#FFFFFF" because its alpha of zero is dropped.
			writer.WriteAttributeString("Value", string.Format("#{0:X}", col.ToArgb()));
			writer.WriteEndElement();
		}

		/// <summary>
		/// Stores the parsed color in the field and in the reader's stock objects under the same
		/// name, so later lookups by name see the theme's values.
		/// </summary>
		internal void Read(XmlObjects obj, string name, Color value, ref Color color)
		{
			color = value;
			obj[name] = value;
		}
		#endregion

		/// <summary>
		/// Shifts the theme's Control color by the given amount on each channel.
		/// </summary>
		public Color GetColor(int alpha)
		{
			return GetColor(alpha, Control);
		}

		/// <summary>
		/// Adds the value passed as alpha to R, G and B, clamps each channel to 0–255, and returns
		/// an opaque color. Example: (250,10,100) with 20 gives (255,30,120).
		/// </summary>
		internal static Color GetColor(int alpha, Color BaseColor)
		{
			int R = BaseColor.R + alpha;
			int G = BaseColor.G + alpha;
			int B = BaseColor.B + alpha;

			if (R < 0) R = 0;
			else if (R > 255) R = 255;
			if (G < 0) G = 0;
			else if (G > 255) G = 255;
			if (B < 0) B = 0;
			else if (B > 255) B = 255;
			return Color.FromArgb(R, G, B);
		}

	}
}
