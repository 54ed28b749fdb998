using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Xml;
using Renvaren.Controls;
using Renvaren.Drawing;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	/// <summary>The image part of a brush: the image, how it is laid out, and its transparency.</summary>
	internal class UIImageBrush
	{
		internal Image m_image;
		internal ImageBrushProperties m_imageBrushProperties = ImageBrushProperties.Empty;
		internal ImageLayout m_imageLyout = ImageLayout.Tile;

		public UIImageBrush()
		{
		}

		/// <summary>An opaque image that covers the whole area it is laid out on.</summary>
		internal bool HasSolidFill
		{
			get
			{
				return m_image != null && !Image.IsAlphaPixelFormat(m_image.PixelFormat) && m_imageBrushProperties.TransparentColor.A == 0
					&& (m_imageLyout == ImageLayout.Tile || m_imageLyout == ImageLayout.Stretch || m_imageLyout == ImageLayout.Fill);
			}
		}

		// An image the brush does not share with others is its own, and is disposed when dropped.
		static void Drop(Image img, InternalBrushFlags flags)
		{
			if (img != null && (flags & InternalBrushFlags.SharedImage) == 0)
				img.Dispose();
		}

		/// <summary>Sets the image; true when it changed.</summary>
		internal bool SetImage(Image img, ref InternalBrushFlags flags)
		{
			if (m_image == img)
				return false;
			Drop(m_image, flags);
			m_image = img;
			return true;
		}

		/// <summary>Drops the image; true when there was one.</summary>
		internal bool ResetImage(ref InternalBrushFlags flags)
		{
			return SetImage(null, ref flags);
		}

		/// <summary>Drops the image and its layout settings; true when something visible was dropped.</summary>
		internal bool ResetAll(ref InternalBrushFlags flags)
		{
			bool changed = ResetImage(ref flags);
			m_imageBrushProperties = ImageBrushProperties.Empty;
			m_imageLyout = ImageLayout.Tile;
			return changed;
		}

		/// <summary>Takes the image of src, then shared between both brushes.</summary>
		internal void Copy(UIImageBrush src, ref InternalBrushFlags flags)
		{
			SetImage(src.m_image, ref flags);
			flags |= InternalBrushFlags.SharedImage;
			m_imageBrushProperties = src.m_imageBrushProperties;
			m_imageLyout = src.m_imageLyout;
		}

		public override bool Equals(object obj)
		{
			UIImageBrush b = obj as UIImageBrush;
			return b != null && b.m_image == m_image && b.m_imageLyout == m_imageLyout && b.m_imageBrushProperties.Equals(m_imageBrushProperties);
		}

		public override int GetHashCode()
		{
			return m_image != null ? m_image.GetHashCode() : 0;
		}
	}

	/// <summary>The image of one state of a label or button: a picture, an image list index or a theme icon.</summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class UIIcon : IUISerializable
	{
		Image m_image;
		int m_imageIndex = -1;
		StateIcon m_stateIcon;

		internal event EventHandler Changed;

		public Image Image
		{
			get { return m_image; }
			set { if (m_image != value) { m_image = value; OnChanged(); } }
		}

		public int ImageIndex
		{
			get { return m_imageIndex; }
			set { if (m_imageIndex != value) { m_imageIndex = value; OnChanged(); } }
		}

		public StateIcon StateIcon
		{
			get { return m_stateIcon; }
			set { if (m_stateIcon != value) { m_stateIcon = value; OnChanged(); } }
		}

		internal bool IsEmpty
		{
			get { return m_image == null && m_imageIndex < 0 && m_stateIcon == StateIcon.None; }
		}

		void OnChanged()
		{
			if (Changed != null)
				Changed(this, EventArgs.Empty);
		}

		public void ReadXml(UIReader reader)
		{
			string v;
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("ImageIndex")))
				m_imageIndex = Convert.ToInt32(v);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("StateIcon")))
				m_stateIcon = (StateIcon)Enum.Parse(typeof(StateIcon), v, true);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Image")))
				reader.RegisterImageLoad(this, "Image", v);
		}

		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name);
			if (m_imageIndex >= 0)
				writer.WriteAttributeString("ImageIndex", m_imageIndex.ToString());
			if (m_stateIcon != StateIcon.None)
				writer.WriteAttributeString("StateIcon", m_stateIcon.ToString());
			if (m_image != null)
				writer.WriteAttributeString("Image", writer.WriteImageSource(m_image));
			writer.WriteEndElement();
		}
	}

	/// <summary>
	/// The images of a label, button or bar item for each state, and how they are placed against
	/// the text. A state without its own image shows the normal one.
	/// </summary>
	internal class UIStateIcons : IDisposable
	{
		static readonly string[] s_names = { "Normal", "Pressed", "Disabled", "Focused" };
		readonly UIIcon[] m_icons = new UIIcon[4];

		public UIStateIcons()
		{
			ImageAlignment = Alignment.MiddleLeft;
			TextImageRelation = TextImageRelation.ImageBeforeText;
			TextImageSpacing = Constants.DPIScaleX(3);
			ImageTransparentColor = Color.Transparent;
		}

		/// <summary>Reads the Icons element the reader is on.</summary>
		public UIStateIcons(UIReader reader) : this()
		{
			string v;
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("TransparentColor")))
				ImageTransparentColor = reader.ToColor(v);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Relation")))
				TextImageRelation = (TextImageRelation)Enum.Parse(typeof(TextImageRelation), v, true);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Alignment")))
				ImageAlignment = (Alignment)Enum.Parse(typeof(Alignment), v, true);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("Spacing")))
				TextImageSpacing = Convert.ToInt32(v);
			if (!string.IsNullOrEmpty(v = reader.GetAttribute("ImageList")))
				ImageList = reader.GetImageList(v, null) as ImageListEx;
			if (reader.IsEmptyElement)
				return;
			while (reader.Read())
			{
				if (reader.NodeType == XmlNodeType.Element)
				{
					int i = Array.IndexOf(s_names, reader.Name);
					if (i >= 0)
					{
						m_icons[i] = new UIIcon();
						m_icons[i].ReadXml(reader);
					}
				}
				else if (reader.NodeType == XmlNodeType.EndElement)
					return;
			}
		}

		public Alignment ImageAlignment { get; set; }
		public TextImageRelation TextImageRelation { get; set; }
		public int TextImageSpacing { get; set; }
		public Color ImageTransparentColor { get; set; }
		public ImageListEx ImageList { get; set; }

		UIIcon Icon(ElementState s)
		{
			return m_icons[(int)s];
		}

		/// <summary>The icon of state s, made when missing; onChanged hears of its changes.</summary>
		public UIIcon GetValidStateIcon(ElementState s, EventHandler onChanged)
		{
			UIIcon i = Icon(s);
			if (i == null)
			{
				m_icons[(int)s] = i = new UIIcon();
				if (onChanged != null)
					i.Changed += onChanged;
			}
			return i;
		}

		public Image GetStateImage(ElementState s)
		{
			UIIcon i = Icon(s);
			return i != null ? i.Image : null;
		}

		public int GetImageIndex(ElementState s)
		{
			UIIcon i = Icon(s);
			return i != null ? i.ImageIndex : -1;
		}

		public StateIcon GetStateIcon(ElementState s)
		{
			UIIcon i = Icon(s);
			return i != null ? i.StateIcon : StateIcon.None;
		}

		/// <summary>The image to show in state s: its picture, list image or theme icon, else the normal one's.</summary>
		public Image GetImageToDraw(ElementState s)
		{
			Image img = Resolve(Icon(s));
			return img ?? (s != ElementState.Normal ? Resolve(Icon(ElementState.Normal)) : null);
		}

		Image Resolve(UIIcon i)
		{
			if (i == null)
				return null;
			if (i.Image != null)
				return i.Image;
			if (ImageList != null && i.ImageIndex >= 0 && i.ImageIndex < ImageList.Images.Count)
				return ImageList.Images[i.ImageIndex];
			switch (i.StateIcon)
			{
				case StateIcon.CheckBoxOn: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.CheckBoxOn);
				case StateIcon.CheckBoxOff: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.CheckBoxOff);
				case StateIcon.RadioBoxOn: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.RadioBoxOn);
				case StateIcon.RadioBoxOff: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.RadioBoxOff);
				case StateIcon.ArrowRight: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.ArrowRight);
				case StateIcon.Delete: return UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.Delete);
			}
			return null;
		}

		/// <summary>Removes the icon of state s.</summary>
		public void ResetIcon(ElementState s, EventHandler onChanged)
		{
			UIIcon i = Icon(s);
			if (i != null)
			{
				i.Changed -= onChanged;
				m_icons[(int)s] = null;
				if (onChanged != null)
					onChanged(this, EventArgs.Empty);
			}
		}

		public void ResetImage(ElementState s)
		{
			UIIcon i = Icon(s);
			if (i != null)
				i.Image = null;
		}

		public bool ShouldSerializeIcon(ElementState s)
		{
			UIIcon i = Icon(s);
			return i != null && !i.IsEmpty;
		}

		public bool ShouldSerializeImage(ElementState s)
		{
			return GetStateImage(s) != null;
		}

		/// <summary>Draws img at (x, y), inside clip, keying out the transparent colour.</summary>
		public void DrawImage(UIPaintEventArgs e, Image img, Rectangle clip, int x, int y)
		{
			Rectangle dst = new Rectangle(x, y, img.Width, img.Height);
			Rectangle vis = Rectangle.Intersect(Rectangle.Intersect(dst, clip), e.Clip.Rectangle);
			if (vis.Width <= 0 || vis.Height <= 0)
				return;
			Rectangle src = new Rectangle(vis.X - x, vis.Y - y, vis.Width, vis.Height);
			if (ImageTransparentColor.A == 0)
				GraphicsEx.DrawImageEx(e.Graphics, img, vis, src);
			else
				using (ImageAttributes attr = new ImageAttributes())
				{
					attr.SetColorKey(ImageTransparentColor, ImageTransparentColor);
					GraphicsEx.DrawImageEx(e.Graphics, img, vis, src, attr);
				}
		}

		/// <summary>Writes the Icons element.</summary>
		public void WriteXml(UIWriter writer, string name)
		{
			writer.WriteStartElement(name ?? "Icons");
			if (ImageTransparentColor.A != 0)
				writer.WriteAttributeString("TransparentColor", ImageTransparentColor);
			writer.WriteAttributeString("Relation", TextImageRelation.ToString());
			writer.WriteAttributeString("Alignment", ImageAlignment.ToString());
			writer.WriteAttributeString("Spacing", TextImageSpacing.ToString());
			if (ImageList != null)
				writer.WriteAttributeString("ImageList", writer.WriteImageSource(ImageList));
			for (int i = 0; i < m_icons.Length; i++)
				if (m_icons[i] != null && !m_icons[i].IsEmpty)
					m_icons[i].WriteXml(writer, s_names[i]);
			writer.WriteEndElement();
		}

		public void Dispose()
		{
			for (int i = 0; i < m_icons.Length; i++)
				m_icons[i] = null;
		}
	}
}
