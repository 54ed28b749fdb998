using System.Drawing;
using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	internal class Constants
	{
		static public float X_DPIScale;
		static public float Y_DPIScale;


		static public bool IsQVGA
		{
			get
			{
				// True only at 96 dpi horizontally; the vertical dpi is not checked.
				return GraphicsEx.CurrentDpi.Width == 96;
			}
		}

		public static SizeF ScaleFactor
		{
			get
			{
				// Ratio against 96 dpi, e.g. 192 dpi gives 2.0.
				return new SizeF((float)GraphicsEx.CurrentDpi.Width / 96, (float)GraphicsEx.CurrentDpi.Height / 96);
			}
		}
		public static int DPIScaleX(int x)
		{
			// Integer math multiplies first, then truncates: 15 at 131 dpi gives 1965 / 96 = 20.
			return (x * GraphicsEx.CurrentDpi.Width) / 96;
		}
		public static int DPIScaleY(int y)
		{
			return (y * GraphicsEx.CurrentDpi.Height) / 96;
		}

		public static Size DPIScaleSize(int x, int y)
		{
			return new Size((x * GraphicsEx.CurrentDpi.Width) / 96, (y * GraphicsEx.CurrentDpi.Height) / 96);
		}
		public static Thickness DPIScaleThickness(int l, int t, int r, int b)
		{
			return new Thickness((l * GraphicsEx.CurrentDpi.Width) / 96, (t * GraphicsEx.CurrentDpi.Height) / 96, (r * GraphicsEx.CurrentDpi.Width) / 96, (b * GraphicsEx.CurrentDpi.Height) / 96);
		}

		static Constants()
		{
			// Captured once when the class is first used; a later dpi change is not reflected
			// here, unlike the methods above.
			X_DPIScale = (float)GraphicsEx.CurrentDpi.Width / 96;
			Y_DPIScale = (float)GraphicsEx.CurrentDpi.Height / 96;
		}
	}
}
