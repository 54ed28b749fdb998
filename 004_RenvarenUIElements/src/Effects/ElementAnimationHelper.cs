/*
 * Plays a transition on one UI element: it captures bitmaps of the element's on-screen area before
 * and after a change, then an animation effect builds frames between them. The area is fixed at
 * construction and clipped to the container control and the primary screen. A caller captures a
 * source scene and a destination scene, and both must exist before DoAnimation will draw anything.
 * DoAnimation renders each frame into a shared back buffer and copies it to the control's window.
 * Whichever capture ran last sets the flag that decides whether DoAnimation first redraws the
 * source into the back buffer.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Globalization;
using Renvaren.Drawing;
using GraphicsEx = Renvaren.Drawing.GraphicsEx;
using Renvaren.UIElements.Controls;

namespace Renvaren.UIElements.Effects
{
	internal class ElementAnimationHelper : IDisposable
	{
		VirtualBackBuffer m_backBuffer;
		UIElementControl m_ctrl;
		VirtualBitmap m_src;
		VirtualBitmap m_dst;
		Graphics m_bbGrp;
		UIElement m_element;
		/// <summary>
		/// Animated region in container client coordinates; it stays empty when the element or its
		/// container is null, so both capture methods then return false.
		/// </summary>
		Rectangle m_animationArea;
		/// <summary>
		/// True when the source was captured last, so the back buffer already shows the source
		/// scene and DoAnimation skips redrawing m_src.
		/// </summary>
		bool m_bSrcInBuffer;

		public ElementAnimationHelper(UIElement element)
		{
			Init(element, Rectangle.Empty);
		}

		public ElementAnimationHelper(UIElement element, Rectangle rect)
		{
			Init(element, rect);
		}

		void Init(UIElement element, Rectangle area)
		{
			m_element = element;
			if (element == null)
				return;
			m_ctrl = element.ElementContainer;
			if (m_ctrl == null)
				return;

			// An empty rectangle means the whole element; any other rectangle is read in the
			// element's content coordinates.
			if (area == Rectangle.Empty)
				m_animationArea = element.ElementToContainer();
			else
				m_animationArea = element.ContentToContainer(area);
			// First clip to the control's client area, then convert to screen coordinates, clip to
			// the primary screen and convert back, so the captures stay within that screen's
			// bounds.
			m_animationArea.Intersect(new Rectangle(0, 0, m_ctrl.Width, m_ctrl.Height));

			Rectangle rcScreen = m_ctrl.RectangleToScreen(m_animationArea);
			Rectangle rcWorking = System.Windows.Forms.Screen.PrimaryScreen.Bounds;
			rcScreen.Intersect(rcWorking);
			m_animationArea = m_ctrl.RectangleToClient(rcScreen);
		}

		/// <summary>
		/// Releases both scene bitmaps and sets them to null, so a second call does nothing.
		/// </summary>
		public virtual void Dispose()
		{
			if (m_src != null)
			{
				m_src.Dispose();
				m_src = null;
			}
			if (m_dst != null)
			{
				m_dst.Dispose();
				m_dst = null;
			}
		}

		Graphics Graphics
		{
			get
			{
				// Lazily gets the back buffer named "BackBuffer" and a Graphics on it, then caches
				// them; while there is no container or no such buffer it returns null and tries
				// again on the next call.
				if (m_bbGrp == null && m_ctrl != null)
				{
					m_backBuffer = VirtualBackBufferManager.GetBackBuffer("BackBuffer");
					if (m_backBuffer != null)
					{
						m_bbGrp = m_ctrl.GetBackBufferGraphics(m_backBuffer, Rectangle.Empty);
					}
				}
				return m_bbGrp;
			}
		}

		/// <summary>
		/// Exchanges the two scene bitmaps without copying or disposing either, so the last
		/// destination can serve as the next source.
		/// </summary>
		public void SwapBuffers()
		{
			VirtualBitmap img = m_src;
			m_src = m_dst;
			m_dst = img;
		}

		public bool SaveBufferAsDestinationScene()
		{
			Size size = m_animationArea.Size;
			if (size.Width <= 0 || size.Height <= 0)
				return false;

			// Any earlier destination is disposed before the new capture, so a capture that throws
			// while creating the bitmap leaves no destination and the method returns false.
			if (m_dst != null)
			{
				m_dst.Dispose();
				m_dst = null;
			}

			try
			{
				if ((m_dst = new VirtualBitmap(size.Width, size.Height)) != null)
				{
					Graphics g = null;
					if (m_ctrl != null)
						g = m_ctrl.UpdateBackBuffer(m_animationArea);

					// Copies the area from the graphics returned by the container's refresh, or
					// from the cached back-buffer graphics when none is returned, to the bitmap's
					// origin.
					m_dst.BlitFrom(g != null ? g : Graphics, m_animationArea, 0, 0);
				}
				m_bSrcInBuffer = false;
			}
			catch (Exception e)
			{
				Debug.WriteLine(string.Format(CultureInfo.InvariantCulture, "Cannot create animation scene: {0} ({1}:{2})", e.Message, size.Width, size.Height));
			}
			return m_dst != null;
		}

		public bool SaveBufferAsSourceScene()
		{
			Size size = m_animationArea.Size;
			if (size.Width <= 0 || size.Height <= 0)
				return false;

			if (m_src != null)
			{
				m_src.Dispose();
				m_src = null;
			}

			try
			{
				if ((m_src = new VirtualBitmap(size.Width, size.Height)) != null)
				{
					Graphics g = null;
					if (m_ctrl != null)
						g = m_ctrl.UpdateInvalidBackBuffer(m_animationArea);

					m_src.BlitFrom(g != null ? g : Graphics, m_animationArea, 0, 0);
				}
				m_bSrcInBuffer = true;
			}
			catch (Exception e)
			{
				Debug.WriteLine(string.Format(CultureInfo.InvariantCulture, "Cannot create animation scene: {0} ({1}:{2})", e.Message, size.Width, size.Height));
			}
			return m_src != null;
		}

		/// <summary>
		/// Runs the whole animation synchronously on the calling thread. It returns false without
		/// drawing when there is no back buffer, when either scene is missing, when the control is
		/// disposed or when effect.OnInit refuses.
		/// </summary>
		public bool DoAnimation(IAnimationEffect effect, int duration, IEffectMath math)
		{
			Graphics grpOut = Graphics;
			if (grpOut != null && m_src != null && m_dst != null && !m_ctrl.IsDisposed)
			{
				if (!effect.OnInit(Graphics, m_animationArea, m_src, m_dst))
					return false;

				if (math == null)
					math = new LinearFunc();

				VirtualBitmap virtBmp = m_backBuffer.GetImage(m_ctrl);
				Rectangle rcVirt = new Rectangle(0, 0, m_animationArea.Width, m_animationArea.Height);
				// Progress is math applied to elapsed time, divided by math applied to the full
				// duration, so any easing function maps the end of the duration to 100 percent.
				float fMyDuration = math.Function(duration);

				m_element.SetFlags(ElementInternalFlags.IsAnimating, true);

				int t0 = Environment.TickCount;
				using (Graphics gWindow = m_ctrl.CreateGraphics())
				{
					// A destination captured last means the back buffer shows the new state, so
					// the source scene is drawn back in before the first frame.
					if (!m_bSrcInBuffer)
						GraphicsEx.DrawImageEx(grpOut, m_src, m_animationArea, rcVirt);

					int nPercent = 1;
					// Starting at 1 and stopping once progress reaches 98 avoids drawing frames at
					// the exact ends; the final scene is drawn after the loop. The loop also stops
					// if the control is disposed mid-animation.
					while (nPercent < 98 && !m_ctrl.IsDisposed)
					{
						if (nPercent < 0)
							nPercent = 0;
						bool bDraw = effect.PrepareScene(nPercent);
						if (bDraw)
							GraphicsEx.DrawImageEx(gWindow, virtBmp, m_animationArea.X, m_animationArea.Y, m_animationArea);

						int t = Environment.TickCount - t0;
						if (t > 0)
						{
							float fTime = math.Function(t);
							// Example with a function that returns its input: duration 300 and 150
							// ms elapsed give 150*100/300 = 50 percent. A zero elapsed time keeps
							// the previous value.
							nPercent = (int)(fTime * 100 / fMyDuration);
						}
					}
					// Draws the destination into the back buffer and shows it in the window, so
					// the element ends on the new scene at full progress.
					GraphicsEx.DrawImageEx(grpOut, m_dst, m_animationArea.X, m_animationArea.Y);
					GraphicsEx.DrawImageEx(gWindow, virtBmp, m_animationArea.X, m_animationArea.Y, m_animationArea);
				}

				m_element.SetFlags(ElementInternalFlags.IsAnimating, false);
				return true;
			}
			return false;
		}

	}

}
