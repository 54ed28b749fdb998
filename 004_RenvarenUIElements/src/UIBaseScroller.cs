using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Internals;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Base of the scroll indicators and bars that a scroll view shows along an edge: a value in
	/// a range, a tracker rectangle that shows it, and dragging that moves the value.
	/// </summary>
	public class UIBaseScroller : UIControl
	{
		internal int m_minimum;
		internal int m_maximum = 100;
		int m_value;
		Orientation m_orientation;
		/// <summary>Where the tracker is drawn in the content area; empty means it must be measured again.</summary>
		internal Rectangle m_trackerRect;
		internal int m_minTrackSize;
		internal int m_maxTrackSize;
		/// <summary>The drag in progress, if any.</summary>
		internal IMouseHandler m_mouseHandler;
		UIScrollPositionChangedEventHandler m_positionChanged;

		public UIBaseScroller(Orientation orientation)
		{
			m_orientation = orientation;
		}

		public event UIScrollPositionChangedEventHandler ScrollPositionChanged
		{
			add { m_positionChanged += value; }
			remove { m_positionChanged -= value; }
		}

		public Orientation Orientation
		{
			get { return m_orientation; }
			set
			{
				if (m_orientation != value)
				{
					m_orientation = value;
					OnScrollPropertyChanged(ScrollerPropery.Orientation);
				}
			}
		}

		public int Minimum
		{
			get { return m_minimum; }
			set { if (m_minimum != value) { m_minimum = value; Remeasure(); } }
		}

		public int Maximum
		{
			get { return m_maximum; }
			set { if (m_maximum != value) { m_maximum = value; Remeasure(); } }
		}

		/// <summary>The position, kept in the range; a change made here moves the view that owns the scroller.</summary>
		public int Value
		{
			get { return m_value; }
			set
			{
				value = Math.Max(m_minimum, Math.Min(m_maximum, value));
				if (m_value != value)
				{
					SetScrollPos(value);
					if (m_positionChanged != null)
						m_positionChanged(this, new UIScrollPositionChangedEvent(ScrollType.ThumbTrack, m_orientation, value));
				}
			}
		}

		/// <summary>Thickness of the scroller across its orientation.</summary>
		public int ScrollSize
		{
			get { return m_orientation == Orientation.Vertical ? m_layout.Width : m_layout.Height; }
			set
			{
				if (m_orientation == Orientation.Vertical)
					Layout = new ElementLayout(HAlignment.Right, VAlignment.Stretch, Thickness.Empty, new Size(value, 0));
				else
					Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Bottom, Thickness.Empty, new Size(0, value));
			}
		}

		/// <summary>Shows the position the owning view has scrolled to, without raising an event.</summary>
		internal void SetScrollPos(int pos)
		{
			if (m_value != pos)
			{
				m_value = pos;
				Remeasure();
			}
		}

		void Remeasure()
		{
			m_trackerRect = Rectangle.Empty;
			Invalidate();
		}

		/// <summary>Puts the scroller along one edge of view.</summary>
		internal void AttachScroller(UIScrollView view, Orientation o, int size)
		{
			m_orientation = o;
			ScrollSize = size > 0 ? size : DefaultSize.Height;
			RegisterAsTemplate(view);
			SetFlags(ElementInternalFlags.CanInvalidateTemplate, true);
			OnScrollPropertyChanged(ScrollerPropery.Orientation);
		}

		protected virtual void OnScrollPropertyChanged(ScrollerPropery p)
		{
			Remeasure();
		}

		/// <summary>The tracker rectangle for the current value, in content coordinates.</summary>
		protected virtual Rectangle MeasureTracker()
		{
			return ContentRectangle;
		}

		internal override void DrawElement(UIPaintEventArgs e, Point pos)
		{
			if (m_trackerRect.IsEmpty)
				m_trackerRect = MeasureTracker();
			base.DrawElement(e, pos);
		}

		protected override void OnResize(Size newCtrlSize)
		{
			m_trackerRect = Rectangle.Empty;
			base.OnResize(newCtrlSize);
		}

		/// <summary>Whether a press at e belongs to the scroller rather than to the view's content.</summary>
		internal virtual bool DoMouseHandle(UIMouseEventArgs e)
		{
			return false;
		}

		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			if (m_mouseHandler != null)
			{
				Capture = true;
				m_mouseHandler.ProcessMouseDown(e);
			}
			base.OnMouseDown(e);
		}

		protected internal override void OnMouseMove(UIMouseEventArgs e)
		{
			if (m_mouseHandler != null)
				m_mouseHandler.ProcessMouseMove(e);
			base.OnMouseMove(e);
		}

		protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			IMouseHandler h = m_mouseHandler;
			m_mouseHandler = null;
			Capture = false;
			if (h != null)
			{
				h.ProcessMouseUp(e);
				if (m_positionChanged != null)
					m_positionChanged(this, new UIScrollPositionChangedEvent(ScrollType.End, m_orientation, m_value));
			}
			base.OnMouseUp(e);
		}

		/// <summary>A drag on a scroller part: it turns pointer positions into scroller values.</summary>
		internal abstract class IMouseHandler
		{
			protected UIBaseScroller m_scroller;
			Size m_trackerSize;

			public IMouseHandler(UIBaseScroller scroller, Size trackerSize)
			{
				m_scroller = scroller;
				m_trackerSize = trackerSize;
			}

			/// <summary>The value at which the tracker starts at pos along the scroll axis.</summary>
			protected int CalculatePosition(int pos)
			{
				Size content = m_scroller.ContentSize;
				bool vertical = m_scroller.Orientation == Orientation.Vertical;
				int free = (vertical ? content.Height - m_trackerSize.Height : content.Width - m_trackerSize.Width);
				int range = m_scroller.Maximum - m_scroller.Minimum;
				if (free <= 0 || range <= 0)
					return m_scroller.Minimum;
				pos = Math.Max(0, Math.Min(free, pos));
				return m_scroller.Minimum + (int)((long)pos * range / free);
			}

			public virtual void ProcessMouseDown(UIMouseEventArgs e) { }
			public virtual void ProcessMouseMove(UIMouseEventArgs e) { }
			public virtual void ProcessMouseUp(UIMouseEventArgs e) { }
		}
	}

	/// <summary>A button that shows an arrow (scroll bar arrows).</summary>
	public class UISpinButton : UIButton
	{
		AdornmentType m_adornment;
		AdornmentType m_defaultAdornment;
		short m_arrow;

		public UISpinButton()
		{
		}

		public AdornmentType AdornmentType
		{
			get { return m_adornment; }
			set { if (m_adornment != value) { m_adornment = value; Invalidate(); } }
		}

		/// <summary>The arrow the owner chose; AdornmentType is written to XML only when it differs.</summary>
		public AdornmentType DefaultAdornmentType
		{
			get { return m_defaultAdornment; }
			set { m_defaultAdornment = value; }
		}

		protected virtual bool ShouldSerializeAdornmentType()
		{
			return m_adornment != m_defaultAdornment;
		}

		protected override void Dispose(bool disposing)
		{
			RoundCornerCache.DelRef(ref m_arrow);
			base.Dispose(disposing);
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			base.OnPaint(e, rect);
			if (m_adornment == AdornmentType.None)
				return;
			int w = Math.Min(rect.Width, rect.Height) / 2;
			if (w <= 0)
				return;
			CacheItemType t = m_adornment == AdornmentType.UpArrow ? CacheItemType.TriangleUp
				: m_adornment == AdornmentType.DownArrow ? CacheItemType.TriangleDown
				: m_adornment == AdornmentType.LeftArrow ? CacheItemType.TriangleLeft : CacheItemType.TriangleRight;
			Color c = DrawForeColor;
			if (!RoundCornerCache.IsValidTriangle(m_arrow, w, c, t))
			{
				RoundCornerCache.DelRef(ref m_arrow);
				m_arrow = RoundCornerCache.TriangleAddRef(w, c, t);
			}
			BitmapItem arrow = RoundCornerCache.Get(m_arrow) as BitmapItem;
			if (arrow != null)
				e.Graphics.DrawImageUnscaled(arrow.Bitmap, rect.X + (rect.Width - w) / 2, rect.Y + (rect.Height - w) / 2);
		}
	}
}
