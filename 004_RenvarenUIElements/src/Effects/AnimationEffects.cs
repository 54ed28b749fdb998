/*
 * Provides two easing functions and a set of two-picture transitions. An effect is first given the
 * graphics, the animation area and the source and destination pictures through OnInit. Each
 * PrepareScene call then clamps a percentage and hands it to the subclass's Draw. Draw turns the
 * percentage into pixel offsets with Dx or Dy and places each picture through Put, which clips it
 * to the area. Push moves both pictures together, Cover slides the destination over a still
 * source, Uncover slides the source off a still destination, and the alpha blend fades the
 * destination in over the source.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using Renvaren.Drawing;

namespace Renvaren.UIElements.Effects
{
	/// <summary>y = k·x.</summary>
	internal class LinearFunc : IEffectMath
	{
		readonly float m_k;

		public LinearFunc() : this(1) { }

		/// <summary>
		/// k is an int, so this function can only have a whole-number slope; the parameterless
		/// constructor gives y = x.
		/// </summary>
		public LinearFunc(int k)
		{
			m_k = k;
		}

		public float Function(float x)
		{
			return m_k * x;
		}
	}

	/// <summary>y = x³: a start that speeds up.</summary>
	internal class CubicFunc : IEffectMath
	{
		public CubicFunc() { }

		public float Function(float x)
		{
			// Slow at first and fast near the end, for example 0.5 gives 0.125 and 0.9 gives
			// 0.729.
			return x * x * x;
		}
	}

	/// <summary>
	/// A transition drawn into the back buffer over the animation area, from the source picture
	/// (0 %) to the destination picture (100 %).
	/// </summary>
	internal abstract class BaseAnimationEffect : IAnimationEffect
	{
		protected Graphics m_graphics;
		protected Rectangle m_rect;
		protected VirtualBitmap m_src;
		protected VirtualBitmap m_dst;

		public bool OnInit(Graphics g, Rectangle rect, VirtualBitmap src, VirtualBitmap dst)
		{
			m_graphics = g;
			m_rect = rect;
			m_src = src;
			m_dst = dst;
			// The fields are stored even when this returns false, which happens for a null
			// graphics or picture or an area with no width or height.
			return g != null && src != null && dst != null && rect.Width > 0 && rect.Height > 0;
		}

		public bool PrepareScene(int perc)
		{
			// Out-of-range steps are pinned, so 150 draws the 100 % scene and -5 draws the 0 %
			// scene.
			perc = Math.Max(0, Math.Min(100, perc));
			Draw(perc);
			return true;
		}

		protected abstract void Draw(int perc);

		/// <summary>Draws the part of img that lands inside the area when its top left is at (x, y).</summary>
		protected void Put(VirtualBitmap img, int x, int y)
		{
			// Worked case: an area at (10, 20) sized 100×50 with x = -30 gives the shifted
			// rectangle (-20, 20, 100, 50), which clips to (10, 20, 70, 50).
			Rectangle dst = Rectangle.Intersect(new Rectangle(m_rect.X + x, m_rect.Y + y, m_rect.Width, m_rect.Height), m_rect);
			if (dst.Width <= 0 || dst.Height <= 0)
				return;
			// The source rectangle is measured from the picture's own (0, 0). In the case above
			// its X is 10 - 10 + 30 = 30, so picture columns 30 to 99 land at the area's left
			// edge.
			GraphicsEx.DrawImageEx(m_graphics, img, dst, new Rectangle(dst.X - m_rect.X - x, dst.Y - m_rect.Y - y, dst.Width, dst.Height));
		}

		/// <summary>
		/// Integer arithmetic with truncation: a width of 250 at 33 % gives 8250 / 100 = 82 pixels.
		/// </summary>
		protected int Dx(int perc) { return m_rect.Width * perc / 100; }
		protected int Dy(int perc) { return m_rect.Height * perc / 100; }
	}

	/// <summary>The destination fades in over the source.</summary>
	internal class AlphaBlendAnimationEffect : BaseAnimationEffect
	{
		public AlphaBlendAnimationEffect() { }

		protected override void Draw(int perc)
		{
			Put(m_src, 0, 0);
			using (ImageAttributes a = new ImageAttributes())
			{
				ColorMatrix m = new ColorMatrix();
				// Matrix33 scales the alpha channel, so at 40 % the destination is drawn at 0.4
				// opacity over the source that Put has just drawn.
				m.Matrix33 = perc / 100f;
				a.SetColorMatrix(m);
				m_graphics.DrawImage(m_dst.Bitmap, m_rect, 0, 0, m_rect.Width, m_rect.Height, GraphicsUnit.Pixel, a);
			}
		}
	}

	/// <summary>The destination pushes the source out to the left.</summary>
	internal class PushLeftAnimationEffect : BaseAnimationEffect
	{
		public PushLeftAnimationEffect() { }
		/// <summary>
		/// With width 100 at 25 %, the source sits at -25 and the destination at 75, so together
		/// they fill the area; at 100 % the source is fully out.
		/// </summary>
		protected override void Draw(int p) { Put(m_src, -Dx(p), 0); Put(m_dst, m_rect.Width - Dx(p), 0); }
	}

	internal class PushRightAnimationEffect : BaseAnimationEffect
	{
		public PushRightAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, Dx(p), 0); Put(m_dst, Dx(p) - m_rect.Width, 0); }
	}

	internal class PushUpAnimationEffect : BaseAnimationEffect
	{
		public PushUpAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, 0, -Dy(p)); Put(m_dst, 0, m_rect.Height - Dy(p)); }
	}

	internal class PushDownAnimationEffect : BaseAnimationEffect
	{
		public PushDownAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, 0, Dy(p)); Put(m_dst, 0, Dy(p) - m_rect.Height); }
	}

	/// <summary>The destination slides in from the right over the still source.</summary>
	internal class CoverLeftAnimationEffect : BaseAnimationEffect
	{
		public CoverLeftAnimationEffect() { }
		/// <summary>
		/// The source is drawn first and stays at 0, so the destination, drawn second, lands on top
		/// of it.
		/// </summary>
		protected override void Draw(int p) { Put(m_src, 0, 0); Put(m_dst, m_rect.Width - Dx(p), 0); }
	}

	internal class CoverRightAnimationEffect : BaseAnimationEffect
	{
		public CoverRightAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, 0, 0); Put(m_dst, Dx(p) - m_rect.Width, 0); }
	}

	internal class CoverUpAnimationEffect : BaseAnimationEffect
	{
		public CoverUpAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, 0, 0); Put(m_dst, 0, m_rect.Height - Dy(p)); }
	}

	internal class CoverDownAnimationEffect : BaseAnimationEffect
	{
		public CoverDownAnimationEffect() { }
		protected override void Draw(int p) { Put(m_src, 0, 0); Put(m_dst, 0, Dy(p) - m_rect.Height); }
	}

	/// <summary>The source slides out to the left, uncovering the still destination.</summary>
	internal class UncoverLeftAnimationEffect : BaseAnimationEffect
	{
		public UncoverLeftAnimationEffect() { }
		/// <summary>
		/// The order is reversed from Cover: the still destination is drawn first and the moving
		/// source is painted over it.
		/// </summary>
		protected override void Draw(int p) { Put(m_dst, 0, 0); Put(m_src, -Dx(p), 0); }
	}

	internal class UncoverRightAnimationEffect : BaseAnimationEffect
	{
		public UncoverRightAnimationEffect() { }
		protected override void Draw(int p) { Put(m_dst, 0, 0); Put(m_src, Dx(p), 0); }
	}

	internal class UncoverUpAnimationEffect : BaseAnimationEffect
	{
		public UncoverUpAnimationEffect() { }
		protected override void Draw(int p) { Put(m_dst, 0, 0); Put(m_src, 0, -Dy(p)); }
	}

	internal class UncoverDownAnimationEffect : BaseAnimationEffect
	{
		public UncoverDownAnimationEffect() { }
		protected override void Draw(int p) { Put(m_dst, 0, 0); Put(m_src, 0, Dy(p)); }
	}
}
