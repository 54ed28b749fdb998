// Stand-in for Renvaren.Drawing.GraphicsEx, GraphicsExtensions, ScreenGraphics, BitmapEx and
// ImageExtensions (outside library): drawing and measuring helpers over System.Drawing.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace Renvaren.Drawing
{
	/// <summary>Image drawing and text measuring on a Graphics.</summary>
	public static class GraphicsEx
	{
		static Size s_dpi;

		/// <summary>Dots per inch of the screen (96 when no screen can be asked).</summary>
		public static Size CurrentDpi
		{
			get
			{
				if (s_dpi.IsEmpty)
				{
					try
					{
						using (Graphics g = Graphics.FromHwnd(IntPtr.Zero))
							s_dpi = new Size((int)g.DpiX, (int)g.DpiY);
					}
					catch (Exception)
					{
						s_dpi = new Size(96, 96);
					}
				}
				return s_dpi;
			}
		}

		internal static readonly StringFormat Format = CreateFormat();

		static StringFormat CreateFormat()
		{
			StringFormat f = (StringFormat)StringFormat.GenericTypographic.Clone();
			f.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
			return f;
		}

		/// <summary>Size of the text on one line per hard line break.</summary>
		public static Size MeasureString(Graphics g, string s, Font f, bool wrap)
		{
			return Size.Ceiling(g.MeasureString(s ?? "", f, PointF.Empty, Format));
		}

		/// <summary>Size of the text wrapped at maxWidth.</summary>
		public static Size MeasureString(Graphics g, string s, Font f, int maxWidth)
		{
			return Size.Ceiling(g.MeasureString(s ?? "", f, Math.Max(1, maxWidth), Format));
		}

		public static void DrawImageEx(Graphics g, Image img, Rectangle dst, Rectangle src)
		{
			DrawImageEx(g, img, dst, src.X, src.Y, src.Width, src.Height, null);
		}

		public static void DrawImageEx(Graphics g, Image img, Rectangle dst, Rectangle src, ImageAttributes attr)
		{
			DrawImageEx(g, img, dst, src.X, src.Y, src.Width, src.Height, attr);
		}

		public static void DrawImageEx(Graphics g, Image img, Rectangle dst, int srcX, int srcY, int srcW, int srcH, ImageAttributes attr)
		{
			if (dst.Width == srcW && dst.Height == srcH)
			{
				if (attr == null)
					g.DrawImage(img, dst, new Rectangle(srcX, srcY, srcW, srcH), GraphicsUnit.Pixel);
				else
					g.DrawImage(img, dst, srcX, srcY, srcW, srcH, GraphicsUnit.Pixel, attr);
				return;
			}
			if (dst.Width <= 0 || dst.Height <= 0 || srcW <= 0 || srcH <= 0)
				return;
			// libgdiplus (Mono) ignores the scale when a source rectangle is given, so the source
			// part is copied out first and then drawn scaled.
			if (srcX == 0 && srcY == 0 && srcW == img.Width && srcH == img.Height && attr == null)
			{
				g.DrawImage(img, dst);
				return;
			}
			using (Bitmap part = new Bitmap(srcW, srcH))
			{
				using (Graphics pg = Graphics.FromImage(part))
				{
					Rectangle r = new Rectangle(0, 0, srcW, srcH);
					if (attr == null)
						pg.DrawImage(img, r, srcX, srcY, srcW, srcH, GraphicsUnit.Pixel);
					else
						pg.DrawImage(img, r, srcX, srcY, srcW, srcH, GraphicsUnit.Pixel, attr);
				}
				g.DrawImage(part, dst);
			}
		}

		public static void DrawImageEx(Graphics g, VirtualBitmap img, int x, int y)
		{
			g.DrawImageUnscaled(img.Bitmap, x, y);
		}

		public static void DrawImageEx(Graphics g, VirtualBitmap img, int x, int y, Rectangle src)
		{
			g.DrawImage(img.Bitmap, new Rectangle(x, y, src.Width, src.Height), src, GraphicsUnit.Pixel);
		}

		public static void DrawImageEx(Graphics g, VirtualBitmap img, Rectangle dst, Rectangle src)
		{
			DrawImageEx(g, img.Bitmap, dst, src);
		}

		public static void DrawImageEx(VirtualBitmap dst, Image img, Rectangle dstRect, Rectangle src, ImageAttributes attr)
		{
			using (Graphics g = Graphics.FromImage(dst.Bitmap))
				DrawImageEx(g, img, dstRect, src, attr);
		}

		/// <summary>
		/// Draws the image over dst, keeping its borders and stretching the repeat block (a band of
		/// repeatBlockSize centred on repeatBlockCenter) to fill what is left. Only clip is painted.
		/// </summary>
		public static void DrawImage(Graphics g, Image img, Rectangle dst, Rectangle clip, Size repeatBlockSize, Point repeatBlockCenter, ImageAttributes attr)
		{
			int[] sx = Cuts(img.Width, repeatBlockCenter.X, repeatBlockSize.Width);
			int[] sy = Cuts(img.Height, repeatBlockCenter.Y, repeatBlockSize.Height);
			int[] dx = { dst.X, dst.X + sx[1], dst.Right - (img.Width - sx[2]), dst.Right };
			int[] dy = { dst.Y, dst.Y + sy[1], dst.Bottom - (img.Height - sy[2]), dst.Bottom };
			System.Drawing.Region old = g.Clip;
			g.SetClip(clip, System.Drawing.Drawing2D.CombineMode.Intersect);
			for (int i = 0; i < 3; i++)
				for (int j = 0; j < 3; j++)
				{
					Rectangle s = Rectangle.FromLTRB(sx[i], sy[j], sx[i + 1], sy[j + 1]);
					Rectangle d = Rectangle.FromLTRB(dx[i], dy[j], dx[i + 1], dy[j + 1]);
					if (s.Width > 0 && s.Height > 0 && d.Width > 0 && d.Height > 0)
						DrawImageEx(g, img, d, s, attr);
				}
			g.Clip = old;
		}

		// Source cut positions 0, block start, block end, size; no block stretches the whole image.
		static int[] Cuts(int size, int center, int block)
		{
			if (center < 0 || block <= 0)
				return new int[] { 0, 0, size, size };
			int a = Math.Max(0, Math.Min(size, center - block / 2));
			return new int[] { 0, a, Math.Min(size, a + block), size };
		}
	}

	/// <summary>Measuring as instance calls on a Graphics.</summary>
	public static class GraphicsExtensions
	{
		public static Size MeasureString(this Graphics g, string s, Font f, bool wrap)
		{
			return GraphicsEx.MeasureString(g, s, f, wrap);
		}

		public static Size MeasureString(this Graphics g, string s, Font f, int width, bool wrap)
		{
			return GraphicsEx.MeasureString(g, s, f, width);
		}
	}

	/// <summary>A Graphics for measuring when no control is at hand.</summary>
	public class ScreenGraphics : IDisposable
	{
		Bitmap m_bitmap = new Bitmap(1, 1);
		Graphics m_graphics;

		public ScreenGraphics()
		{
			m_graphics = System.Drawing.Graphics.FromImage(m_bitmap);
		}

		public Graphics Graphics { get { return m_graphics; } }

		public void Dispose()
		{
			m_graphics.Dispose();
			m_bitmap.Dispose();
		}
	}

	/// <summary>Loads bitmaps.</summary>
	public static class BitmapEx
	{
		/// <summary>A bitmap that no longer needs the stream.</summary>
		public static Bitmap FromStream(Stream s)
		{
			using (Bitmap b = new Bitmap(s))
				return new Bitmap(b);
		}
	}

	/// <summary>Saving images.</summary>
	public static class ImageExtensions
	{
		public static void SaveEx(this Image img, Stream s, ImageFormatEx f)
		{
			img.Save(s, ImageFormat.Png);
		}
	}
}
