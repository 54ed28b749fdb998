using System.Collections.Generic;
using System.Drawing;
using Renvaren.Drawing;
using System.ComponentModel;
using Renvaren.UIElements;
using Renvaren.UIElements.Internals;
namespace Renvaren.UIElements
{
	/// <summary>
	/// Represents user interface for indicator's Vertical(Up And Down) and horizontal scrolling (left and right).
	/// </summary>
	public class UIScrollIndicator : UIBaseScroller
	{
		/// <summary>
		/// Enum values double as slots in m_templates, so Thumb must stay 0 and the order must
		/// match the indexes used below.
		/// </summary>
		internal enum ButtonType
		{
			Thumb,
			UpButton,
			DownButton
		}

		#region Private members

		private DrawObjects m_trackerDrawObj = new DrawObjects();

		internal bool m_bLockUpdate;
		/// <summary>
		/// Three slots, one per ButtonType; only the thumb slot is filled by OnCreateButton here,
		/// the button slots stay null.
		/// </summary>
		internal TemplateList m_templates = new TemplateList(3);

		#endregion

		/// <summary>
		/// Initialization.
		/// </summary>
		public UIScrollIndicator()
			: this(System.Windows.Forms.Orientation.Horizontal)
		{
		}

		/// <summary>
		/// Initializes a new instance of the UIScrollIndicator class with the specified orientation.
		/// </summary>
		/// <param name="bOrientation">Scroller orientation.</param>
		/// <remarks>The default  UIScrollIndicator orientation is Horizontal.</remarks>
		public UIScrollIndicator(System.Windows.Forms.Orientation bOrientation)
			: base(bOrientation)
		{
			// Set before the flags so measuring starts from a 20-pixel minimum;
			// ShouldSerializeMinimalThumbSize compares against the DPI-scaled 20.
			this.m_minTrackSize = 20;
            SetFlags(ElementInternalFlags.ClipRoundedBounds, ElementInternalFlags.TransparentMouse | ElementInternalFlags.ClipRoundedBounds);
		}

		/// <summary>
		/// Dispose method.
		/// </summary>
		/// <param name="disposing"></param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Handlers are detached only while the template list is alive; indexing a disposed
				// list is avoided.
				if (!m_templates.IsDisposed)
				{
					for (int i = 0; i < this.m_templates.List.Count; ++i)
					{
						if (m_templates[i] != null)
							m_templates[i].Invalidated -= new UIInvalidateEventHandler(OnTemplateInvalidated);
					}
				}
				if (m_trackerDrawObj != null)
				{
					// Emptied before being dropped so the drawn objects it holds are released with
					// the indicator.
					m_trackerDrawObj.Empty();
					m_trackerDrawObj = null;
				}
			}

