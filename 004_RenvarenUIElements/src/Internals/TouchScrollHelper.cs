using System;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.UIElements.Internals
{
	/// <summary>
	/// Touch scrolling of one view: the content follows the finger, and after a quick release it
	/// glides on, slowed by the view's friction, until it stops or reaches an end.
	/// </summary>
	internal class TouchScrollHelper : IDisposable
	{
		static int s_active;

		UIScrollView m_view;
		ScrollDirection m_direction;
		GestureDirection m_gesture;
		float m_deceleration;
		Point m_startPosition;
		Point m_startMouse;
		Point m_lastMouse;
		int m_lastTime;
		PointF m_velocity;
		PointF m_glidePosition;
		Timer m_timer;
		bool m_scrolling;

		public event EventHandler ScrollFinished;

		public TouchScrollHelper(UIScrollView view, ScrollDirection dir, int friction)
		{
			m_view = view;
			m_direction = dir;
			m_deceleration = friction * 0.0002f;
		}

		/// <summary>No view anywhere is being scrolled by touch.</summary>
		internal static bool NoActiveScrollers
		{
			get { return s_active == 0; }
		}

		public bool IsScrolling { get { return m_scrolling; } }
		public bool IsScrollingHorizontally { get { return m_scrolling && Moves(GestureDirection.HorizontalTouch); } }
		public bool IsScrollingVertically { get { return m_scrolling && Moves(GestureDirection.VerticalTouch); } }

		bool Moves(GestureDirection g)
		{
			ScrollDirection d = g == GestureDirection.HorizontalTouch ? ScrollDirection.Horizontal : ScrollDirection.Vertical;
			if ((m_direction & d) == 0)
				return false;
			// A view that scrolls one axis at a time follows only the axis of the gesture.
			return m_direction != ScrollDirection.BothSingle || m_gesture == g;
		}

		static Point Mouse(UIMouseEventArgs e)
		{
			return e.Convert(e.Location, CoordinateSystem.Container);
		}

		public void OnGestureStarted(UIMouseEventArgs e, GestureDirection g)
		{
			m_gesture = g;
			m_startPosition = m_view.ScrollPosition;
			// The content follows the finger from where it was pressed.
			m_startMouse = e.Convert(e.MouseDownLocation, CoordinateSystem.Container);
			m_lastMouse = Mouse(e);
			m_lastTime = Environment.TickCount;
			m_velocity = PointF.Empty;
			SetScrolling(true);
			m_view.SetScrollPosition(m_startPosition, ScrollType.Start);
		}

		/// <summary>A new drag while the content still glides: the glide stops and the drag takes over.</summary>
		public void OnContinueScroll(UIMouseEventArgs e, GestureDirection g)
		{
			StopTimer();
			m_gesture = g;
			m_startPosition = m_view.ScrollPosition;
			m_startMouse = m_lastMouse = Mouse(e);
			m_lastTime = Environment.TickCount;
			m_velocity = PointF.Empty;
			SetScrolling(true);
		}

		public void OnMouseMove(UIMouseEventArgs e)
		{
			if (!m_scrolling || m_timer != null)
				return;
			Point p = Mouse(e);
			int now = Environment.TickCount;
			int dt = Math.Max(1, now - m_lastTime);
			m_velocity = new PointF((m_lastMouse.X - p.X) / (float)dt, (m_lastMouse.Y - p.Y) / (float)dt);
			m_lastMouse = p;
			m_lastTime = now;
			m_view.SetScrollPosition(Target(m_startPosition.X + m_startMouse.X - p.X, m_startPosition.Y + m_startMouse.Y - p.Y), ScrollType.Scroll);
		}

		Point Target(float x, float y)
		{
			Point cur = m_view.ScrollPosition;
			return new Point(Moves(GestureDirection.HorizontalTouch) ? (int)x : cur.X, Moves(GestureDirection.VerticalTouch) ? (int)y : cur.Y);
		}

		/// <summary>A release right after moving glides on; otherwise the scroll ends here.</summary>
		public void OnMouseUp(UIMouseEventArgs e)
		{
			if (!m_scrolling)
				return;
			OnMouseMove(e);
			if (Environment.TickCount - m_lastTime > 100)
				m_velocity = PointF.Empty;
			if (!Moves(GestureDirection.HorizontalTouch))
				m_velocity.X = 0;
			if (!Moves(GestureDirection.VerticalTouch))
				m_velocity.Y = 0;
			if (Math.Abs(m_velocity.X) + Math.Abs(m_velocity.Y) < 0.1f)
			{
				Finish();
				return;
			}
			m_glidePosition = m_view.ScrollPosition;
			m_lastTime = Environment.TickCount;
			m_timer = new Timer();
			m_timer.Interval = 20;
			m_timer.Tick += new EventHandler(OnGlide);
			m_timer.Enabled = true;
		}

		void OnGlide(object sender, EventArgs e)
		{
			int now = Environment.TickCount;
			int dt = Math.Max(1, now - m_lastTime);
			m_lastTime = now;
			m_glidePosition.X += m_velocity.X * dt;
			m_glidePosition.Y += m_velocity.Y * dt;
			m_velocity.X = Slow(m_velocity.X, dt);
			m_velocity.Y = Slow(m_velocity.Y, dt);
			Point before = m_view.ScrollPosition;
			Point target = Target(m_glidePosition.X, m_glidePosition.Y);
			m_view.SetScrollPosition(target, ScrollType.Scroll);
			bool stopped = m_velocity.X == 0 && m_velocity.Y == 0;
			// Past an end of the document the glide stops; the End step brings the view back.
			if (stopped || m_view.ValidateScrollPosition(target) != target || m_view.ScrollPosition == before)
				Finish();
		}

		float Slow(float v, int dt)
		{
			float d = m_deceleration * dt;
			return Math.Abs(v) <= d ? 0 : v - Math.Sign(v) * d;
		}

		void Finish()
		{
			StopTimer();
			if (m_scrolling)
			{
				SetScrolling(false);
				m_view.SetScrollPosition(m_view.ScrollPosition, ScrollType.End);
			}
			if (ScrollFinished != null)
				ScrollFinished(this, EventArgs.Empty);
		}

		void SetScrolling(bool on)
		{
			if (on != m_scrolling)
			{
				m_scrolling = on;
				s_active += on ? 1 : -1;
			}
		}

		void StopTimer()
		{
			if (m_timer != null)
			{
				m_timer.Enabled = false;
				m_timer.Dispose();
				m_timer = null;
			}
		}

		/// <summary>Stops at once; with end set the view gets its End step.</summary>
		public void Close(bool end)
		{
			StopTimer();
			if (m_scrolling)
			{
				SetScrolling(false);
				if (end)
					m_view.SetScrollPosition(m_view.ScrollPosition, ScrollType.End);
			}
		}

		public void Dispose()
		{
			Close(false);
		}
	}

	/// <summary>Moves a view to a target scroll position over a given time.</summary>
	internal class ScrollAnimationHelper
	{
		uint m_time;
		UIScrollView m_view;
		Point m_target;

		public ScrollAnimationHelper(uint time)
		{
			m_time = time;
		}

		public void AnimateElement(UIScrollView v, Point target)
		{
			m_view = v;
			m_target = target;
		}

		/// <summary>Runs the animation to its end, repainting after each step.</summary>
		public void DoAnimation()
		{
			if (m_view == null)
				return;
			Point from = m_view.ScrollPosition;
			m_view.SetFlags(ElementInternalFlags.IsAnimating, true);
			try
			{
				m_view.SetScrollPosition(from, ScrollType.Start);
				int t0 = Environment.TickCount;
				for (int t = 0; t < m_time; t = Environment.TickCount - t0)
				{
					float k = t / (float)m_time;
					m_view.SetScrollPosition(new Point(from.X + (int)((m_target.X - from.X) * k), from.Y + (int)((m_target.Y - from.Y) * k)), ScrollType.Scroll);
					if (m_view.ElementContainer != null)
						m_view.ElementContainer.Update();
					System.Threading.Thread.Sleep(10);
				}
			}
			finally
			{
				m_view.SetFlags(ElementInternalFlags.IsAnimating, false);
				m_view.SetScrollPosition(m_target, ScrollType.End);
			}
		}
	}
}
