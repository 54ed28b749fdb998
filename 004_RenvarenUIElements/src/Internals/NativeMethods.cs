using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;

namespace Renvaren.UIElements.Internals
{
	/// <summary>
	/// Window device contexts and the tap-and-hold gesture. Only Windows CE offers them; here no
	/// device context is handed out (callers fall back to the control's Graphics) and no
	/// tap-and-hold is recognised (the right button opens context menus).
	/// </summary>
	internal static class NativeMethods
	{
		internal static bool UnderCE
		{
			get { return Environment.OSVersion.Platform == PlatformID.WinCE; }
		}

		internal static IntPtr GetDC(IntPtr hwnd)
		{
			return IntPtr.Zero;
		}

		internal static int ReleaseDC(IntPtr hwnd, IntPtr hdc)
		{
			return 0;
		}

		internal static bool SetViewportOrgEx(IntPtr hdc, int x, int y, IntPtr prev)
		{
			return false;
		}

		internal static bool RecognizeGesture(IntPtr hwnd, int x, int y)
		{
			return false;
		}
	}

	/// <summary>Shifts the pixels of a back buffer when a view scrolls.</summary>
	internal static class ScrollDCApi
	{
		static readonly ConditionalWeakTable<Graphics, Bitmap> s_buffers = new ConditionalWeakTable<Graphics, Bitmap>();

		/// <summary>Lets ScrollDC shift the pixels that g draws into bitmap.</summary>
		internal static void Register(Graphics g, Bitmap bitmap)
		{
			s_buffers.Remove(g);
			s_buffers.Add(g, bitmap);
		}

		/// <summary>
		/// Moves the pixels of scroll by (dx, dy) inside clip and gives the strip that was uncovered
		/// in dirty. False, with dirty the whole clip, when g is not a registered back buffer or the
		/// shift moves everything out.
		/// </summary>
		internal static bool ScrollDC(Graphics g, int dx, int dy, Rectangle scroll, Rectangle clip, out Rectangle dirty)
		{
			dirty = clip;
			Bitmap bmp;
			if (!s_buffers.TryGetValue(g, out bmp))
				return false;
			Rectangle area = Rectangle.Intersect(Rectangle.Intersect(scroll, clip), new Rectangle(Point.Empty, bmp.Size));
			Rectangle src = area;
			src.Offset(-dx, -dy);
			src.Intersect(area);
			if (src.Width <= 0 || src.Height <= 0 || (dx != 0 && dy != 0))
				return false;
			using (Bitmap copy = bmp.Clone(src, PixelFormat.Format32bppArgb))
			using (Graphics bg = Graphics.FromImage(bmp))
			{
				bg.CompositingMode = System.Drawing.Drawing2D.CompositingMode.SourceCopy;
				bg.DrawImageUnscaled(copy, src.X + dx, src.Y + dy);
			}
			if (dy < 0)
				dirty = new Rectangle(area.X, area.Bottom + dy, area.Width, -dy);
			else if (dy > 0)
				dirty = new Rectangle(area.X, area.Y, area.Width, dy);
			else if (dx < 0)
				dirty = new Rectangle(area.Right + dx, area.Y, -dx, area.Height);
			else
				dirty = new Rectangle(area.X, area.Y, dx, area.Height);
			return true;
		}
	}
}
