// Stand-in for Renvaren.Drawing.VirtualBitmap, VirtualBackBuffer and VirtualBackBufferManager
// (outside library): off-screen bitmaps, painted with System.Drawing.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Renvaren.Drawing
{
	/// <summary>An off-screen bitmap that can copy pixels from a Graphics it made.</summary>
	public class VirtualBitmap : IDisposable
	{
		// Graphics objects made on a VirtualBitmap, so that BlitFrom can read their pixels.
		static readonly ConditionalWeakTable<Graphics, Bitmap> s_sources = new ConditionalWeakTable<Graphics, Bitmap>();

		Bitmap m_bitmap;

		public VirtualBitmap(int width, int height) : this(width, height, PixelFormat.Format32bppArgb) { }

		public VirtualBitmap(int width, int height, PixelFormat format)
		{
			// 16-bit formats are device formats; a 32-bit bitmap holds the same pixels here.
			m_bitmap = new Bitmap(Math.Max(1, width), Math.Max(1, height), PixelFormat.Format32bppArgb);
		}

		public int Width { get { return m_bitmap.Width; } }
		public int Height { get { return m_bitmap.Height; } }

		/// <summary>The pixels.</summary>
		public Bitmap Bitmap { get { return m_bitmap; } }

		/// <summary>A Graphics drawing into this bitmap; BlitFrom can later read it back.</summary>
		public Graphics CreateGraphics()
		{
			Graphics g = Graphics.FromImage(m_bitmap);
			s_sources.Add(g, m_bitmap);
			return g;
		}

		/// <summary>Copies the source rectangle of a Graphics made by <see cref="CreateGraphics"/> to (x, y).</summary>
		public void BlitFrom(Graphics source, Rectangle sourceRect, int x, int y)
		{
			Bitmap src;
			if (source == null || !s_sources.TryGetValue(source, out src))
				return;	// a window's Graphics cannot be read back here
			Point o = Point.Round(new PointF(source.Transform.OffsetX, source.Transform.OffsetY));
			sourceRect.Offset(o);
			using (Graphics g = Graphics.FromImage(m_bitmap))
			{
				g.CompositingMode = System.Drawing.Drawing2D.CompositingMode.SourceCopy;
				g.DrawImage(src, new Rectangle(x, y, sourceRect.Width, sourceRect.Height), sourceRect, GraphicsUnit.Pixel);
			}
		}

		/// <summary>Blends a colour, with its alpha, over a rectangle.</summary>
		public void BlendRect(Rectangle r, Color c)
		{
			using (Graphics g = Graphics.FromImage(m_bitmap))
			using (SolidBrush b = new SolidBrush(c))
				g.FillRectangle(b, r);
		}

		public void Dispose()
		{
			if (m_bitmap != null)
				m_bitmap.Dispose();
			m_bitmap = null;
		}
	}

	/// <summary>A back buffer shared by the controls that ask for it by name.</summary>
	public class VirtualBackBuffer
	{
		VirtualBitmap m_image;

		/// <summary>The buffer, grown to hold the control's client area.</summary>
		public VirtualBitmap GetImage(Control c)
		{
			Size s = c.ClientSize;
			if (m_image == null || m_image.Width < s.Width || m_image.Height < s.Height)
			{
				if (m_image != null)
				{
					s = new Size(Math.Max(s.Width, m_image.Width), Math.Max(s.Height, m_image.Height));
					m_image.Dispose();
				}
				m_image = new VirtualBitmap(s.Width, s.Height);
			}
			return m_image;
		}
	}

	/// <summary>Hands out named back buffers.</summary>
	public static class VirtualBackBufferManager
	{
		static readonly Dictionary<string, VirtualBackBuffer> s_buffers = new Dictionary<string, VirtualBackBuffer>();

		public static VirtualBackBuffer GetBackBuffer(string name)
		{
			VirtualBackBuffer bb;
			if (!s_buffers.TryGetValue(name, out bb))
				s_buffers[name] = bb = new VirtualBackBuffer();
			return bb;
		}
	}
}