			base.Dispose(disposing);
		}

		/// <inheritdoc cref="UIScrollIndicator.ScaleElement"/>
		protected override void ScaleElement(SizeF factor, System.Windows.Forms.BoundsSpecified specified)
		{
			bool lockBak = m_bLockUpdate;
			// Scaling the templates fires their Invalidated events; the lock stops each one from
			// repainting the indicator mid-scale. The old value is restored so nested locks stay
			// correct.
			m_bLockUpdate = true;
			m_templates.Scale(factor);
			m_bLockUpdate = lockBak;
			base.ScaleElement(factor, specified);
		}

		/// <summary>
		/// Default size of element
		/// </summary>
		protected internal override Size DefaultSize
		{
			get
			{
				return new Size(200, 11);
			}
		}

		#region Scroller parts

		/// <inheritdoc cref="UIScrollIndicator.Templates"/>
		internal override Renvaren.UIElements.TemplateList Templates
		{
			get { return m_templates; }
		}

		/// <summary>
		/// Control of indicator thumb (read-only)
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UIScrollThumb Thumb
		{
			get
			{
				// The thumb is created lazily on first access, so reading Thumb can allocate and
				// register a template.
				if (m_templates[0] == null)
				{
					CreateButton(ButtonType.Thumb);
				}
				return (UIScrollThumb)m_templates[0];
			}
		}

		internal void CreateButton(ButtonType type)
		{
			UIButton button = OnCreateButton(type);
			// Stored before the null check, so a null from OnCreateButton leaves the slot null and
			// the next Thumb read tries again.
			m_templates[(int)type] = button;
			System.Diagnostics.Debug.Assert(button != null);
			if (button != null)
			{
				button.IsFocusable = false;
				// Registration and scaling happen before the Invalidated subscription, so setup
				// invalidations do not reach OnTemplateInvalidated.
				button.RegisterAsTemplate(this);
				button.ScaleIfNotScaled();
				base.SetFlags(ElementInternalFlags.LayoutUpdated, true);
                button.Invalidated += new UIInvalidateEventHandler(OnTemplateInvalidated);
			}
		}

		/// <summary>
		/// Generic OnInvalidate handler
		/// </summary>
		/// <param name="sender">sender</param>
		/// <param name="e">eventArgs</param>
		public void OnTemplateInvalidated(object sender, UIInvalidateEventArgs e)
		{
			// Ignored while m_bLockUpdate is set, so resize and scale do not trigger repaints per
			// template.
			if (!m_bLockUpdate && sender is UIButton)
			{
				// The thumb moves inside the content area, so the whole content is redrawn; other
				// templates repaint only their own bounds.
				if (sender == m_templates[0])
				{
					InvalidateContent();
				}
				else
				{
					Rectangle bounds = (sender as UIButton).Bounds;
					Invalidate(bounds);
				}
			}
		}

		/// <summary>
		/// Only the thumb has a default; overrides may supply the up and down buttons and must
		/// accept a null for unsupported types.
		/// </summary>
		internal virtual UIButton OnCreateButton(ButtonType type)
		{
			if (type == ButtonType.Thumb)
				return new UIScrollThumb(Orientation, ScrollBarThumbGripStyle.None);

			return null;
		}

		/// <inheritdoc cref="UIScrollIndicator.OnScrollPropertyChanged"/>
		protected override void OnScrollPropertyChanged(ScrollerPropery propertyName)
		{
			switch (propertyName)
			{
				case ScrollerPropery.Orientation:
					// Checked with "is" rather than through Thumb so an orientation change does
					// not create the thumb just to rotate it.
					if (m_templates[0] is UIScrollThumb)
						Thumb.SetOrientation(Orientation);
					break;
			}
			base.OnScrollPropertyChanged(propertyName);
		}


		#region Scroller properties

		/// <summary>
		/// Gets or sets the minimal size which the indicator thumb can have.
		/// </summary>
		public int MinimalThumbSize
		{
			get { return this.m_minTrackSize; }
			set
			{
				// Clamped to at least 1 so the thumb can never be measured as zero or negative in
				// length.
				if (value < 1)
					value = 1;

				if (this.m_minTrackSize != value)
				{
					this.m_minTrackSize = value;
					// Clearing the cached rectangle forces MeasureTracker to run again on the next
					// layout.
					this.m_trackerRect = Rectangle.Empty;
					InvalidateContent();
				}
			}
		}
		/// <inheritdoc cref="UIScrollIndicator.ShouldSerializeMinimalThumbSize"/>
		protected bool ShouldSerializeMinimalThumbSize()
		{
			// Serialized only when it differs from the DPI-scaled default, e.g. 40 on a 192-dpi
			// screen.
			return this.m_minTrackSize != Constants.DPIScaleX(20);
		}

		/// <summary>
		/// Gets or sets the maximal size which the indicator thumb can have. 
		/// </summary>
		[DefaultValue(0)]
		public int MaximalThumbSize
		{
			get { return this.m_maxTrackSize; }
			set
			{
				// A value below MinimalThumbSize is kept but ignored by MeasureTracker, which
				// applies the maximum only when it is at least the minimum.
				if (this.m_maxTrackSize != value)
				{
					this.m_maxTrackSize = value;
					this.m_trackerRect = Rectangle.Empty;
					InvalidateContent();
				}
			}
		}
		#endregion Scroller properties

		#endregion Scroller parts

		#region Internal methods

		/// <inheritdoc cref="UIScrollIndicator.OnResize"/>
		protected override void OnResize(Size newCtrlSize)
		{
			bool lockBak = m_bLockUpdate;
			// Layout moves the thumb, and its invalidations are suppressed because base.OnResize
			// repaints anyway.
			m_bLockUpdate = true;
			UpdateLayout();
			m_bLockUpdate = lockBak;
			base.OnResize(newCtrlSize);
		}

		/// <inheritdoc cref="UIScrollIndicator.OnLayoutUpdated"/>
		protected internal override void OnLayoutUpdated()
		{
			base.OnLayoutUpdated();
			UIButton thumb;
			if ((thumb = (UIButton)m_templates[0]) != null)
			{
				// Clears the thumb's cached layout so it is recomputed against the new tracker
				// rectangle.
				thumb.m_layout = ElementLayout.Empty;
			}
		}

		/// <inheritdoc cref="UIScrollIndicator.MeasureTracker"/>
		protected override Rectangle MeasureTracker()
		{
			Rectangle contentRect = ContentRectangle;
			int defThumbSize = 8;
			int range = this.Maximum - this.Minimum;
			int value = this.Value - this.Minimum;
			int w = contentRect.Width, h = contentRect.Height;

			// With no range the thumb fills the whole content area.
			if (range <= 0)
				return new Rectangle(0, 0, w, h);

			// A rounded thumb must be at least two radii plus 2 pixels long so its corners do not
			// overlap, e.g. radius 2 gives 6.
			if (this.Thumb.RoundedCornerRadius > 0)
				defThumbSize = 2 * this.Thumb.RoundedCornerRadius + 2;

			//calculate track size
			int size = (Orientation == System.Windows.Forms.Orientation.Horizontal) ? w : h;
			// Content not longer than the minimal thumb gives a thumb covering everything.
			if (size <= defThumbSize)
				return new Rectangle(0, 0, w, h);

			// One pixel per value: size 200 and range 50 give a 150-pixel thumb, clamped to the
			// minimum and, when set and valid, to the maximum.
			int trackSize = size - range;							// size of surface needed to see all the values
			if (trackSize < this.m_minTrackSize)
				trackSize = this.m_minTrackSize;
			else
				if ((trackSize > this.m_maxTrackSize) && (this.m_maxTrackSize >= this.m_minTrackSize))
					trackSize = this.m_maxTrackSize;

			//calculate track position
			int trackPos;
			// Values below Minimum pin the thumb to the start and shrink it proportionally, e.g.
			// 100 * (200 - 20) / 200 = 90, never below defThumbSize.
			if (value < 0)
			{	//  m_value < m_minVal
				trackPos = 0;

				if ((trackSize = trackSize * (size + value) / size) < defThumbSize)
					trackSize = defThumbSize;
			}
			else
				if (value > range)
				{	//  m_value > m_maxVal
					// Values above Maximum shrink the thumb the same way and pin it to the end.
					if ((trackSize = trackSize * (size - (value - range)) / size) < defThumbSize)
						trackSize = defThumbSize;

					trackPos = size - trackSize;
				}
				else												//  m_minVal <= m_value <= m_maxVal
					trackPos = value * (size - trackSize) / range;

			//return tracker rectangle
			if (Orientation == System.Windows.Forms.Orientation.Horizontal)
				return new Rectangle(trackPos, 0, trackSize, h);

			return new Rectangle(0, trackPos, w, trackSize);
		}
		#endregion Internal methods

		/// <inheritdoc cref="UIScrollIndicator.OnPaint"/>
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			UIScrollThumb thumb = this.Thumb;
			UIButton button = thumb;
			if (thumb != null)
			{
				// The thumb is drawn pressed only while a drag handler exists.
				button.Check = (m_mouseHandler != null);

				// An empty tracker rectangle, e.g. before the first measure, draws nothing.
				if (m_trackerRect.Width > 0 && m_trackerRect.Height > 0)
				{
					DrawFixedTemplate(e, button, m_trackerRect, rect.Location);
				}
			}
		}

		#region Mouse handling

		/// <summary>
		/// Hit-tests only along the scroll axis; the mouse point is converted to content
		/// coordinates by subtracting the element location and content offset.
		/// </summary>
		internal override bool DoMouseHandle(UIMouseEventArgs e)
		{
			Point m = e.Location;
			Point cp = Location, bp = ContentRectangle.Location;

			if (Orientation == System.Windows.Forms.Orientation.Horizontal)
			{
				int xb; 
				return (m_trackerRect.Left <= (xb = m.X - cp.X - bp.X)) && (m_trackerRect.Right >= xb);
			}
			else
			{
				int yb;
				return (m_trackerRect.Top <= (yb = m.Y - cp.Y - bp.Y)) && (m_trackerRect.Bottom >= yb);
			}
		}

		/// <inheritdoc cref="UIScrollIndicator.OnMouseDown"/>
		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			// An existing handler means a drag is in progress, so it keeps receiving the press.
			if (m_mouseHandler != null)
			{
				base.OnMouseDown(e);
			}
			else
			{
				if (Enabled)
				{
					// A new drag starts only on an enabled indicator, remembering where the thumb
					// was at press time.
					this.m_mouseHandler = new ThumbMouseHandler(this, m_trackerRect);
					base.OnMouseDown(e);
				}
			}
		}

		#region ThumbMouseHandler functionality

		internal class ThumbMouseHandler : IMouseHandler
		{
			protected UIButton m_tracker;
			protected int downPosition;

			public ThumbMouseHandler(UIScrollIndicator ctrl, Rectangle trackerSize)
				: base(ctrl, trackerSize.Size)
			{
				m_tracker = ((UIScrollIndicator)m_scroller).Thumb;
				// The start position is along the scroll axis, so mouse moves are added to this
				// offset.
				downPosition = (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical) ? trackerSize.Y : trackerSize.X;
			}

			public override void ProcessMouseDown(UIMouseEventArgs e)
			{
				m_tracker.Check = true;
				m_scroller.InvalidateContent();
			}

			public override void ProcessMouseUp(UIMouseEventArgs e)
			{
				m_tracker.Check = false;
				m_scroller.InvalidateContent();
			}

			public override void ProcessMouseMove(UIMouseEventArgs e)
			{
				int delta;
				if (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical)
				{
					Point m = e.Location;
					delta = m.Y - e.MouseDownLocation.Y;
				}
				else
				{
					Point m = e.Location;
					delta = m.X - e.MouseDownLocation.X;
				}

				// The new thumb position is the start position plus the pointer travel since the
				// press, converted back to a value.
				m_scroller.Value = CalculatePosition(downPosition + delta);
			}
		}

		#endregion

		#endregion Mouse handling

		/// <inheritdoc cref="UIScrollIndicator.SetDefaultAppearance"/>
		internal override void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
		{
			Padding = new Thickness(3);
            Themes.UIStyle styleElem;
            if ((styleElem = style.AddElementStyle("Thumb")) != null)
            {
                p = styleElem.UIBaseAppearance;
                styleElem.m_roundedCornerRadius = 2;
                // The normal thumb is a translucent black fill; pressed turns it white. Borders
                // keep a fixed width when the element scales.
                UIAppearance.SetBrush(ref p.Normal, Color.FromArgb(0x40000000), Color.FromArgb(0, 0, 0), 1);
                UIAppearance.SetBrush(ref p.Pressed, Color.White, Color.FromArgb(0, 0, 0), 1);
                p.Normal.m_brush.DoNotScaleBorders = true;
                p.Pressed.m_brush.DoNotScaleBorders = true;
            }
		}
	}
}
