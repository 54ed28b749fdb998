using System;
using System.Drawing;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>Serialized to and from XML by UIWriter and UIReader.</summary>
	public interface IUISerializable
	{
		void ReadXml(UIReader reader);
		void WriteXml(UIWriter writer, string name);
	}

	/// <summary>
	/// A clip: its bounding rectangle and, when the clip is not a plain rectangle or was made for
	/// one paint pass, the region that the owner disposes.
	/// </summary>
	public struct UIClip
	{
		Region m_region;
		Rectangle m_rect;

		public static readonly UIClip Empty = new UIClip();

		public UIClip(Rectangle r)
		{
			m_rect = r;
			m_region = new Region(r);
		}

		public UIClip(Region region, Rectangle r)
		{
			m_region = region;
			m_rect = r;
		}

		/// <summary>The current clip of e narrowed to r.</summary>
		public UIClip(UIPaintEventArgs e, Rectangle r)
		{
			UIClip c = e.Clip;
			m_rect = Rectangle.Intersect(c.Rectangle, r);
			if (c.Region != null)
			{
				m_region = c.Region.Clone();
				m_region.Intersect(r);
			}
			else
				m_region = new Region(m_rect);
		}

		public Region Region { get { return m_region; } set { m_region = value; } }
		public Rectangle Rectangle { get { return m_rect; } set { m_rect = value; } }

		/// <summary>Narrows this clip to r.</summary>
		public void IntersectClip(Graphics g, Rectangle r)
		{
			m_rect.Intersect(r);
			if (m_region != null)
				m_region.Intersect(r);
		}
	}

	/// <summary>Paint data handed down the element tree: the Graphics and the current clip.</summary>
	public class UIPaintEventArgs : EventArgs, IDisposable
	{
		Graphics m_graphics;
		Graphics m_screen;
		UIClip m_clip;
		VirtualBitmap m_buffer;

		/// <summary>Number of rounded clips now in force; fast image paths skip the back buffer then.</summary>
		internal int RoundClipCounter;

		internal UIPaintEventArgs(Graphics g, Rectangle clip, Graphics screen, VirtualBitmap buffer)
		{
			m_graphics = g;
			m_screen = screen;
			m_buffer = buffer;
			m_clip = new UIClip((Region)null, clip);
			g.SetClip(clip);
		}

		internal static UIPaintEventArgs Create(Graphics g, Rectangle clip, Graphics screen)
		{
			return new UIPaintEventArgs(g, clip, screen, null);
		}

		public Graphics Graphics { get { return m_graphics; } }
		public UIClip Clip { get { return m_clip; } }
		public Rectangle ClipRectangle { get { return m_clip.Rectangle; } }

		/// <summary>The back buffer being painted, when the paint goes to one.</summary>
		internal VirtualBitmap VirtualBuffer { get { return m_buffer; } }

		/// <summary>Makes clip the current clip of the Graphics.</summary>
		internal void SetClip(UIClip clip)
		{
			m_clip = clip;
			if (clip.Region != null)
				m_graphics.Clip = clip.Region;
			else
				m_graphics.SetClip(clip.Rectangle);
		}

		internal void SetClip(Region region)
		{
			SetClip(new UIClip(region, Rectangle.Round(region.GetBounds(m_graphics))));
		}

		internal void IntersectClip(Rectangle r)
		{
			m_clip.Rectangle = Rectangle.Intersect(m_clip.Rectangle, r);
			if (m_clip.Region != null)
				m_clip.Region.Intersect(r);
			m_graphics.SetClip(r, System.Drawing.Drawing2D.CombineMode.Intersect);
		}

		internal void IntersectClip(Region r)
		{
			if (r == null)
				return;
			if (m_clip.Region == null)
				m_clip.Region = new Region(m_clip.Rectangle);
			m_clip.Region.Intersect(r);
			m_graphics.SetClip(r, System.Drawing.Drawing2D.CombineMode.Intersect);
		}

		public void Dispose()
		{
			m_graphics.ResetClip();
		}
	}
}
