/*
 * Holds a roller element's fonts, gray gradient range, frame counts, padding, height and title
 * colors, and writes or reads them as attributes of one XML element. The constructor taking two
 * bytes assigns a pair of static Tahoma fonts to every instance, creating the pair only on first
 * use. ReadXml may then give a single instance its own fonts. WriteXml and ReadXml use the same
 * attribute names.
 */
using System;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Summary description for UIRoller.
	/// </summary>
	internal class UIRollerStyle : IUISerializable
	{
		//Font
		protected Font m_Text;
		protected Font m_Title;
		//Color
		public byte StartGradientGray;
		public byte EndGradientGray;
		//Animation
		public byte VFrames;

		/// <summary>
		/// Shared by every instance built with the byte constructor, so those instances hold the
		/// very same Font objects.
		/// </summary>
		private static Font _RollerTitle = null;
		private static Font _RollerText = null;

		public Font Text
		{
			get{ return m_Text; }
		}
		public Font Title
		{
			get{ return m_Title; }
		}
		
		//Horizontal glass
		public bool HasGlass = true;
		//default height
		public int DefaultHeight = 140;
		//Horizontal Animation
		public byte HFrames = 82;
		public byte HFrameSize = 1; //pixels
		//Padding
		public byte HPadding = 4;
		public byte VPadding = 10;
		//Title part
		public Color TitleColor = Color.FromArgb(220, 220, 220);
		public Color TitleBackColor = Color.Black;

		public UIRollerStyle(byte start, byte end)
		{
			this.StartGradientGray = start;
			this.EndGradientGray = end;
			// The null checks mean only the first call creates the fonts. Later calls reuse them.
			if(_RollerTitle == null)
				_RollerTitle = new Font("Tahoma", 7, FontStyle.Regular);
			if(_RollerText == null)
				_RollerText = new Font("Tahoma", 17, FontStyle.Regular);

			m_Title = _RollerTitle;
			m_Text = _RollerText;
		}

		/// <summary>
		/// Copies only the gradient, frame, glass and font fields. DefaultHeight, HPadding,
		/// VPadding and both title colors keep their initializer values (140, 4, 10, light gray,
		/// black), not the source's.
		/// </summary>
		public UIRollerStyle(UIRollerStyle src)
		{
			StartGradientGray = src.StartGradientGray;
			EndGradientGray = src.EndGradientGray;
			VFrames = src.VFrames;
			HFrames = src.HFrames;
			HFrameSize = src.HFrameSize;
			HasGlass = src.HasGlass;
			m_Title = src.m_Title;
			m_Text = src.m_Text;
		}

		/// <summary>
		/// The two static fonts are declared above this field, so they are already null when it
		/// runs. Building Empty therefore creates them, and DefaultTitle and DefaultText return
		/// non-null once the type is initialized.
		/// </summary>
		public static UIRollerStyle Empty = new UIRollerStyle(0, 239);

		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			writer.WriteAttributeString("StartGray", this.StartGradientGray.ToString());
			writer.WriteAttributeString("EndGray", this.EndGradientGray.ToString());
			writer.WriteAttributeString("DefaultHeight", this.DefaultHeight.ToString());
			writer.WriteAttributeString("VFrames", this.VFrames.ToString());
			writer.WriteAttributeString("HFrames", this.HFrames.ToString());
			writer.WriteAttributeString("HFrameSize", this.HFrameSize.ToString());
			writer.WriteAttributeString("HPadding", this.HPadding.ToString());
			writer.WriteAttributeString("VPadding", this.VPadding.ToString());

			writer.WriteAttributeString("TitleColor", this.TitleColor);
			writer.WriteAttributeString("TitleBackColor", this.TitleBackColor);
			
			writer.WriteAttributeString("Text", writer.FontToName(this.Text));
			writer.WriteAttributeString("Title", writer.FontToName(this.Title));
			writer.WriteEndElement();
		}

		public static Font DefaultTitle
		{
			get{ return _RollerTitle; }
		}

		public static Font DefaultText
		{
			get{ return _RollerText; }
		}

		public void ReadXml(UIReader reader)
		{
			// Walks every attribute of the current element. Unknown names are skipped, and a
			// missing attribute keeps the field's current value.
			while (reader.MoveToNextAttribute())
			{
				switch (reader.Name)
				{
					// Convert.ToInt32 throws on non-numeric text. The byte cast runs unchecked by
					// default, so a value of 300 becomes 44 instead of failing.
					case "StartGray": this.StartGradientGray = (byte)Convert.ToInt32(reader.Value); break;
					case "EndGray": this.EndGradientGray = (byte)Convert.ToInt32(reader.Value); break;
					case "DefaultHeight": this.DefaultHeight = Convert.ToInt32(reader.Value); break;
					case "VFrames": this.VFrames = (byte)Convert.ToInt32(reader.Value); break;
					case "HFrames": this.HFrames = (byte)Convert.ToInt32(reader.Value); break;
					case "HFrameSize": this.HFrameSize = (byte)Convert.ToInt32(reader.Value); break;
					case "HPadding": this.HPadding = (byte)Convert.ToInt32(reader.Value); break;
					case "VPadding": this.VPadding = (byte)Convert.ToInt32(reader.Value); break;

					case "TitleColor": this.TitleColor = reader.ToColor(reader.Value); break;
					case "TitleBackColor": this.TitleBackColor = reader.ToColor(reader.Value); break;
					
					case "Text": this.m_Text = (Font)System.ComponentModel.DVConversion.FontFromString(reader.Value); break;
					case "Title": this.m_Title = (Font)System.ComponentModel.DVConversion.FontFromString(reader.Value); break;
				}
			}
		}
	}
}
