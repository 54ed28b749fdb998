using System;
using System.Drawing;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.ComponentModel;
using Renvaren.UIElements.Themes;
using Renvaren.Drawing;
using Renvaren.UIElements.Internals;
using Renvaren.UIElements.Controls;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Represents a Windows scroll view box control.
	/// </summary>
	public class UIScrollView : UIControl
	{
		/// <summary>
		/// Initialized instance of rolled panel with specified style and name
		/// </summary>
		/// <param name="style">The style of rolled panel. IF not set, default style is applied</param>
		/// <param name="name">The name of the rolled panel</param>
		internal UIScrollView(UIStyle style, string name) : base(style, name)
		{
			// Starting X at -1 makes the last drawn position differ from any non-negative scroll
			// position, so Moved() and OnTouchScroll see a pending change until DrawElement
			// records the first real position.
			m_lastDrawPosition.X = -1;
		}

		/// <summary>
        /// Returns default flags
		/// </summary>
        internal override ElementInternalFlags DefaultFlags()
        {
            return ElementInternalFlags.IsFocusable | ElementInternalFlags.ClipContent | ElementInternalFlags.IsTabStop;
        }

		/// <summary>
		/// Initializes a new instance of the <see cref="UIScrollView"/> class.
		/// </summary>
		public UIScrollView() : this(null, null) {}


		/// <summary>
		/// Initializes a new instance of the <see cref="UIScrollView"/> class.
		/// </summary>
		public UIScrollView(UIScrollView src)
		{
			m_lastDrawPosition.X = -1;
			// Copy brings over base element state first; the scroll fields below are copied only
			// when a source exists, so passing null gives a view with default scroll settings.
			Copy(src);
			if (src != null)
			{
				m_touchScrollSensitivity = src.m_touchScrollSensitivity;
				m_allowedScrollDirection = src.m_allowedScrollDirection;
				m_touchScrollDirection = src.m_touchScrollDirection;
				m_scrollPosition = src.m_scrollPosition;
				m_touchScrollFriction = src.m_touchScrollFriction;
				m_scrollViewFlags = src.m_scrollViewFlags;
				m_viewOrigin = src.m_viewOrigin;
				m_snapMode = src.m_snapMode;
				m_gridSize = src.m_gridSize;
				m_documentSize = src.m_documentSize;
				m_docMinSize = src.m_docMinSize;
				// The copy shares no scroller instances with the source, so HasScrollers is
				// cleared to keep DrawScrollers and RestoreBackground from acting on scrollers the
				// new view does not have.
				m_scrollViewFlags &= ~ScrollViewFlags.HasScrollers;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if (disposing)
            {
                if (m_autoScrolling != null)
                {
                    // The handler is detached before the helper is disposed, so a finishing fling
                    // cannot call back into StopScroll on a view that is being torn down.
                    m_autoScrolling.ScrollFinished -= new EventHandler(OnScrollFinished);
                    m_autoScrolling.Dispose();
                    m_autoScrolling = null;
                    m_scrollHelper = null;
                    base.SetFlags(ElementInternalFlags.IsScrolling, false);
                }

                // Releases the helper's rounded clip region and clears IsScrolling again, covering
                // the case where no touch helper existed.
                CloseScrollHelper();

                if (m_horizontalScroller != null)
                {
                    m_horizontalScroller.ScrollPositionChanged -= new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
                    m_horizontalScroller.Dispose();
                }
                if (m_verticalScroller != null)
                {
                    m_verticalScroller.ScrollPositionChanged -= new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
                    m_verticalScroller.Dispose();
                }
                if (m_autoHideTimer != null)
                {
                    m_autoHideTimer.Dispose();
                }
			}
			// These references are dropped on both the disposing and the finalizer path, before
			// the base class finishes its own cleanup.
			m_scrollEvent = null;
			m_autoScrolling = null;
			m_horizontalScroller = null;
			m_verticalScroller = null;
			m_autoHideTimer = null;
			base.Dispose( disposing );
		}

        internal override void Scale(SizeF includedFactor, SizeF excludedFactor)
        {
            // Scrollers are scaled with the same included and excluded factors as the view, so
            // their thickness follows the view's scaling.
            base.Scale(includedFactor, excludedFactor);
            if (m_verticalScroller != null)
            {
                m_verticalScroller.Scale(includedFactor, excludedFactor);
            }
            if (m_horizontalScroller != null)
            {
                m_horizontalScroller.Scale(includedFactor, excludedFactor);
            }
        }

		/// <summary>
		/// This method determines vertical space (height) that this element will take
		/// </summary>
        /// <param name="gx">Graphics used</param>
		/// <param name="availableSize">Area which is available for painting of element</param>
		/// <returns>Vertical space that element will take on rolled panel</returns>
		protected internal override Size Measure(System.Drawing.Graphics gx, System.Drawing.Size availableSize)
		{
            // The desired size is the document size as corrected by the base class; the available
            // size is ignored, so a 300x1200 document asks for 300x1200 however much space is
            // offered.
            return CorrectMeasure(m_documentSize);
		}

		/// <summary>
		/// Scales the element by the specified factor.
		/// </summary>
		/// <param name="factor">Scale factor</param>
		/// <param name="specified">Bounds specified in bit format (own values)</param>
		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{
			// Sensitivity follows the width factor only and is truncated: 10 scaled by 1.5 becomes
			// 15.
			m_touchScrollSensitivity = (int)(m_touchScrollSensitivity * factor.Width);
			// Going through the DocumentMinSize setter means a larger minimum can also grow the
			// document, e.g. a 100x200 minimum with factors 1.5 and 2 becomes 150x400.
			DocumentMinSize = new Size((int)(m_docMinSize.Width * factor.Width), (int)(m_docMinSize.Height * factor.Height));
			base.ScaleElement(factor, specified);
		}

		/// <summary>
		/// Gets or sets the bounce mode.
		/// </summary>
		public BounceMode BounceMode
		{
			get { return m_bounceMode; }
			set { m_bounceMode = value; }
		}

		/// <summary>
		/// Determines whether <see cref="BounceMode"/> is serialized.
		/// </summary>
		protected virtual bool ShouldSerializeBounceMode()
		{
            // BothSides is the default, so designer serialization writes the value only when it
            // differs.
            return m_bounceMode != BounceMode.BothSides;
		}

		/// <summary>
		/// Resets the <see cref="BounceMode"/> value back to default: <see cref="BounceMode.BothSides"/>;
		/// </summary>
		public virtual void ResetBounceMode()
		{
            BounceMode = BounceMode.BothSides;
		}

		/// <summary>
		/// Gets or sets the scroll bars mode.
		/// </summary>
		public ScrollBarsMode ScrollBarsMode
		{
			get { return m_scrollBarsMode; }
			set
			{
				if (m_scrollBarsMode != value)
				{
					m_scrollBarsMode = value;
                    // ContentRectangle depends on the bars mode, because OutOfContent and
                    // Everytime subtract scroller sizes, so bounds are flagged for recalculation
                    // before the layout pass runs.
                    SetFlags(ElementInternalFlags.RecalculateBounds, true);
					DoLayoutUpdate();
				}
			}
		}

		/// <summary>
		/// Determines whether <see cref="ScrollBarsMode"/> is serialized.
		/// </summary>
		protected virtual bool ShouldSerializeScrollBarsMode()
		{
            return m_scrollBarsMode != ScrollBarsMode.Autohide;
		}

		/// <summary>
		/// Gets the value that indicates whether this instance is scrolling.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsScrolling
		{
			get { return HasFlags(ElementInternalFlags.IsScrolling); }
		}

		/// <summary>
		/// Gets the value that indicates whether this instance is animating.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		protected bool IsAnimating
		{
			get { return HasFlags(ElementInternalFlags.IsAnimating); }
		}

		/// <summary>
		/// Gets or sets the current scroll position.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Point ScrollPosition
		{
			get
			{
				return m_scrollPosition;
			}
			set
			{
				// Any running fling is stopped first so the touch helper cannot overwrite the new
				// value on its next step.
				StopScroll();
                // OnResize sets LayoutUpdated; running the layout update here makes the clamp
                // below use the current content size.
                if (HasFlags(ElementInternalFlags.LayoutUpdated))
                {
                    DoLayoutUpdate();
                }
				// ScrollType.None makes SetScrollPosition validate the value, so out-of-range
				// positions are clamped and a TouchScroll event is raised only if the position
				// actually changes.
				SetScrollPosition(value, ScrollType.None);
			}
		}

        /// <summary>
        /// Gets or sets value indicating whether control is scrollable
        /// </summary>
        [DefaultValue(true)]
        public bool EnableScroll
        {
            // Both bits are masked and compared with EnableScroll alone, so this reads false while
            // spinning even when the EnableScroll flag is still set.
            get { return ((m_scrollViewFlags & (ScrollViewFlags.EnableScroll | ScrollViewFlags.SpinningMode)) == ScrollViewFlags.EnableScroll); }
            set { SetFlags(ScrollViewFlags.EnableScroll, value); }
        }

        /// <summary>
        /// Gets value that indicates whether Touch screen scroll is enabled
        /// </summary>
        protected virtual bool CanScroll
        {
            get { return EnableScroll && IsEnabledVisible; }
        }

        /// <summary>
        /// Gets or sets wether vertical and/or horizontal incremental scroll is enabled
        /// </summary>
        protected internal ScrollDirection TouchScrollDirection
        {
            get { return m_touchScrollDirection; }
            set
            {
                // The requested direction is first narrowed to the allowed directions; the rest
                // runs only when that narrowed value differs from the current one.
                value = ValidateScrollDirection(value);
                if (m_touchScrollDirection != value)
                {
                    StopScroll();
                    m_touchScrollDirection = value;
                    // Resetting the scroll property clears the position on axes that are no longer
                    // scrollable before the indicators are refreshed.
                    OnScrollPropertyChanged();
                    UpdateScrollIndicators();
                }
            }
        }

        /// <summary>
        /// Gets or sets wether vertical and/or horizontal scroll is enabled
        /// </summary>
        public ScrollDirection AllowedScrollDirection
        {
            get { return m_allowedScrollDirection; }
            set
            {
                if (m_allowedScrollDirection != value)
                {
                    m_allowedScrollDirection = value;
                    // Reassigning the current touch direction through its setter re-masks it with
                    // the new allowed set: a touch direction of Both becomes Vertical when only
                    // Vertical is allowed. Widening the allowed set later leaves the narrowed
                    // touch direction as it is.
                    TouchScrollDirection = m_touchScrollDirection;
                }
            }
        }

        /// <summary>
        /// Determines whether <see cref="AllowedScrollDirection"/> is serialized.
        /// </summary>
        protected virtual bool ShouldSerializeAllowedScrollDirection()
        {
            return m_allowedScrollDirection != ScrollDirection.Both;
        }

        /// <summary>
        /// Resets the <see cref="AllowedScrollDirection"/> value back to default: <see cref="ScrollDirection.Both"/>;
        /// </summary>
        public virtual void ResetAllowedScrollDirection()
        {
            AllowedScrollDirection = ScrollDirection.Both;
        }

		
		/// <summary>
		/// The direction is intersected with the allowed directions; when both axis bits survive
		/// and the allowed value is BothSingle, BothSingle itself is returned so that mode is kept.
		/// </summary>
		ScrollDirection ValidateScrollDirection(ScrollDirection direction)
		{
			direction &= m_allowedScrollDirection;
			if ((direction & ScrollDirection.Both) == ScrollDirection.Both && m_allowedScrollDirection == ScrollDirection.BothSingle)
			{
				direction = ScrollDirection.BothSingle;
			}
			return direction;
		}

		/// <summary>
		/// Gets the document size in pixels, 
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Size DocumentSize
		{
			get { return m_documentSize; }
		}

		/// <summary>
		/// Gets vies origin
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Point ViewOrigin
		{
			get { return m_viewOrigin; }
		}

		/// <summary>
		/// Gets document grid size
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Size GridSize
		{
			get { return m_gridSize; }
		}

		/// <summary>
		/// Lower bound for the document size, applied by SetDocument, CorrectDocumentHeight and
		/// OnDocumentMinSizeChanged; the empty default imposes no minimum.
		/// </summary>
		Size m_docMinSize = Size.Empty;
		/// <summary>
		/// Gets or sets document minimum size
		/// </summary>
		[DefaultValue("0,0")]
		public Size DocumentMinSize
		{
			get { return m_docMinSize; }
			set
            {
                if (m_docMinSize != value)
                {
                    m_docMinSize = value;
                    // The hook is called only when the document size differs from the new minimum
                    // in some dimension; the hook itself only ever grows the document.
                    if (m_documentSize.Width != m_docMinSize.Width || m_documentSize.Height != m_docMinSize.Height)
                    {
                        OnDocumentMinSizeChanged();
                    }
                }
            }
		}


		/// <summary>
		/// Called when document minimum size changed.
		/// </summary>
		protected virtual void OnDocumentMinSizeChanged()
		{
			// Each dimension is raised to the minimum and never lowered: a 200x50 document with a
			// 100x80 minimum becomes 200x80 and is applied through SetDocument(Size) with a 1x1
			// grid.
			Size sz = m_documentSize;
			if (sz.Width < m_docMinSize.Width)
				sz.Width = m_docMinSize.Width;
			if (sz.Height < m_docMinSize.Height)
				sz.Height = m_docMinSize.Height;

			if (sz != m_documentSize)
			{
				SetDocument(sz);
			}
		}

		/// <summary>
		/// Gets or sets scroll snap mode
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ScrollSnapMode SnapMode
		{
			get
			{
				return m_snapMode;
			}
			set
			{
				if (m_snapMode != value)
				{
					// Snap mode changes how CalculateMaxScrollPos rounds the limit and which
					// scroller CreateScroller builds, so a running fling is stopped before the
					// change.
					StopScroll();
					m_snapMode = value;
					OnScrollPropertyChanged();
				}
			}
		}

		/// <summary>
		/// Gets or sets value of kinetic scroll friction
		/// </summary>
		[DefaultValue(10)]
		public int TouchScrollFriction
		{
			get { return m_touchScrollFriction; }
			set
			{
				// Zero is rejected as well as negative values, so the friction handed to a new
				// TouchScrollHelper is always at least 1.
				if (value <= 0)
				{
					throw new ArgumentException("Value must be a positive number.");
				}
				if (m_touchScrollFriction != value)
				{
					m_touchScrollFriction = value;
				}
			}
		}

		/// <summary>
		/// Gets or sets value of touch sensitivity
		/// </summary>
		[XmlIgnore]
		public int TouchScrollSensitivity
		{
			get { return m_touchScrollSensitivity; }
			set
			{
				// Unlike friction, zero is accepted here; only negative values throw.
				if (value < 0)
				{
					throw new ArgumentException("Value must be a positive number.");
				}
				m_touchScrollSensitivity = value;
			}
		}

		/// <summary>
		/// Gets or sets value indicating whether scroll panel should visualize like old notebook's panorama view
		/// </summary>
		[DefaultValue(false)]
		public bool PanoramaView
		{
			get { return (m_scrollViewFlags & ScrollViewFlags.PanoramaView) == ScrollViewFlags.PanoramaView; }
			set
			{
				// The background brush is checked before the flag changes, so a missing image
				// throws and leaves the view in its previous mode.
				UIBrush brush = null;
				if (value)
				{
					brush = UIAppearance.GetBrush(m_baseAppearance.Normal);
					if (brush == null || brush.Image == null)
						throw new System.ArgumentException("Background.Image must be defined for PanoramaView.");
				}
                if (SetFlags(ScrollViewFlags.PanoramaView, value))
                {
                    if (value)
                    {
                        // With the image layout set to None, OnPaintBackground supplies the image
                        // offset itself from the scroll position.
                        brush.ImageLayout = ImageLayout.None;
                    }
                    Invalidate();
                }
			}
		}

		/// <summary>
		/// Sets document bounds
		/// </summary>
		/// <param name="rows">specified row count</param>
		/// <param name="cols">specified col count</param>
		/// <param name="rowHeight">specified grid height</param>
		/// <param name="colWidth">specified grid witdh</param>
		/// <param name="viewOrigin">view origin</param>
		/// <returns></returns>
		protected bool SetDocument(int rows, int cols, int rowHeight, int colWidth, Point viewOrigin)
		{
			// The view origin is stored even when the document size and grid end up unchanged and
			// the call returns false.
			m_viewOrigin = viewOrigin;
			return SetDocument(rows, cols, rowHeight, colWidth);
		}

		/// <summary>
		/// Sets document bounds
		/// </summary>
		/// <param name="rows">specified row count</param>
		/// <param name="cols">specified col count</param>
		/// <returns></returns>
		protected bool SetDocument(int rows, int cols)
		{
			// Keeps the current grid cell size and changes only the row and column counts.
			return SetDocument(rows, cols, m_gridSize.Height, m_gridSize.Width);
		}

		/// <summary>
		/// Sets document bounds
		/// </summary>
		/// <param name="docSize"></param>
		/// <returns></returns>
		protected internal bool SetDocument(System.Drawing.Size docSize)
		{
			// Height is passed as the row count and width as the column count over a 1x1 pixel
			// grid, so the document takes exactly docSize (raised to the minimum) and the grid
			// becomes 1x1.
			return SetDocument(docSize.Height, docSize.Width, 1, 1);
		}

		/// <summary>
		/// When visible state changed
		/// </summary>
		/// <param name="e"></param>
		protected internal override void OnVisibleChanged(EventArgs e)
		{
			// A scroll is stopped only when the view is no longer enabled and visible while some
			// touch scroller is still active.
			if (!IsEnabledVisible && !TouchScrollHelper.NoActiveScrollers)
			{
				StopScroll();
			}
			base.OnVisibleChanged(e);
		}

		/// <summary>
		/// Hides both scrollers and marks their bounds for recalculation without disposing them;
		/// UpdateScrollIndicators later decides which become visible again.
		/// </summary>
		internal void ResetScrollers()
		{
			if (m_horizontalScroller != null)
			{
				m_horizontalScroller.Visible = false;
                m_horizontalScroller.SetFlags(ElementInternalFlags.RecalculateBounds, true);
			}
			if (m_verticalScroller != null)
			{
				m_verticalScroller.Visible = false;
                m_verticalScroller.SetFlags(ElementInternalFlags.RecalculateBounds, true);
			}
            SetFlags(ScrollViewFlags.HasScrollers, false);
            CloseScrollHelper();
		}

		/// <summary>
		/// Re-entry guard shared by SetDocument and CorrectDocumentHeight while they refresh
		/// indicators.
		/// </summary>
		bool bSetDocumentLocked = false;

		/// <summary>
		/// Changes only the document height, raised to the minimum; unlike SetDocument it neither
		/// resets scrollers nor stops scrolling nor re-clamps the scroll position. A call made
		/// while the guard is held is ignored.
		/// </summary>
		internal void CorrectDocumentHeight(int docHeight)
		{
			if (docHeight < m_docMinSize.Height)
				docHeight = m_docMinSize.Height;
			if (docHeight != m_documentSize.Height && !bSetDocumentLocked)
			{
				bSetDocumentLocked = true; // lock SetDocument, because UpdateScrollIndicators() can invoke document size to change accidentaly.
				m_documentSize.Height = docHeight;
				UpdateScrollIndicators();
				bSetDocumentLocked = false;
			}
		}

		/// <summary>
		/// Both grid sizes must be positive or an ArgumentException is thrown. Example: 10 rows of
		/// 20 and 3 columns of 50 give a 150x200 document before the minimum is applied. It returns
		/// false when size and grid are both unchanged, and true otherwise, including a re-entrant
		/// call whose values are dropped.
		/// </summary>
		internal bool SetDocument(int rows, int cols, int rowHeight, int colWidth)
		{
			if (colWidth <= 0)
			{
				throw new System.ArgumentException("Column width must be a positive number.");
			}
			if (rowHeight <= 0)
			{
				throw new System.ArgumentException("Row height must be a positive number.");
			}
			Size docSize = new Size(cols * colWidth, rows * rowHeight);
			if (docSize.Width < m_docMinSize.Width)
				docSize.Width = m_docMinSize.Width;
			if (docSize.Height < m_docMinSize.Height)
				docSize.Height = m_docMinSize.Height;
			if (docSize == m_documentSize && m_gridSize.Width == colWidth && m_gridSize.Height == rowHeight)
				return false;

			if (!bSetDocumentLocked)
			{
				bSetDocumentLocked = true; // lock SetDocument, because UpdateScrollIndicators() can invoke document size to change accidentaly.

				// Scrollers are hidden and any fling stopped before the sizes change, so neither
				// keeps working against the old document bounds.
				ResetScrollers();
				StopScroll();
				m_gridSize.Width = colWidth;
				m_gridSize.Height = rowHeight;
				m_documentSize = docSize;
				// Clears the position on disabled axes and negative values before the clamp below
				// is applied against the new size.
				OnScrollPropertyChanged();

				m_scrollPosition = ValidateScrollPosition(m_scrollPosition);
				// LockLayoutUpdate is held during the indicator refresh so it does not apply
				// pending layout or run a nested DoLayoutUpdate; the flag is cleared afterwards
				// only if this call was the one that set it.
				bool bWasUpdateLocked = ((m_scrollViewFlags & ScrollViewFlags.LockLayoutUpdate) != 0);
				m_scrollViewFlags |= ScrollViewFlags.LockLayoutUpdate;
				UpdateScrollIndicators();
				if (!bWasUpdateLocked)
					m_scrollViewFlags &= ~ScrollViewFlags.LockLayoutUpdate;
				
				bSetDocumentLocked = false;
			}

			return true;
		}

		/// <summary>
		/// Gets value indicationg whether spinning animation has been started
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool SpinningStarted
		{
			// While this flag is set, EnableScroll reads false and DrawElement dims the view.
			get { return (m_scrollViewFlags & ScrollViewFlags.SpinningMode) != 0; }
		}

		/// <summary>
		/// Start spinning animation
		/// </summary>
		public void StartSpinning()
		{
			if ((m_scrollViewFlags & ScrollViewFlags.SpinningMode) == 0)
			{
				// Setting SpinningMode also disables scrolling through the EnableScroll getter,
				// and the invalidate lets DrawElement paint the dimming.
				m_scrollViewFlags |= ScrollViewFlags.SpinningMode;
				Invalidate();
			}
		}

		/// <summary>
		/// Stop spinning animation
		/// </summary>
		public void StopSpinning()
		{
			if ((m_scrollViewFlags & ScrollViewFlags.SpinningMode) != 0)
			{
				m_scrollViewFlags &= ~ScrollViewFlags.SpinningMode;
				Invalidate();
			}
		}

		/// <summary>
		/// Gets value indicating whether a scroll panel can activly scroll in loop
		/// </summary>
		/// <returns></returns>
		internal virtual bool CanScrollInLoop()
		{
			// Loop scrolling changes ValidateScrollPosition, which then returns positions
			// unchanged, and makes AddScrollOffset wrap offsets into the document.
			return (m_scrollViewFlags & ScrollViewFlags.LoopScrollEnabled) == ScrollViewFlags.LoopScrollEnabled;
		}

		internal void EnableScrollInLoop(bool enable)
		{
			// Repaints only when the flag actually flips.
			if (SetFlags(ScrollViewFlags.LoopScrollEnabled, enable))
			{
				this.Invalidate();
			}
		}

		/// <summary>
		/// Wraps the position into the document on each scrollable axis and zeroes axes that cannot
		/// scroll. Example with height 500: Y of -30 gets one document length added and becomes
		/// 470, and Y of 1230 becomes 230 by modulo. The modulo is skipped for a zero-sized
		/// document.
		/// </summary>
		internal void ValidateLoopScroll()
		{
			if (CanScrollInLoop())
			{
                if ((TouchScrollDirection & ScrollDirection.Vertical) != ScrollDirection.Vertical)
                {
                    m_scrollPosition.Y = 0;
                }
                else if (m_scrollPosition.Y < 0)
                {
                    m_scrollPosition.Y += m_documentSize.Height;
                }
                else if (m_scrollPosition.Y >= m_documentSize.Height && m_documentSize.Height > 0)
                {
                    m_scrollPosition.Y = m_scrollPosition.Y % m_documentSize.Height;
                }
                if ((TouchScrollDirection & ScrollDirection.Horizontal) != ScrollDirection.Horizontal)
                {
                    m_scrollPosition.X = 0;
                }
                else if (m_scrollPosition.X < 0)
                {
                    m_scrollPosition.X += m_documentSize.Width;
                }
                else if (m_scrollPosition.X >= m_documentSize.Width && m_documentSize.Width > 0)
                {
                    m_scrollPosition.X = m_scrollPosition.X % m_documentSize.Width;
                }
			}
		}

        /// <summary>
        /// Returns the largest allowed position on one axis: the document length minus the visible
        /// length (content minus view origin), never below zero, and rounded up to whole grid cells
        /// in SnapToGrid mode. Example: height 1000, content 300, origin 0 gives 700, or 704 with a
        /// 64-pixel grid since (700+63)/64 is 11. As a side effect, a visible scroller gets its
        /// Maximum set, so UpdateScrollIndicators calls this after showing a scroller.
        /// </summary>
        internal int CalculateMaxScrollPos(Orientation orientation)
        {
            int maxSize;
            if (orientation == Orientation.Vertical)
            {
                maxSize = m_documentSize.Height;
                if (maxSize > 0)
                {
                    Rectangle r = ContentRectangle;
                    int muserSize = r.Height - m_viewOrigin.Y;
                    maxSize = maxSize > muserSize ? maxSize - muserSize : 0;
                    if (m_snapMode == ScrollSnapMode.SnapToGrid)
                    {
                        int rowHeight = m_gridSize.Height;
                        maxSize = (maxSize + rowHeight - 1) / rowHeight;
                        maxSize *= rowHeight;
                    }
                    if (m_verticalScroller != null && m_verticalScroller.Visible)
                    {
                        int max = maxSize;
                        if (m_verticalScroller is UIPageIndicator)
                        {
                            // Page indicators count pages instead of pixels, rounded to the
                            // nearest page: a 1000-pixel document with 300-pixel pages gives
                            // (1000+150)/300 = 3.
                            int pageSize = ContentSize.Height;
                            if (pageSize > 0)
                            {
                                max = (m_documentSize.Height + pageSize / 2) / pageSize;
                            }
                        }
                        m_verticalScroller.Maximum = max;
                    }
                }
                return maxSize;
            }
            else
            {
                maxSize = m_documentSize.Width;
                if (maxSize > 0)
                {
                    int userSize = ContentRectangle.Size.Width - m_viewOrigin.X;
                    maxSize = maxSize > userSize ? maxSize - userSize : 0;
                    if (m_snapMode == ScrollSnapMode.SnapToGrid)
                    {
                        int colWidth = m_gridSize.Width;
                        maxSize = (maxSize + colWidth - 1) / colWidth;
                        maxSize *= colWidth;
                    }
                    if (m_horizontalScroller != null && m_horizontalScroller.Visible)
                    {
                        int max = maxSize;
                        if (m_horizontalScroller is UIPageIndicator)
                        {
                            int pageSize = ContentSize.Width;
                            if (pageSize > 0)
                            {
                                max = (m_documentSize.Width + pageSize / 2) / pageSize;
                            }
                        }
                        m_horizontalScroller.Maximum = max;
                    }
                }
                return maxSize;
            }
        }

		/// <summary>
		/// In loop mode the position is returned unchanged so it can wrap. Otherwise a
		/// non-scrollable axis becomes zero, negatives become zero, and values above
		/// CalculateMaxScrollPos are cut to that maximum, which also refreshes scroller maxima.
		/// </summary>
		internal virtual Point ValidateScrollPosition(Point scrollPosition)
		{
			if (!CanScrollInLoop())
			{
				Size actSize = ContentRectangle.Size;
				int pos = 0;
                if ((TouchScrollDirection & ScrollDirection.Vertical) != ScrollDirection.Vertical)
                {
                    scrollPosition.Y = 0;
                }
                else if (scrollPosition.Y < 0)
                {
                    scrollPosition.Y = 0;
                }
                else
                {
                    pos = CalculateMaxScrollPos(Orientation.Vertical);
                    if (scrollPosition.Y > pos)
                    {
                        scrollPosition.Y = pos;
                    }
                }
                pos = 0;
                if ((TouchScrollDirection & ScrollDirection.Horizontal) != ScrollDirection.Horizontal)
                {
                    scrollPosition.X = 0;
                }
                else if (scrollPosition.X < 0)
                {
                    scrollPosition.X = 0;
                }
                else
                {
                    pos = CalculateMaxScrollPos(Orientation.Horizontal);
                    if (scrollPosition.X > pos)
                    {
                        scrollPosition.X = pos;
                    }
                }
			}

			return scrollPosition;
		}

		internal override void DrawElement(UIPaintEventArgs e, Point pos)
		{
			// The lock keeps a draw from interleaving with another draw on this view while the
			// last drawn position is being recorded.
			lock (m_lockDraw)
			{
				base.DrawElement(e, pos);
				// Both flags must be set; ScrollDC clears DrawScrollers while it redraws content
				// so the scrollers are painted only once.
				if (HasFlags(ScrollViewFlags.HasScrollers | ScrollViewFlags.DrawScrollers))
				{
					DrawScrollers(e, pos);
				}
				if (SpinningStarted)
				{
					Rectangle rect = e.Clip.Rectangle;
					rect.Intersect(Bounds);
					// The spinning overlay is limited to the part of the clip that falls inside
					// the view's bounds.
					ElementContainer.ApplyAlpha(e.Graphics, rect, 0x80);
				}
				// ScrollDC measures its pixel shift from this recorded position, so it must match
				// what is actually on screen.
				m_lastDrawPosition = m_scrollPosition;
			}
		}


		/// <summary>
		/// Scroller bounds are relative to the view and are moved by the draw origin. A scroller is
		/// drawn when its area intersects the clip, or always right after RestoreBackground has
		/// repainted its background.
		/// </summary>
		void DrawScrollers(UIPaintEventArgs e, Point pos)
		{
            if (HasFlags(ScrollViewFlags.HasScrollers))
			{
				Rectangle hRect = Rectangle.Empty;
				Rectangle vRect = Rectangle.Empty;
				int nRects = 0;
				if (HasHorizontalScroller)
				{
					hRect = m_horizontalScroller.Bounds;
					hRect.Offset(pos.X, pos.Y);
					++nRects;
					if (m_backgroundWasRestored || e.Clip.Rectangle.IntersectsWith(hRect))
						m_horizontalScroller.DrawElement(e, hRect.Location);
				}
				if (HasVerticalScroller)
				{
					vRect = m_verticalScroller.Bounds;
					vRect.Offset(pos.X, pos.Y);
					++nRects;
					if (m_backgroundWasRestored || e.Clip.Rectangle.IntersectsWith(vRect))
						m_verticalScroller.DrawElement(e, vRect.Location);
				}
				// The corner box fills the square between two scroll bars, only when both are
				// UIScrollBar instances and the bars take space from the content.
				if (nRects == 2 && m_horizontalScroller is UIScrollBar && m_verticalScroller is UIScrollBar)
				{
					if (m_scrollBarsMode == ScrollBarsMode.OutOfContent || m_scrollBarsMode == ScrollBarsMode.Everytime)
					{
						// The corner lies right of the horizontal bar and below the vertical one;
						// it is hit-tested in container coordinates, then moved back to
						// view-relative coordinates for DrawFixedTemplate.
						Rectangle barRect = new Rectangle(hRect.Right, vRect.Bottom, vRect.Width, hRect.Height);
						if (m_backgroundWasRestored || e.Clip.Rectangle.IntersectsWith(barRect))
						{
							barRect.Offset(-pos.X, -pos.Y);
							DrawFixedTemplate(e, ScrollBarBox, barRect, pos);
						}
					}
				}
			}
			// The restored-background flag set by ScrollDC applies to a single scroller draw and
			// is reset here.
			m_backgroundWasRestored = false;
		}

		/// <summary>
		/// Paints the background, shifted proportionally to the scroll position in panorama view
		/// </summary>
		/// <param name="e">Paint arguments</param>
		/// <param name="p">Background offset</param>
		protected internal override void OnPaintBackground(UIPaintEventArgs e, Point p)
		{
			if (m_actualDrawObjects.HasFill)
			{
				if (PanoramaView)
				{
					UIBrush brush = m_actualDrawObjects.FillBrush;
					if (brush != null && brush.Image != null)
					{
						// In panorama mode the image offset is computed from the scroll position
						// instead of the given offset. Example: bounds width 300, image width 900,
						// document width 1500, scroll X 400 gives 400 * (600/1200) = 200. The
						// offset is capped at the image range, and axes whose position is zero or
						// negative keep offset 0.
						p = Point.Empty;
						if (m_scrollPosition.X > 0)
						{
							int width = Bounds.Width;
							double imageRange = brush.Image.Width - width;
							double docRange = m_documentSize.Width - width;
							if (imageRange > 0d && docRange > 0d)
							{
								p.X = (int)(m_scrollPosition.X * (imageRange / docRange));
								if (p.X > imageRange)
									p.X = (int)imageRange;
							}
						}
						if (m_scrollPosition.Y > 0)
						{
							int height = Bounds.Height;
							double imageRange = brush.Image.Height - height;
							double docRange = m_documentSize.Height - height;
							if (imageRange > 0d && docRange > 0d)
							{
								p.Y = (int)(m_scrollPosition.Y * (imageRange / docRange));
								if (p.Y > imageRange)
									p.Y = (int)imageRange;
							}
						}
						// Tells the draw objects that the offset passed below is a custom image
						// offset.
						m_actualDrawObjects.m_flags |= DrawObjects.Flags.CustomImageOffset;
					}
				}
				m_actualDrawObjects.FillRectangle(e, Bounds, p, true);
			}
		}

		internal override void OnNotInvalidated()
		{
			// When a requested invalidation is skipped during scrolling, the next ScrollDC
			// repaints fully instead of shifting pixels that may be stale.
			if (IsScrolling)
			{
				ForceRedrawScrollDC = true;
			}
		}

		/// <summary>
		/// Called when element is resized
		/// </summary>
		/// <param name="newCtrlSize">New size of the element</param>
		protected override void OnResize(Size newCtrlSize)
		{
			// The helper's rectangles are based on the old bounds, so it is closed now and rebuilt
			// without a refresh once the new layout is known.
			bool hadScrollHelper = m_scrollHelper != null;
			CloseScrollHelper();
			base.OnResize(newCtrlSize);
			Point validPosition = ValidateScrollPosition(m_scrollPosition);
			if (validPosition != m_scrollPosition)
			{
				// The bool overload applies the already clamped position without raising a
				// TouchScroll event.
				SetScrollPosition(validPosition, false);
			}
			if (HasVerticalScroller)
			{
				// The false argument marks scroller bounds for recalculation without invalidating
				// their areas.
				SetScrollerPosition(m_verticalScroller, false);
			}
			if (HasHorizontalScroller)
			{
				SetScrollerPosition(m_horizontalScroller, false);
			}
			if (hadScrollHelper)
			{
				GetScrollHelper(false);
			}
			// Tells the next ScrollPosition assignment or gesture start to run DoLayoutUpdate
			// first.
			SetFlags(ElementInternalFlags.LayoutUpdated, true);
		}

		/// <summary>
		/// Called when layout changed
		/// </summary>
		/// <param name="arg">Event arguments</param>
		protected override void OnLayoutChanged(EventArgs arg)
		{
			// Scrollers are hidden before the base layout runs, so layout sees the view without
			// them, and are re-evaluated afterwards.
			ResetScrollers();
			base.OnLayoutChanged(arg);
			UpdateScrollIndicators();
		}

		internal bool Moved()
		{
			// True while the position differs from the one recorded by the last DrawElement.
			return m_lastDrawPosition.X != m_scrollPosition.X || m_lastDrawPosition.Y != m_scrollPosition.Y;
		}

		private UIElement ScrollBarBox // special UIScrollBar corner (UIElement is used, yet we don't use UIPanel to avoid performance loss)
		{
			get
			{
				// Created on first use. Its color comes from the horizontal scroller, or the
				// system control color when there is no scroller or its color is fully
				// transparent.
				if (m_scrollBarBox == null)
				{
					Color color = m_horizontalScroller != null ? m_horizontalScroller.BackColor : SystemColors.Control;
					m_scrollBarBox = new UIElement();
					m_scrollBarBox.IsHitTestVisible = true;
					if (color.A == 0)
						color = SystemColors.Control;
					m_scrollBarBox.BackColor = color;
				}
				return m_scrollBarBox;
			}
		}

		internal override bool RestoreBackground(UIPaintEventArgs e, Point pos)
		{
			Rectangle vRect = Rectangle.Empty;
			Rectangle hRect = Rectangle.Empty;
			// The base background and each visible scroller's background are restored, and the
			// results are ORed so a repaint by any of them is reported.
			bool bRestored = base.RestoreBackground(e, pos);
			if (HasHorizontalScroller)
			{
				hRect = m_horizontalScroller.Bounds;
				hRect.Offset(pos.X, pos.Y);
                bRestored |= m_horizontalScroller.RestoreBackground(e, hRect.Location);
			}
			if (HasVerticalScroller)
			{
				vRect = m_verticalScroller.Bounds;
				vRect.Offset(pos.X, pos.Y);
                bRestored |= m_verticalScroller.RestoreBackground(e, vRect.Location);
			}
			if (m_scrollBarsMode == ScrollBarsMode.Everytime || m_scrollBarsMode == ScrollBarsMode.OutOfContent)
			{
				if (m_horizontalScroller is UIScrollBar && m_verticalScroller is UIScrollBar)
				{
					Rectangle barRect = new Rectangle(hRect.Right, vRect.Bottom, vRect.Width, hRect.Height);
					// The corner box's bounds are refreshed on every call so they follow the
					// current scroller rectangles.
					ScrollBarBox.SetFixedBounds(barRect);
					bRestored |= m_scrollBarBox.RestoreBackground(e, barRect.Location);
				}
			}
            return bRestored;
		}

		#region ScrollDC
        internal bool DisableScrollDC
        {
            // Read by the ScrollHelper constructor; when set, every scroll step is redrawn instead
            // of shifted.
            get { return ((m_scrollViewFlags & ScrollViewFlags.DisableScrollDC) != 0); }
            set { SetFlags(ScrollViewFlags.DisableScrollDC, value); }
        }

        internal bool ForceRedrawScrollDC
        {
            // Consumed by the next ScrollDC, which clears it after choosing between shifting and
            // redrawing.
            get { return ((m_scrollViewFlags & ScrollViewFlags.ForceRedrawScrollDC) != 0); }
            set { SetFlags(ScrollViewFlags.ForceRedrawScrollDC, value); }
        }

		void ScrollDC()
		{
			// The shift is the last drawn position minus the current one: last Y 100 and current Y
			// 130 give -30, moving existing pixels up by 30.
			Point scrollDiff = m_lastDrawPosition;
			scrollDiff.X -= m_scrollPosition.X;
			scrollDiff.Y -= m_scrollPosition.Y;
			if (scrollDiff.X == 0 && scrollDiff.Y == 0)
				return; // nothing to scroll...
			UIElementControl ctrl = ElementContainer;
            if (ctrl == null || ctrl.IsDisposed || !IsEnabledVisible)
                return;

			if (IsTemplate || !ctrl.CanScroll)
				return; // UIBoard may be prerendered & Children off-screened, we cannot draw now

			if (m_scrollHelper == null)
			{	// create m_scrollHelper only if needed ==> performance improvement for off-screened UIBoard tabs...
				// A helper is built only during an animation or touch scroll; a single jump is
				// handled by a plain invalidate followed by an immediate update.
				if (HasSomeFlag(ElementInternalFlags.IsAnimating | ElementInternalFlags.IsScrolling))
				{
                    GetScrollHelper(true);
				}
				else
				{
					Invalidate();
					ctrl.Update();
					return;
				}
			}
            ScrollHelper scr = m_scrollHelper;

            Rectangle elementClip = scr.m_elementClip;
            // Pixels are shifted only when no full redraw is forced, the helper allows it and the
            // move is along one axis; diagonal moves are redrawn.
            bool bDCScroll = !ForceRedrawScrollDC && scr.m_bUseScrollDC && (scrollDiff.X == 0 || scrollDiff.Y == 0);
		    ForceRedrawScrollDC = false;
            // Restricting the clip to the client rectangle keeps the border and scrollers out of
            // the pixel shift.
            elementClip.Intersect(scr.m_clientRectInContainer);

			using (Graphics graphics = ctrl.CreateGraphics())
			{
                VirtualBackBuffer clipBuffer = scr.m_backBuffer;
                Rectangle backBufferClip = elementClip;
                // When shifting is possible but the container's back buffer for this area is
                // stale, the buffer is rebuilt from the element tree instead of shifting invalid
                // pixels.
                if (bDCScroll && !ctrl.HasValidBackBuffer(scr.m_elementClip))
                {
                    Rectangle ncClip = scr.m_elementClip;
                    ctrl.UpdateBackBuffer(clipBuffer, ref ncClip, graphics);// make valid control clip buffer and update UIScrollview unon-clipped portion.
                }
                else
                {
                    // Drawing goes into the back buffer when one exists; otherwise it goes
                    // straight to the screen graphics.
                    Graphics backGraphics = (clipBuffer != null) ? ctrl.GetBackBufferGraphics(clipBuffer, scr.m_elementClip) : graphics;
                    bool hasScrollers = HasFlags(ScrollViewFlags.HasScrollers);
                    UIPaintEventArgs e = UIPaintEventArgs.Create(backGraphics, scr.m_elementClip, graphics);
                    e.IntersectClip(scr.m_roundedClipRegion);

                    if (!bDCScroll)
                    {
                        // With scrollers or a panorama background the whole element area changes,
                        // so the full element clip is redrawn and later copied.
                        if (hasScrollers || PanoramaView)
                        {
                            backBufferClip = elementClip = scr.m_elementClip;
                        }
                        // The fill color is painted first only when it is not fully transparent,
                        // covering areas no element fills.
                        if (scr.m_fillColor.A != 0)
                        {
                            using (Brush brush = new SolidBrush(scr.m_fillColor))
                                backGraphics.FillRectangle(brush, elementClip);
                        }
                        e.IntersectClip(elementClip);
                        scr.m_drawElement.DrawElement(e, scr.m_drawElementOrigin);
                        e.Dispose();

                    }
                    else
                    {
                        if (hasScrollers) // draw scrollers normally
                        {
                            backBufferClip = scr.m_elementClip;
                            // The scrollers' backgrounds are restored before the shift so stale
                            // scroller pixels are not moved along with the content; the result is
                            // kept for DrawScrollers.
                            m_backgroundWasRestored = RestoreBackground(e, scr.m_elementRectInContainer.Location);
                        }
                        Rectangle dirtyRect = elementClip;
                        // The pixel shift reports the exposed strip as the dirty rectangle; if it
                        // fails, the whole clip stays dirty and is redrawn.
                        if (Renvaren.UIElements.Internals.ScrollDCApi.ScrollDC(backGraphics, scrollDiff.X, scrollDiff.Y, elementClip, elementClip, out dirtyRect))
                        {
                            elementClip = dirtyRect;
                        }
                        if (scr.m_fillColor.A != 0)
                        {
                            using (Brush brush = new SolidBrush(scr.m_fillColor))
                                backGraphics.FillRectangle(brush, elementClip);
                        }
                        UIClip prevClip = e.Clip;
                        UIClip newClip = new UIClip(e, elementClip);
                        e.SetClip(newClip);
                        if (hasScrollers)
                        {
                            // Scrollers are suppressed while the dirty strip is redrawn and then
                            // drawn once under the previous clip, so they cover their whole area
                            // rather than just the strip.
                            SetFlags(ScrollViewFlags.DrawScrollers, false); // do not draw scrollbar twice
                            scr.m_drawElement.DrawElement(e, scr.m_drawElementOrigin);
                            SetFlags(ScrollViewFlags.DrawScrollers, true);
                            e.SetClip(prevClip);
                            DrawScrollers(e, scr.m_elementRectInContainer.Location);
                        }
                        else
                        {
                            scr.m_drawElement.DrawElement(e, scr.m_drawElementOrigin);
                            e.SetClip(prevClip);
                        }
                        e.Dispose();
                        // The temporary clip region created for the dirty strip is disposed here,
                        // as it is not passed on.
                        if (newClip.Region != null)
                            newClip.Region.Dispose();
                    }
                }
				if (graphics != null && clipBuffer != null)
				{
					// The updated back buffer region is copied to the screen in one blit.
					GraphicsEx.DrawImageEx(graphics, clipBuffer.GetImage((Control)ctrl), backBufferClip.X, backBufferClip.Y, backBufferClip);
				}
			}
		}

		/// <summary>
		/// The refresh argument is used only when a new helper is created; an existing helper is
		/// returned as it is.
		/// </summary>
		internal ScrollHelper GetScrollHelper(bool bNeedRefresh)
		{
			if (m_scrollHelper == null)
			{
				m_scrollHelper = new ScrollHelper(this, bNeedRefresh);
			}
			return m_scrollHelper;
		}

		internal void CloseScrollHelper()
		{
			if (m_scrollHelper != null)
			{
				m_scrollHelper.Close();
				m_scrollHelper = null;
			}
			// IsScrolling is cleared even when there was no helper to close.
			base.SetFlags(ElementInternalFlags.IsScrolling, false);
		}
		#endregion ScrollDC

		/// <summary>
		/// Snapshot of drawing geometry taken when a scroll starts: where the view sits in the
		/// container, which element redraws exposed areas, and whether pixel shifting is allowed.
		/// It becomes outdated on resize, which is why OnResize closes and rebuilds it.
		/// </summary>
		internal class ScrollHelper
		{
            public VirtualBackBuffer m_backBuffer;
			public UIScrollView m_element;
			public UIElement m_drawElement;
			public Rectangle m_elementRectInContainer;
            public Rectangle m_clientRectInContainer;
			public Rectangle m_elementClip;
            public System.Drawing.Region m_roundedClipRegion;
			public Point m_drawElementOrigin;
            public bool m_bUseScrollDC;
            public Color m_fillColor = Color.Transparent;

            /// <summary>
            /// Pixel shifting starts enabled unless DisableScrollDC is set, and each step below can
            /// only turn it off.
            /// </summary>
            public ScrollHelper(UIScrollView element, bool bNeedRefresh)
			{
				UIElementControl ctrl = element.ElementContainer;
                m_bUseScrollDC = !element.DisableScrollDC;
                m_element = element;

                // If another touch scroller is active anywhere, the back buffer is forced to
                // refresh and scrolling ancestors are stopped so two views do not scroll the same
                // pixels.
                if (!TouchScrollHelper.NoActiveScrollers)
                {
                    bNeedRefresh = true;
                    StopParentScrolls();
                }
                StopChildScrolls(m_element);

				// Fills m_elementClip with the visible part of the view and returns the view's
				// rectangle, both in container coordinates.
				m_elementRectInContainer = m_element.ElementToContainer(ref m_elementClip);
				m_drawElement = FindDrawElement(element);
                if (m_bUseScrollDC)
                {
                    Rectangle scrollClip = m_elementClip;
                    // If an enclosing scroll view's scrollers would clip this area, redrawing
                    // moves to that ancestor and pixel shifting is turned off.
                    m_drawElement = OptimizeScrollRect(m_drawElement, ref scrollClip);
                    if (scrollClip != m_elementClip)
                    {
                        m_bUseScrollDC = false;
                    }
                }
				// The draw origin is the container position of whichever element does the redraw.
				if (m_drawElement == m_element)
				{
					m_drawElementOrigin = m_elementRectInContainer.Location;
				}
				else
				{
					m_drawElementOrigin = m_drawElement.ElementToContainer().Location;
				}
                
                //compute m_clientLocRectInContainer
				Point clientLocation = m_elementRectInContainer.Location;
				Rectangle clientRect = m_element.ContentRectangle;
				clientLocation.Offset(clientRect.Left, clientRect.Top);
                m_clientRectInContainer = new Rectangle(clientLocation.X, clientLocation.Y, clientRect.Width, clientRect.Height);
                if (m_bUseScrollDC)
                {
                    // Rounded corners inside the client area cannot be shifted as a rectangle, so
                    // they turn pixel shifting off.
                    m_bUseScrollDC = !m_element.RectContainRoundedCorners(clientRect);
                }
                
                // The clip is checked in screen coordinates against the primary screen and
                // trimmed, along with the client rectangle, when it extends past it.
                Rectangle onDisplayClip = ctrl.RectangleToScreen(m_elementClip);
                Rectangle displayRect = System.Windows.Forms.Screen.PrimaryScreen.Bounds;
                // Sometimes RectangleToScreen returns values outside of the display area; clip them to the display.
                if (!displayRect.Contains(onDisplayClip))
                {
                    onDisplayClip.Intersect(displayRect);
                    m_elementClip = ctrl.RectangleToClient(onDisplayClip);
                    m_clientRectInContainer.Intersect(m_elementClip);
                }

				if (ctrl != null && !ctrl.IsDisposed)
					m_backBuffer = VirtualBackBufferManager.GetBackBuffer("BackBuffer");

                if (m_bUseScrollDC)
                {
                    // A stale container back buffer forces a refresh even if the caller did not
                    // ask for one.
                    if (!ctrl.HasValidBackBuffer(m_elementRectInContainer)) // back buffer must be refreshed on various events ...
                    {
                        bNeedRefresh = true;
                    }
                }

                if (bNeedRefresh)
                {
                    UpdateBackBuffer();
                }
			}

            /// <summary>
            /// Walks every ancestor, not just the nearest, stopping each one that is scrolling.
            /// </summary>
            private void StopParentScrolls()
            {
                for (UIElement p = m_element.Parent; p != null; p = p.Parent)
                {
                    if (p is UIScrollView && ((UIScrollView)p).IsScrolling)
                    {
                        ((UIScrollView)p).StopScroll();
                    }
                }
            }

            bool IsCoveredByElement(UIPanel parent, UIElement ctrl)
            {
                Size sz = ctrl.ContentSize;
                Rectangle rect = new Rectangle(0, 0, sz.Width, sz.Height);
                foreach (UIElement e in parent.Children)
                {
                    if (e != ctrl && e.ElementIsVisible)
                    {
                        if (e.Bounds.IntersectsWith(rect))
                            return true;
                    }
                }
                return false;
            }

            /// <summary>
            /// Only direct children of a panel are visited, and the loop ends as soon as no touch
            /// scroller is active.
            /// </summary>
            void StopChildScrolls(UIElement e)
            {
                if (e is UIPanel)
                {
                    UIPanel p = (UIPanel)e;
                    if (p.HasChildren)
                    {
                        for (int i = 0; i < p.Children.Count && !TouchScrollHelper.NoActiveScrollers; i++)
                        {
                            UIElement child = p.Children[i];
                            if (child is UIRollerPanel)
                            {
                                ((UIRollerPanel)child).StopScroll();
                            }
                            else if (child is UIScrollView)
                            {
                                ((UIScrollView)child).StopScroll();
                            }
                        }
                    }
                }
            }

            /// <summary>
            /// Walks outward through all ancestors; each scroll view whose scrollers shrink the
            /// rectangle becomes the new draw element, so the outermost such ancestor is returned.
            /// </summary>
            UIElement OptimizeScrollRect(UIElement element, ref Rectangle scrollRect)
            {
                for (UIElement p = element.Parent; p != null; p = p.Parent)
                {
                    if (p is UIScrollView && RecalculateScrollRect((UIScrollView)p, ref scrollRect))
                    {
                        element = p;
                    }
                }
                return element;
            }

            /// <summary>
            /// Computes the ancestor's visible content, the inner rectangle less its border with
            /// each visible scroller removed, moves it into container coordinates and intersects
            /// the rectangle with it. It returns true only when that shrank the rectangle.
            /// </summary>
            bool RecalculateScrollRect(UIScrollView ctrl, ref Rectangle scrollRect)
            {
                bool hasHScroller = ctrl.HasHorizontalScroller;
                bool hasVScroller = ctrl.HasVerticalScroller;
                if (hasHScroller || hasVScroller)
                {
                    Rectangle bounds = ctrl.Bounds;
                    Size sz = bounds.Size;
                    int borderOffset = ctrl.BorderOffset;
                    Rectangle bsc = ctrl.ContentRectangle;
                    Rectangle vc = new Rectangle(borderOffset, borderOffset, sz.Width - 2 * borderOffset, sz.Height - 2 * borderOffset);
                    if (hasVScroller)
                    {
                        Rectangle vsc = ctrl.VerticalScroller.Bounds;
                        int cw = vc.Width;
                        // A scroller starting in the second half counts as being on the far side:
                        // with a width of 300 and the scroller at X 290, 10 < 150, so the width is
                        // cut to 290; otherwise the content starts after the scroller.
                        if ((cw - vsc.X) < cw / 2)
                        {
                            vc.Width = vsc.X;
                        }
                        else
                        {
                            vc.X += vsc.Right;
                            vc.Width -= vsc.Right;
                        }
                    }
                    if (hasHScroller)
                    {
                        Rectangle hsc = ctrl.HorizontalScroller.Bounds;
                        int ch = vc.Height;
                        if ((ch - hsc.Y) < ch / 2)
                        {
                            vc.Height = hsc.Y;
                        }
                        else
                        {
                            vc.Y += hsc.Bottom;
                            vc.Height -= hsc.Bottom;
                        }
                    }
                    bsc.Intersect(vc);

                    Rectangle rc = scrollRect;
                    Point p = ctrl.ElementToContainer().Location;
                    bsc.Offset(p.X, p.Y);
                    scrollRect.Intersect(bsc);
                    if (scrollRect != rc)
                    {
                        return true;
                    }
                }
                return false;
            }

			/// <summary>
			/// Walks up from the view to the first element whose fill hides everything behind it;
			/// that element redraws exposed areas. A gradient fill, or an image fill other than a
			/// tile on the view itself without padding, turns shifting off. An opaque back color
			/// ends the walk with shifting kept. At the root, the container's parent back color
			/// becomes the fill.
			/// </summary>
			UIElement FindDrawElement(UIElement element)
			{
                Rectangle elementClipInDisplay = m_elementClip;
				for(;element != null; element = element.Parent)
				{
					UIBrush brush = element.ActualDrawObjects.FillBrush;
					if(brush != null)
					{
                        if (UIBrush.IsGradientBrush(brush)) 
						{
							m_bUseScrollDC = false;
							break;
						}
						if (brush.Image != null)
						{
							if (brush.ImageLayout == ImageLayout.Tile)
							{
								// tiled background is supported only on scroll view with no padding
								if (element.Padding != Renvaren.UIElements.Thickness.Empty || m_element != element)
								{
									m_bUseScrollDC = false;
								}
								break;
							}
							
							Color color = brush.BackColor;
							if ((color.A == 0xff) || brush.ImageBrushProperties.RepeatBlockSize != Size.Empty)
							{ // if background image is opaque, can't ScrollDC
								m_bUseScrollDC = false;
							}
							else
							{
								m_bUseScrollDC = false;
							}
							break;
						} 
						else if (element.ActualDrawObjects.BackColor.A == 0xff)
						{
							break;
						}
					}
					if(element.Parent == null) // root-UIScrollView
					{
                        m_fillColor = m_element.ElementContainer.ParentBackColor;
						break;
					}
                    // Scroll views met on the way whose scrollers would clip the area also turn
                    // pixel shifting off.
                    if (m_bUseScrollDC && element is UIScrollView && RecalculateScrollRect((UIScrollView)element, ref elementClipInDisplay))
                    {
                        m_bUseScrollDC = false;
                    }
				}
				return element;
			}

			/// <summary>
			/// Only the rounded clip region is owned here; the back buffer comes from the shared
			/// manager and is left alone.
			/// </summary>
			public void Close()
			{
				if (m_roundedClipRegion != null)
				{
					m_roundedClipRegion.Dispose();
					m_roundedClipRegion = null;
				}
			}

			internal void UpdateBackBuffer()
			{
                UIElementControl ctrl = m_element.ElementContainer;
                // Without a back buffer the container area is invalidated and repainted
                // immediately.
                if (m_backBuffer != null)
				{
					Rectangle updateRect = m_elementRectInContainer;
					ctrl.UpdateBackBuffer(m_backBuffer, ref updateRect, null);
				}
				else
				{	// WM2003
                    ctrl.Invalidate(m_elementRectInContainer);
                    ctrl.Update();
				}
			}
		}


		/// <summary>
		/// Called when element is mouse-pressed.
		/// The event is raised when touch screen is tabbed with stylus over element area.
		/// </summary>
		/// <param name="e">Arguments which describes tab position on element and occured action on touch screene</param>
		protected override void OnMouseDown(UIMouseEventArgs e)
		{
            // stop kinetic scroll after mouse down so that we can catch next scrolling
            if (m_autoScrolling != null)
            {
                // A press during a running fling cancels the click, so the tap that stops the
                // scroll is not also treated as a click.
                e.ClickCanceled = true;
            }
            else
            {
                // A press on a visible, hit-testable scroller that accepts it is routed to that
                // scroller with touch capture, and the view's own handling is skipped.
                UIBaseScroller scroller = GetScrollerAtPoint(e.Location);
                // if stylus is pressed over scroller, we will send mouse down event to scroller
                if (scroller != null && scroller.Visible && scroller.IsHitTestVisible && scroller.DoMouseHandle(e))
                {
                    e.Set(scroller, true);
                    e.TouchCapture = true;
                    scroller.ProcessMouseDown(e);
                    return;
                }
            }
			base.OnMouseDown(e);
		}

		#region Scroll
		/// <summary>
		/// The point is in view coordinates, matching scroller bounds. The horizontal scroller is
		/// tested first, and scrollers flagged TransparentMouse are ignored.
		/// </summary>
		internal UIBaseScroller GetScrollerAtPoint(Point pt)
		{
			if (m_horizontalScroller != null && m_horizontalScroller.Visible
                && !m_horizontalScroller.HasFlags(ElementInternalFlags.TransparentMouse))
			{
				Rectangle r1 = m_horizontalScroller.Bounds;
                if (r1.Contains(pt))
                {
                    return m_horizontalScroller;
                }
			}
			if (m_verticalScroller != null && m_verticalScroller.Visible
                && !m_verticalScroller.HasFlags(ElementInternalFlags.TransparentMouse))
			{
				if (m_verticalScroller.Bounds.Contains(pt))
                {
                    return m_verticalScroller;
                }
			}
			return null;
		}


		/// <summary>
		/// Called when gesture has to be recognized by tab (usually when mouse move or touch screen move).
		/// </summary>
		/// <param name="e">Information about gesture position.</param>
		/// <param name="gesture">What is the possible gesture</param>
		/// <remarks>
		/// The event occurs when an item is dragged across a touch screen, and Button members of the e argument are one of the following values:
		/// Left—The item was dragged to the left.
		/// Right—The item was dragged to the right.
		/// </remarks>
		protected internal override void OnMouseGestureStarted(UIMouseEventArgs e, GestureDirection gesture)
		{
			// A scroll starts only when the press began inside the gesture rectangle, the content
			// rectangle by default, so presses on scrollers or padding do not start one.
			if (GetGestureRectangle(gesture).Contains(e.MouseDownLocation))
			{
				// scroll started...
				{	// this is to prevent for to change scroller's visibility during mouse-move:
					// (otherwise ScrollDC doesn't work, because ScrollContent invalidates control...
					UIBaseScroller h = HorizontalScroller;
					UIBaseScroller v = VerticalScroller;
					if (h != null || v != null)
					{
						UpdateScrollIndicators();
					}
				}
                // Pending layout from a resize is applied before scrolling so the fling uses
                // current sizes.
                if (HasFlags(ElementInternalFlags.LayoutUpdated))
                {
                    SetFlags(ElementInternalFlags.LayoutUpdated, false);
                    DoLayoutUpdate();
                }
				if ((m_scrollViewFlags & ScrollViewFlags.LockLayoutUpdate) == 0)
                    ApplyLayoutChanges();
				// Capture keeps move and up events coming here while the finger leaves the view.
				Capture = true;
				if (m_autoScrolling != null)
                {
                    // A new gesture during a running fling continues the existing helper instead
                    // of creating a second one.
                    m_autoScrolling.OnContinueScroll(e, gesture);
                }
                else
                {
                    m_autoScrolling = new TouchScrollHelper(this, TouchScrollDirection, m_touchScrollFriction);
                    m_autoScrolling.ScrollFinished += new EventHandler(OnScrollFinished);
                    m_autoScrolling.OnGestureStarted(e, gesture);
                }
			}
		}



		/// <summary>
		/// Called when mouse moves over element
		/// </summary>
		/// <param name="e">Arguments for mouse movement over the element</param>
		protected internal override void OnMouseMove(UIMouseEventArgs e)
		{
			if (m_autoScrolling != null)
            {
                m_autoScrolling.OnMouseMove(e);
            }
			base.OnMouseMove(e);
		}

		/// <summary>
		/// Called when stylus leaves element
		/// </summary>
		/// <param name="e">Arguments for stylus click at specific location on element</param>
		protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			Capture = false;
			if (m_autoScrolling != null)
            {
                m_autoScrolling.OnMouseUp(e);
            }
			base.OnMouseUp(e);
		}

		/// <summary>
		/// Scroll rectangle into view.
		/// </summary>
		/// <param name="r">Rectangle to scroll visible</param>
		public bool EnsureVisible(Rectangle r)
		{
			// Moves the view by the least amount that brings r inside the content area, left and
			// top taking priority. Example: content 300x200 at (0,0) and r at Y 250 with height 40
			// give Bottom 290 > 200, so Y becomes 90. The ScrollPosition setter then clamps the
			// value, and true is returned whenever the requested position differed.
			if (m_touchScrollDirection != 0 && CanScroll)
			{
				Size ctrlSize = ContentRectangle.Size;
				Size docSize = DocumentSize;
				if (docSize.Width > ctrlSize.Width || docSize.Height > ctrlSize.Height)
				{
					Point currPos = ScrollPosition;

					if (r.X < currPos.X)
						currPos.X = r.X;
					else if (r.Right > (currPos.X + ctrlSize.Width))
						currPos.X = r.Right - ctrlSize.Width;
					if (r.Y < currPos.Y)
						currPos.Y = r.Y;
					else if (r.Bottom > (currPos.Y + ctrlSize.Height))
						currPos.Y = r.Bottom - ctrlSize.Height;

					if (currPos != ScrollPosition)
					{
						ScrollPosition = currPos;
						this.Invalidate();
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Sets the scroll bar to initial state with position set to 0.
		/// </summary>
		public virtual void ResetScrollPosition()
		{
			// Sets the position only when it is not already at the origin, but always runs the
			// autohide pass so indicators are hidden.
			if (!(m_scrollPosition.X == 0 && m_scrollPosition.Y == 0))
			{
				SetScrollPosition(Point.Empty, ScrollType.None);
			}
			HideAutoScrollers();
		}

		
		internal void SilentScrollPositionChange(Point value)
		{
			if (m_scrollPosition != value)
			{
				StopScroll();
				// SelectionNtfLocked is held only during this change so code reading that flag can
				// tell it apart from user scrolling.
				m_scrollViewFlags |= ScrollViewFlags.SelectionNtfLocked;
				SetScrollPosition(value, ScrollType.None);
				m_scrollViewFlags &= ~ScrollViewFlags.SelectionNtfLocked;
			}
		}

		/// <summary>
		/// With validation the value is clamped by ValidateScrollPosition. Without it, only
		/// DontAllowBounce clamps to 0 through document minus content, so other bounce modes let
		/// Start and Scroll steps overshoot. Example: document 1000, content 300, value 750 becomes
		/// 700. Disabled axes are zeroed either way, and true is returned only when the stored
		/// position changes.
		/// </summary>
		internal bool SetScrollPosition(Point value, bool bValidate)
		{
            if (m_scrollPosition != value || bValidate)
            {
                if (bValidate)
                {
                    value = ValidateScrollPosition(value);
                }
                else
                {
                    if (BounceMode == BounceMode.DontAllowBounce)
                    {
                        Size actSize = ContentSize;
                        // When the document is shorter than the content, the upper bound is
                        // negative and the lower clamp then sets the value to 0.
                        if (value.X > (m_documentSize.Width - actSize.Width))
                            value.X = m_documentSize.Width - actSize.Width;
                        if (value.X < 0)
                            value.X = 0;
                        if (value.Y > (m_documentSize.Height - actSize.Height))
                            value.Y = m_documentSize.Height - actSize.Height;
                        if (value.Y < 0)
                            value.Y = 0;
                    }
                    if ((TouchScrollDirection & ScrollDirection.Vertical) != ScrollDirection.Vertical)
                    {
                        value.Y = 0;
                    }
                    if ((TouchScrollDirection & ScrollDirection.Horizontal) != ScrollDirection.Horizontal)
                    {
                        value.X = 0;
                    }
                }
                // Scrollers are positioned only after style initialization; painting is locked
                // meanwhile so scroller updates do not repaint mid-change.
                if (HasFlags(ElementInternalFlags.StyleInitialized))
                {
                    if (ElementContainer != null)
                    {
                        ElementContainer.PaintLocked = true;
                        SetScrollersPos(value);
                        ElementContainer.PaintLocked = false;
                    }
                    else
                    {
                        SetScrollersPos(value);
                    }
                }

                int diffX = m_scrollPosition.X - value.X;
                int diffY = m_scrollPosition.Y - value.Y;
                if (diffX != 0 || diffY != 0)
                {
                    m_scrollPosition = value;
                    return true;
                }
            }
			return false;
		}

        void SetScrollersPos(Point value)
        {
            if (m_horizontalScroller != null)
            {
                if (m_horizontalScroller is UIPageIndicator)
                {
                    int pageWidth = ContentRectangle.Width;
                    // Page indicators receive a page index rounded to the nearest page: width 320
                    // and X 500 give (500+160)/320 = 2.
                    value.X = (pageWidth > 0) ? (value.X + pageWidth / 2) / pageWidth : 0;
                }
                m_horizontalScroller.SetScrollPos(value.X);
            }
            if (m_verticalScroller != null)
            {
                if (m_verticalScroller is UIPageIndicator)
                {
                    int pageHeight = ContentRectangle.Height;
                    value.Y = (pageHeight > 0) ? (value.Y + pageHeight / 2) / pageHeight : 0;
                }
                m_verticalScroller.SetScrollPos(value.Y);
            }
        }

		internal bool SetScrollPosition(Point value, ScrollType type)
		{
			Point prevPosition = m_scrollPosition;
			// End and None steps are validated and may snap back; Start and Scroll steps take the
			// raw path so bounce overshoot is possible.
			bool hasChanged = SetScrollPosition(value, type == ScrollType.End || type == ScrollType.None);
			// Start and End events are raised even without movement, so listeners always see a
			// scroll begin and end; the event args object is reused between calls.
			if (hasChanged || type == ScrollType.Start || type == ScrollType.End)
			{
				if (m_scrollEvent == null)
					m_scrollEvent = new UIScrollEventArgs(type, prevPosition, m_scrollPosition);
				else
					m_scrollEvent.Set(type, prevPosition, m_scrollPosition);
				OnTouchScroll(m_scrollEvent);
			}
			return hasChanged;
		}


		/// <summary>
		/// Scroll content to specified scroll position
		/// </summary>
		/// <param name="value">The specified scroll position.</param>
		/// <param name="animationTime">Time length in miliseconds that it takes to scroll to specified position.</param>
		public virtual void SetScrollPosition(Point value, int animationTime)
		{
			if (m_scrollPosition != value)
			{
                // Without animation time or a visible container the jump is immediate; otherwise
                // the target is clamped first and an animation runs only if the clamped target
                // still differs.
                if (animationTime <= 0 || ElementContainer == null || !ElementContainer.Visible)
                {
                    SetScrollPosition(value, ScrollType.None);
                }
                else
                {
                    value = ValidateScrollPosition(value);
                    if (m_scrollPosition != value)
                    {
                        ScrollAnimationHelper anim = new ScrollAnimationHelper((uint)animationTime);
                        anim.AnimateElement(this, value);
                        anim.DoAnimation();
                    }
                }
			}
		}
		#endregion Scroll

		#region Misc
		/// <summary>
		/// What should occur when STyleTouch ctrl loses focuse
		/// </summary>
		protected internal override void OnLostFocus()
		{
			// The container is read before the base handler runs, and the fling is stopped only if
			// that container or its parent is hidden.
			Control old = ElementContainer;
			base.OnLostFocus();

			if (m_autoScrolling != null && old != null)
			{
				if (!old.Visible || (old.Parent != null && !old.Parent.Visible))
					StopScroll();
			}
		}
		#endregion Misc

        #region IScrollBarPanel Members

        /// <summary>
        /// Backing delegate for TouchScroll; the accessors are synchronized, while OnTouchScroll
        /// invokes it without locking.
        /// </summary>
        private UIScrollEventHandler m_touchScrollEvent;

        /// <summary>
        /// Occurs when scroll call is received (not only from a touch screen)
        /// For example, it occure when the scroll bar is being scrolled or when the user scrolls.
        /// </summary>
        public event UIScrollEventHandler TouchScroll
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            add { m_touchScrollEvent += value; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            remove { m_touchScrollEvent -= value; }
        }

        /// <summary>
        /// Raises the OnTouchScroll event
        /// </summary>
        /// <param name="e">Arguments for raised event of scroll action performance</param>
        protected internal virtual void OnTouchScroll(UIScrollEventArgs e)
        {
            // Nothing happens before style initialization, so construction-time position changes
            // raise no events and do no drawing.
            if (HasFlags(ElementInternalFlags.StyleInitialized))
            {
                if (m_touchScrollEvent != null)
                {
                    m_touchScrollEvent(this, e);
                }
                // In autohide mode, when the visible scrollers no longer match the axes the fling
                // is moving along, the indicators are refreshed; except at Start, the container
                // repaints at once.
                if ((e.Type == ScrollType.Start || e.Type == ScrollType.Scroll) && ScrollBarsMode == ScrollBarsMode.Autohide && m_scrollBars != ScrollBars.None)
                {
                    if (m_autoScrolling != null)
                    {
                        if (HasVerticalScroller != m_autoScrolling.IsScrollingVertically ||
                            HasHorizontalScroller != m_autoScrolling.IsScrollingHorizontally)
                        {
                            if (UpdateScrollIndicators() && e.Type != ScrollType.Start)
                            {
                                ElementContainer.Update();
                            }
                        }
                    }
                }

                // Start builds the helper with a buffer refresh and sets IsScrolling before
                // ScrollDC below runs; End clears IsScrolling and closes the helper only after the
                // final ScrollDC has used it.
                if (e.Type == ScrollType.Start)
                {
                    GetScrollHelper(true);
                    SetFlags(ElementInternalFlags.IsScrolling, true);
                }
                if (e.Type == ScrollType.End)
                {
                    SetFlags(ElementInternalFlags.IsScrolling, false);
                }
                if (m_lastDrawPosition.X != m_scrollPosition.X || m_lastDrawPosition.Y != m_scrollPosition.Y)
                {
                    ScrollDC(); // kinetic ScrollDC will automatically decide, what direction is nicire to ScrollDC                 
                }
                if (e.Type == ScrollType.End)
                {
                    CloseScrollHelper();
                }
            }
        }

        /// <summary>
        /// Called when scroll property is changed
        /// </summary>
        protected virtual void OnScrollPropertyChanged()
        {
            // Zeroes the position when no direction is enabled; otherwise it zeroes X for exactly
            // Vertical and Y for exactly Horizontal, and clears negative values on the remaining
            // axes.
            if (m_touchScrollDirection == 0)
            {
                m_scrollPosition.X = m_scrollPosition.Y = 0;
            }
            else
            {
                if (m_touchScrollDirection == ScrollDirection.Vertical)
                {
                    m_scrollPosition.X = 0;
                }
                else if (m_scrollPosition.X < 0)
                {
                    m_scrollPosition.X = 0;
                }
                if (m_touchScrollDirection == ScrollDirection.Horizontal)
                {
                    m_scrollPosition.Y = 0;
                }
                else if (m_scrollPosition.Y < 0)
                {
                    m_scrollPosition.Y = 0;
                }
            }
        }

        /// <summary>
        /// Stops scrolling
        /// </summary>
        public virtual void StopScroll()
        {
            // The handler is detached before closing so the helper's finish does not re-enter
            // StopScroll. In autohide mode the hide timer starts.
            if (m_autoScrolling != null)
            {
                m_autoScrolling.ScrollFinished -= new EventHandler(OnScrollFinished);
                m_autoScrolling.Close(false);
                m_autoScrolling.Dispose();
                m_autoScrolling = null;

                if (ScrollBarsMode == ScrollBarsMode.Autohide)
                {
                    StartAutohideScrollerTimer();
                }
            }
            // The scroll helper reference is dropped here on every call, even when no fling was
            // running.
            m_scrollHelper = null;
            SetFlags(ElementInternalFlags.IsScrolling, false);
        }

        internal void OnTouchScrollDirectionChanged()
        {
            // Runs only during a fling; if the indicator set changed, the back buffer or the
            // container is repainted so the next pixel shift starts from what is shown.
            if (m_autoScrolling != null) // if direction was changed during scrolling, update physics
            {
                if (UpdateScrollIndicators()) // and show/hide appropriate indicator(s) in Everytime mode
                {
                    if (m_scrollHelper != null)
                        m_scrollHelper.UpdateBackBuffer();
                    else
                        ElementContainer.Update();
                }
            }
        }

        #endregion IScrollBarPanel Members

        #region Scroll Finished
        /// <summary>
        /// Called when scroll finished
        /// </summary>
        private void OnScrollFinished(object sender, EventArgs e)
        {
            // The handler fires when the touch helper finishes; in autohide mode the timer hides
            // the indicators a second later.
            StopScroll();
            if (ScrollBarsMode == ScrollBarsMode.Autohide)
            {
                StartAutohideScrollerTimer();
            }
        }
        #endregion Scroll Finished

		#region Rounded Corner

        /// <summary>
        /// Called when rounded corner radius was changed
        /// </summary>
        /// <param name="padding">Padding value to be updated</param>
        protected override void OnRoundedCornerRadiusChanged(ref Thickness padding)
        {
            // Raises each padding side to the part of the rounded corner not covered by its
            // inscribed square. Example: radius 10 and border offset 2 give 8, and 8 minus
            // round(sqrt(64/2)) = 8 - 6 = 2, so each side gets at least 2. DoNotOptimizePadding
            // turns this off.
            if (m_roundedCornerRadius > 0 && !HasFlags(ScrollViewFlags.DoNotOptimizePadding))
            {
                int diagonalOffset = m_roundedCornerRadius - ((m_baseAppearance != null) ? BorderOffset : 0);
                diagonalOffset -= (int)(Math.Sqrt(diagonalOffset * diagonalOffset / 2) + 0.5);
                if (padding.Left < diagonalOffset)
                {
                    padding.Left = diagonalOffset;
                }
                if (padding.Top < diagonalOffset)
                {
                    padding.Top = diagonalOffset;
                }
                if (padding.Right < diagonalOffset)
                {
                    padding.Right = diagonalOffset;
                }
                if (padding.Bottom < diagonalOffset)
                {
                    padding.Bottom = diagonalOffset;
                }
            }
        }
		#endregion Rounded Corner

		#region Location
		/// <summary>
		/// Wraps the position into one document length before offsetting, so loop-scrolled content
		/// is placed correctly: width 100 and X -30 become 1970, and 1970 % 100 gives 70. The
		/// rectangle is then moved by view origin minus that position.
		/// </summary>
		internal void AddScrollOffset(ref Rectangle r)
		{
			Point scrollPos = m_scrollPosition;
			if (m_documentSize.Width > 0)
			{
				if (scrollPos.X < 0)
				{
					scrollPos.X += 20 * m_documentSize.Width;
				}
				scrollPos.X %= m_documentSize.Width;
			}
			if (m_documentSize.Height > 0)
			{
				if (scrollPos.Y < 0)
				{
					scrollPos.Y += 20 * m_documentSize.Height;
				}
				scrollPos.Y %= m_documentSize.Height;
			}
			r.Offset(m_viewOrigin.X - scrollPos.X, m_viewOrigin.Y - scrollPos.Y);
		}

		/// <summary>
		/// Converts a point from view coordinates to document coordinates using the same wrapping:
		/// the scroll position is added and the view origin and content location are subtracted.
		/// </summary>
		internal Point AddScrollOffset(Point point)
		{
			Point scrollPos = m_scrollPosition;
			Point contentLocation = this.ContentLocation;
			if (m_documentSize.Width > 0)
			{
				if (scrollPos.X < 0)
				{
					scrollPos.X += 20 * m_documentSize.Width;
				}
				scrollPos.X %= m_documentSize.Width;
			}
			if (m_documentSize.Height > 0)
			{
				if (scrollPos.Y < 0)
				{
					scrollPos.Y += 20 * m_documentSize.Height;
				}
				scrollPos.Y %= m_documentSize.Height;
			}
			point.X += -m_viewOrigin.X + scrollPos.X - contentLocation.X;
			point.Y += -m_viewOrigin.Y + scrollPos.Y - contentLocation.Y;
			return point;
		}

		/// <summary>
		/// Maps a document rectangle to parent coordinates: the view's location plus the content
		/// offset plus view origin minus scroll position. No loop wrapping is applied here.
		/// </summary>
		internal void TransformToParent(ref Rectangle r)
		{
			Rectangle clientRect = ContentRectangle;// with client offset
			Point pt = Bounds.Location;
			int offsetX = pt.X + clientRect.X;
			int offsetY = pt.Y + clientRect.Y;

			offsetX += m_viewOrigin.X - m_scrollPosition.X;
			offsetY += m_viewOrigin.Y - m_scrollPosition.Y;
			r.X += offsetX;
			r.Y += offsetY;
		}

		internal override void TransformToContainer(ref Point point, UIElement child)
		{
			// Scrollers do not move with the content, so only the view's location is added for
			// them.
			if (child == m_horizontalScroller)
			{
				Point pt = Bounds.Location;
				point.Offset(pt.X, pt.Y);
			}
			else if (child == m_verticalScroller)
			{
				Point pt = Bounds.Location;
				point.Offset(pt.X, pt.Y);
			}
			else
			{
				base.TransformToContainer(ref point, child);
				// Other children are shifted by view origin minus scroll position after the base
				// transform.
				point.X += m_viewOrigin.X - m_scrollPosition.X;
				point.Y += m_viewOrigin.Y - m_scrollPosition.Y;
			}
		}

		internal override void TransformFromContainer(ref Point point, UIElement child)
		{
			// Inverse of the content-child branch of TransformToContainer; scrollers get no
			// special case here.
			base.TransformFromContainer(ref point, child);
			point.X -= m_viewOrigin.X - m_scrollPosition.X;
			point.Y -= m_viewOrigin.Y - m_scrollPosition.Y;
		}
		#endregion Location

        #region Touch Scroll
        /// <summary>
        /// Called when scroll panel is being gestured
        /// </summary>
        /// <param name="e">Mouse location informations</param>
        /// <param name="gesture">Gesture directions</param>
        /// <returns></returns>
        protected internal virtual bool GestureEnabled(UIMouseEventArgs e, GestureDirection gesture)
        {
            // An axis accepts the gesture when its scroller is absent or enabled, and either the
            // document is longer than the content or the bounce mode always bounces on that axis
            // and touch scrolling includes it.
            if (CanScroll && m_touchScrollDirection != 0)
            {
                Size actSize = ContentRectangle.Size;
                Size docSize = DocumentSize;
                if ((gesture & GestureDirection.VerticalTouch) != 0 && (!HasVerticalScroller || m_verticalScroller.Enabled))
                {
                    if (actSize.Height < docSize.Height)
                    {
                        return true;
                    }
                    else if ((m_bounceMode & BounceMode.AlwaysVertical) != 0 && (m_touchScrollDirection & ScrollDirection.Vertical) != 0)
                    {
                        return true;
                    }
                }
                if ((gesture & GestureDirection.HorizontalTouch) != 0 && (!HasHorizontalScroller || m_horizontalScroller.Enabled))
                {
                    if (actSize.Width < docSize.Width)
                    {
                        return true;
                    }
                    else if ((m_bounceMode & BounceMode.AlwaysHorizontal) != 0 && (m_touchScrollDirection & ScrollDirection.Horizontal) != 0)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Checks whether the move vector can still scroll: a negative Y needs a position above 0
        /// and a positive Y a position below document minus content. A vertical gesture with a
        /// non-zero Y returns before the horizontal check. With no container, or a zero vector on
        /// the tested axes, the gesture is allowed.
        /// </summary>
        internal bool GesturePossible(UIMouseEventArgs e, GestureDirection gesture)
        {
            if (ElementContainer != null)
            {
                Point mTouch = Renvaren.UIElements.Controls.UIElementControl.MouseGesture.MoveVector;
                if ((gesture & GestureDirection.VerticalTouch) != 0)
                {
                    if (mTouch.Y < 0)
                    {
                        return m_scrollPosition.Y > 0;
                    }
                    else if (mTouch.Y > 0)
                    {
                        int max = DocumentSize.Height - ContentSize.Height;
                        return m_scrollPosition.Y < max;
                    }
                }
                if ((gesture & GestureDirection.HorizontalTouch) != 0)
                {
                    if (mTouch.X < 0)
                    {
                        return m_scrollPosition.X > 0;
                    }
                    else if (mTouch.X > 0)
                    {
                        int max = DocumentSize.Width - ContentSize.Width;
                        return m_scrollPosition.X < max;
                    }
                }
            }
            return true;
        }
        #endregion Touch Scroll

		#region Scroll Modes

		/// <summary>
		/// Does update layout
		/// </summary>
		internal override void DoLayoutUpdate()
		{
			// LockLayoutUpdate keeps this from nesting, and while held it makes
			// UpdateScrollIndicators skip ApplyLayoutChanges.
			if ((m_scrollViewFlags & ScrollViewFlags.LockLayoutUpdate) == 0)
			{
				m_scrollViewFlags |= ScrollViewFlags.LockLayoutUpdate;
                OnLayoutUpdated();
				UpdateScrollIndicators();
				m_scrollViewFlags &= ~ScrollViewFlags.LockLayoutUpdate;
			}
		}
		#endregion Scroll Modes

		#region Internal Flags

		internal bool IsScroller(UIElement element)
		{
			// True only for this view's own two scrollers.
			return element == m_horizontalScroller || element == m_verticalScroller;
		}

		/// <summary>
		/// Returns bounding rectangle of the scroller
		/// </summary>
		/// <param name="element"></param>
		/// <returns></returns>
		protected internal override Rectangle GetElementArea(UIElement element)
		{
			// Scrollers are placed by GetScrollerRectangle; every other element uses the base
			// layout area.
			if (element == m_horizontalScroller)
				return GetScrollerRectangle(Orientation.Horizontal);
            else if (element == m_verticalScroller)
                return GetScrollerRectangle(Orientation.Vertical);
			return base.GetElementArea(element);
		}

        /// <summary>
        /// Returns content rectangle of this element
        /// </summary>
        public override Rectangle ContentRectangle
        {
            get
            {
                // OutOfContent subtracts every visible scroller, Everytime subtracts only visible
                // UIScrollBar instances, and Autohide subtracts nothing, so indicators overlay the
                // content. Example: base width 300 and a 12-pixel vertical bar give 288.
                Rectangle r = base.ContentRectangle;
                if (m_scrollBarsMode == ScrollBarsMode.OutOfContent)
                {
                    if (HasVerticalScroller)
                        r.Width -= m_verticalScroller.Width;
                    if (HasHorizontalScroller)
                        r.Height -= m_horizontalScroller.Height;
                }
                else if (m_scrollBarsMode == ScrollBarsMode.Everytime)
                {
                    if (m_verticalScroller is UIScrollBar && m_verticalScroller.Visible)
                        r.Width -= m_verticalScroller.Width;
                    if (m_horizontalScroller is UIScrollBar && m_horizontalScroller.Visible)
                        r.Height -= m_horizontalScroller.Height;
                }
                return r;
            }
        }


		/// <summary>
		/// Gets the bounding rectangle for this element.
		/// </summary>
		/// <returns>Gets the bounding rectangle for this element.</returns>
		/// <param name="scroller">Horizontal or vertical scroller</param>
		public virtual Rectangle GetScrollerRectangle(Orientation scroller)
		{
			// Returns the area a scroller lays itself out in. In OutOfContent mode, or Everytime
			// with a scroll bar, it is the inner rectangle less the other scroller's thickness
			// when both are visible. Otherwise it is inset by padding, with the far edge reduced
			// by the larger of the padding and the other scroller: border 1, width 300, padding
			// left 0 and right 4, and a 10-pixel vertical scroller give a width of 300 - 2 - 0 -
			// 10 = 288.
			int borderOffset = BorderOffset;
			Size size = Size;
            if (scroller == Orientation.Horizontal)
            {
                int verticalWidth = HasBothScrollers ? m_verticalScroller.Size.Width : 0;
                if (m_scrollBarsMode == ScrollBarsMode.OutOfContent || (m_scrollBarsMode == ScrollBarsMode.Everytime && m_horizontalScroller is UIScrollBar))
                {
                    return new Rectangle(borderOffset, borderOffset, size.Width - 2 * borderOffset - verticalWidth, size.Height - 2 * borderOffset);
                }
                else
                {
                    Thickness padding = Padding;
                    int right = padding.Right;
                    return new Rectangle(borderOffset + padding.Left, borderOffset,
                        size.Width - 2 * borderOffset - padding.Left - (right < verticalWidth ? verticalWidth : right),
                        size.Height - 2 * borderOffset);
                }
            }
            else
            {
                int horizontalHeight = HasBothScrollers ? m_horizontalScroller.Size.Height : 0;
                if (m_scrollBarsMode == ScrollBarsMode.OutOfContent || (m_scrollBarsMode == ScrollBarsMode.Everytime && m_verticalScroller is UIScrollBar))
                {
                    return new Rectangle(borderOffset, borderOffset, size.Width - 2 * borderOffset, size.Height - 2 * borderOffset - horizontalHeight);
                }
                else
                {
                    Thickness padding = Padding;
                    int bottom = padding.Bottom;
                    return new Rectangle(borderOffset, borderOffset + padding.Top, size.Width - 2 * borderOffset, 
                        size.Height - 2 * borderOffset - padding.Top - (bottom < horizontalHeight ? horizontalHeight : bottom));
                }
            }

		}

		/// <summary>
		/// Gets the bounding rectangle that should be passed to gesture events as MouseDownLocation for specified gesture
		/// </summary>
		/// <param name="gesture">Requested gesture</param>
		/// <returns>Gets the bounding rectangle for specified gesture</returns>
		protected virtual Rectangle GetGestureRectangle(GestureDirection gesture)
		{
			// Gestures are accepted over the content rectangle only; derived views can widen or
			// narrow this.
			return ContentRectangle;
		}

		private void OnScrollPositionChanged(object sender, UIScrollPositionChangedEvent e)
		{
			// Page indicators move because the view moved; only other scrollers drive the
			// position, and their ScrollType is passed on so Start and End events follow a drag.
			if (sender is UIPageIndicator)
				return; // do not allow page indicator to set scroll position
			if (e.Orientation == Orientation.Vertical)
				SetScrollPosition(new Point(m_scrollPosition.X, e.CurrentPosition), e.ScrollType);
			else
				SetScrollPosition(new Point(e.CurrentPosition, m_scrollPosition.Y), e.ScrollType);
		}

		/// <summary>
		/// Recomputes which scrollers should show and returns true when a scroller was shown or
		/// hidden in this pass while a container exists; re-showing a visible scroller also counts.
		/// Nothing is done while layout is suspended, before style initialization, or when no axes
		/// are enabled and no scrollers are shown.
		/// </summary>
		internal bool UpdateScrollIndicators()
		{
			if (m_scrollBars == ScrollBars.None && !HasFlags(ScrollViewFlags.HasScrollers))
				return false;
			if (IsLayoutSuspended || !HasFlags(ElementInternalFlags.StyleInitialized))
				return false;

            bool forceUpdateLayout = ((m_scrollViewFlags & ScrollViewFlags.LockLayoutUpdate) == 0);
            if(forceUpdateLayout)
                ApplyLayoutChanges();

			UIElementControl container = ElementContainer;
			bool showHorizontal = false;
			bool showVertical = false;
			bool doHInvalidate = false;
			bool doVInvalidate = false;
            // Scroller areas are invalidated only when not scrolling; during a scroll, ScrollDC
            // paints them.
            bool suspendLayout = !IsScrolling;


			if (m_autoHideTimer != null && m_autoHideTimer.Enabled)
			{	// if this method is called before autoHideTimer event was posted
				m_autoHideTimer.Enabled = false;
			}

			if (m_scrollBars != ScrollBars.None)
			{
				Size actSize = ContentSize;
				if ((m_scrollBars & ScrollBars.Horizontal) == ScrollBars.Horizontal)
				{
					// In page snap mode the horizontal scroller always shows, even for a document
					// no wider than the view.
					if (m_snapMode == ScrollSnapMode.SnapToPage)
					{
						showHorizontal = true;
					}
					else
					{
						showHorizontal = m_documentSize.Width > actSize.Width;
					}
				}
				if ((m_scrollBars & ScrollBars.Vertical) == ScrollBars.Vertical)
				{
					showVertical = m_documentSize.Height > actSize.Height;
				}

				// In autohide mode scrollers show only while a touch helper exists and no
				// animation runs; when allowed directions are not Both, only the axes the helper
				// is moving along show.
				if (m_scrollBarsMode == ScrollBarsMode.Autohide)
				{
					if (IsAnimating || m_autoScrolling == null)
					{
						showHorizontal = showVertical = false;
					}
					else if (m_autoScrolling != null)
					{
						if (m_allowedScrollDirection != ScrollDirection.Both)
						{
							if (!m_autoScrolling.IsScrollingHorizontally)
							{
								showHorizontal = false;
							}
							if (!m_autoScrolling.IsScrollingVertically)
							{
								showVertical = false;
							}
						}
					}
					else if (IsAnimating || m_autoScrolling == null || !m_autoScrolling.IsScrolling)
					{
						showHorizontal = showVertical = false;
					}
				}
			}

			// Painting is locked while visibility changes so intermediate states are not drawn.
			if (container != null)
				container.PaintLocked = true;

			if (!showHorizontal && HasHorizontalScroller)
			{
				HorizontalScroller.Visible = false;
				doHInvalidate = true;
			}
			if (!showVertical && HasVerticalScroller)
			{
				VerticalScroller.Visible = false;
				doVInvalidate = true;
			}

			// In design mode, scrollers sited in the designer are shown regardless of the rules
			// above.
			if (Site != null && Site.DesignMode)
			{	// force show
				if (m_verticalScroller != null && m_verticalScroller.Site != null && m_verticalScroller.Site.DesignMode)
					showVertical = true;
				if (m_horizontalScroller != null && m_horizontalScroller.Site != null && m_horizontalScroller.Site.DesignMode)
					showHorizontal = true;
			}

			// Remeber if we show scrollers... we need it for painting
            this.SetFlags(ScrollViewFlags.HasScrollers, showVertical || showHorizontal);

			if (HasFlags(ScrollViewFlags.HasScrollers))
			{
				if (showHorizontal)
				{	// show horizontal indicator
					// Reading HorizontalScroller may create the scroller on first use, and its
					// setter runs UpdateScrollIndicators again before this pass continues.
					UIBaseScroller hScroll = HorizontalScroller;
					hScroll.SetFlags(ElementInternalFlags.RecalculateBounds, true);
                    hScroll.Visible = true;
					// The maximum is computed after the scroller is made visible because
					// CalculateMaxScrollPos only updates visible scrollers.
					CalculateMaxScrollPos(Orientation.Horizontal);

					doHInvalidate = true;
				}
				if (showVertical)
				{	// show vertical indicator
					UIBaseScroller vScroll = VerticalScroller;
					vScroll.SetFlags(ElementInternalFlags.RecalculateBounds, true);
                    vScroll.Visible = true;
					CalculateMaxScrollPos(Orientation.Vertical);
					doVInvalidate = true;
				}
                SetScrollersPos(m_scrollPosition);
			}

			if (container != null)
			{
                bool invalidateContainer = false;
				container.PaintLocked = false;
				if (doVInvalidate && m_verticalScroller != null)
				{
					SetScrollerPosition(m_verticalScroller, suspendLayout);
					invalidateContainer = true;
				}
				if (doHInvalidate && m_horizontalScroller != null)
				{
					SetScrollerPosition(m_horizontalScroller, suspendLayout);
					invalidateContainer = true;
				}
                return invalidateContainer;
			}
			return false;
		}

		/// <summary>
		/// Marks the scroller's bounds for recalculation and clears its cached tracker rectangle;
		/// when asked and the view is visible, the scroller's area is invalidated in container
		/// coordinates.
		/// </summary>
		private void SetScrollerPosition(UIBaseScroller scroller, bool bInvalidate)
		{
			scroller.SetFlags(ElementInternalFlags.RecalculateBounds, true);
			scroller.m_trackerRect = Rectangle.Empty;
			if (bInvalidate && Visible)
			{
				Rectangle r = ElementToContainer();
				Rectangle scrollerRect = scroller.Bounds;
				scrollerRect.Offset(r.X, r.Y);
				ElementContainer.Invalidate(scrollerRect);
			}
		}

		/// <summary>
		/// Returns true only when the stored state changes. For a multi-bit flag it counts as set
		/// only when all of its bits are present.
		/// </summary>
		internal bool SetFlags(ScrollViewFlags flag, bool bSet)
		{
			bool bFlag = ((m_scrollViewFlags & flag) == flag);
			if (bFlag != bSet)
			{
				if (bSet)
					m_scrollViewFlags |= flag;
				else
					m_scrollViewFlags &= ~flag;
				return true;
			}
			return false;
		}

		internal bool HasFlags(ScrollViewFlags flag)
		{
			return (m_scrollViewFlags & flag) == flag;
		}
		#endregion Internal Flags

		#region Autohide

		/// <summary>
		/// The timer is created once and reused, and is started only while some scroller is
		/// visible.
		/// </summary>
		private void StartAutohideScrollerTimer()
		{
			if (HasVerticalScroller || HasHorizontalScroller)
			{	// Start 1s timer to show autohide scrollers...
				if (m_autoHideTimer == null)
				{
					m_autoHideTimer = new System.Windows.Forms.Timer();
					m_autoHideTimer.Interval = 1000;				// 1s
					m_autoHideTimer.Tick += new EventHandler(OnAutoHideTimer);
				}
				m_autoHideTimer.Enabled = true;
			}
		}

		private void OnAutoHideTimer(object sender, EventArgs e)
		{	// timer done...
			HideAutoScrollers();
		}

		/// <summary>
		/// Stops the timer, then recomputes visibility; in autohide mode with no touch helper this
		/// hides the scrollers, and the container repaints immediately if anything changed.
		/// </summary>
		internal void HideAutoScrollers()
		{
			if (m_autoHideTimer != null)
			{
				m_autoHideTimer.Enabled = false;
			}
			if (UpdateScrollIndicators())
			{
				ElementContainer.Update();
			}
		}
		#endregion Autohide

        #region ScrollBars

        /// <summary>
        /// Gets or sets whether scroll bars are visible
        /// </summary>
        [Obsolete("Use property \"ScrollBarsMode=ScrollBarsMode.AutoHide\" instead of \"AutoHideScrollers\" ", false)]
        [XmlIgnore]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool AutoHideScrollers
        {
            get { return m_scrollBarsMode == ScrollBarsMode.Autohide; }
            // False maps to Everytime rather than to any other mode.
            set { ScrollBarsMode = value ? ScrollBarsMode.Autohide : ScrollBarsMode.Everytime; }
        }

        /// <summary>
        /// Gets or sets whether scroll bars are visible
        /// </summary>
        public ScrollBars ScrollBarsVisibility
        {
            get { return m_scrollBars; }
            set
            {
                if (m_scrollBars != value)
                {
                    m_scrollBars = value;
                    // Indicators are refreshed first so scrollers of a removed axis are hidden,
                    // then those scrollers are disposed and dropped; the getter recreates them if
                    // the axis is enabled again.
                    UpdateScrollIndicators();
                    if ((m_scrollBars & ScrollBars.Horizontal) == 0 && m_horizontalScroller != null)
                    {
                        m_horizontalScroller.Dispose();
                        m_horizontalScroller = null;
                    }
                    if ((m_scrollBars & ScrollBars.Vertical) == 0 && m_verticalScroller != null)
                    {
                        m_verticalScroller.Dispose();
                        m_verticalScroller = null;
                    }
                }
            }
        }

		/// <summary>
		/// Determines whether <see cref="ScrollBarsVisibility"/> is serialized.
		/// </summary>
		protected virtual bool ShouldSerializeScrollBarsVisibility()
		{
			return m_scrollBars != ScrollBars.Both;
		}

		/// <summary>
		/// Gets or sets the width of the the vertical and horizontal scrollbar.
		/// </summary>
		/// <remarks>For autohide scrollers, gets or sets the width of the indicator</remarks>
		public int HorizontalScrollBarSize
		{
			get
			{
				// Returns the live scroller thickness when one exists, otherwise the stored value,
				// where 0 means not set.
				return m_horizontalScroller != null ? m_horizontalScroller.ScrollSize : m_hScrollerSize;
			}
			set
			{
                // The value is stored truncated to short; when a scroller exists, 0 or less falls
                // back to the scroller's current height.
                m_hScrollerSize = (short)value;
				if (m_horizontalScroller != null && m_horizontalScroller.ScrollSize != value)
				{
					m_horizontalScroller.ScrollSize = m_hScrollerSize > 0 ? m_hScrollerSize : m_horizontalScroller.Height;
					Invalidate();
					UpdateScrollIndicators();
				}
			}
		}

		/// <summary>
		/// Determines whether <see cref="HorizontalScrollBarSize"/> is serialized.
		/// </summary>
		protected internal virtual bool ShouldSerializeHorizontalScrollBarSize()
		{
			if ((m_scrollBars & ScrollBars.Horizontal) != ScrollBars.Horizontal)
				return false;
			// Serialized only for an enabled horizontal axis with an explicit size.
			return m_hScrollerSize != 0;
		}

		/// <summary>
		/// Gets or sets the width of the the vertical and horizontal scrollbar.
		/// </summary>
		/// <remarks>For autohide scrollers, gets or sets the width of the indicator</remarks>
		public int VerticalScrollBarSize
		{
			get
			{
				return m_verticalScroller != null ? m_verticalScroller.ScrollSize : m_vScrollerSize;
			}
			set
			{
				// Same rules as the horizontal size, falling back to the scroller's current width.
				m_vScrollerSize = (short)value;
				if (m_verticalScroller != null && m_verticalScroller.ScrollSize != value)
				{
					m_verticalScroller.ScrollSize = m_vScrollerSize > 0 ? m_vScrollerSize : m_verticalScroller.Width;
					Invalidate();
					UpdateScrollIndicators();
				}
			}
		}

		/// <summary>
		/// Determines whether <see cref="VerticalScrollBarSize"/> is serialized.
		/// </summary>
		protected internal virtual bool ShouldSerializeVerticalScrollBarSize()
		{
			if ((m_scrollBars & ScrollBars.Vertical) != ScrollBars.Vertical)
				return false;
			// Serialized only for an enabled vertical axis with an explicit size.
			return m_vScrollerSize != 0;
		}
		

		/// <summary>
		/// Gets a value that indicates whether this instance has both scrollers.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasBothScrollers
		{
			// Uses each scroller's ElementIsVisible, so hidden scrollers do not count.
			get { return m_horizontalScroller != null && m_horizontalScroller.ElementIsVisible && m_verticalScroller != null && m_verticalScroller.ElementIsVisible; }
		}

		/// <summary>
		/// Gets a value that indicates whether this instance has horizontal scroller.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasHorizontalScroller
		{
			get { return m_horizontalScroller != null && m_horizontalScroller.ElementIsVisible; }
		}

		/// <summary>
		/// Gets a value that indicates whether this instance has vertical scroller.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool HasVerticalScroller
		{
			get { return m_verticalScroller != null && m_verticalScroller.ElementIsVisible; }
		}

		/// <summary>
		/// Gets the horizontal scroll bar control of the autohide scroll bar (UIScrollIndicator) element.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIBaseScroller HorizontalScroller
		{
			get
			{
				// Creates the scroller lazily on first read when the horizontal axis is enabled;
				// with the axis disabled this returns null.
				if (m_horizontalScroller == null && (m_scrollBars & System.Windows.Forms.ScrollBars.Horizontal) != 0)
				{
					HorizontalScroller = CreateScroller(System.Windows.Forms.Orientation.Horizontal);
				}
				return m_horizontalScroller;
			}
			set
			{
				// Handlers are moved from the old scroller to the new one, the new one is attached
				// with the stored size, and visibility is re-evaluated.
				if (m_horizontalScroller != value)
				{
					if (m_horizontalScroller != null)
					{
						m_horizontalScroller.ScrollPositionChanged -= new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
						m_horizontalScroller.Disposed -= new EventHandler(OnHorizontalScrollerDisposed);
					}

					m_horizontalScroller = value;
					if (m_horizontalScroller != null)
					{
						m_horizontalScroller.AttachScroller(this, System.Windows.Forms.Orientation.Horizontal, m_hScrollerSize);
						m_horizontalScroller.ScrollPositionChanged += new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
						m_horizontalScroller.Disposed += new EventHandler(OnHorizontalScrollerDisposed);
					}
					UpdateScrollIndicators();
				}
			}
		}

		/// <summary>
		/// Gets the vertical scroll bar control of the autohide scroll bar (UIScrollIndicator) element.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIBaseScroller VerticalScroller
		{
			get
			{
				// Lazy creation, as for the horizontal scroller, when the vertical axis is
				// enabled.
				if (m_verticalScroller == null && (m_scrollBars & System.Windows.Forms.ScrollBars.Vertical) != 0)
				{
					VerticalScroller = CreateScroller(System.Windows.Forms.Orientation.Vertical);
				}
				return m_verticalScroller;
			}
			set
			{
				// Same handler hand-over and re-evaluation as the horizontal setter.
				if (m_verticalScroller != value)
				{
					if (m_verticalScroller != null)
					{
						m_verticalScroller.ScrollPositionChanged -= new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
						m_verticalScroller.Disposed -= new EventHandler(OnVerticalScrollerDisposed);
					}

					m_verticalScroller = value;
					if (m_verticalScroller != null)
					{
						m_verticalScroller.AttachScroller(this, System.Windows.Forms.Orientation.Vertical, m_vScrollerSize);
						m_verticalScroller.ScrollPositionChanged += new UIScrollPositionChangedEventHandler(OnScrollPositionChanged);
						m_verticalScroller.Disposed += new EventHandler(OnVerticalScrollerDisposed);
					}
					UpdateScrollIndicators();
				}
			}
		}

		private void OnHorizontalScrollerDisposed(object sender, EventArgs e)
		{
			// Clearing the property detaches handlers from a scroller disposed elsewhere, so it is
			// neither drawn nor consulted afterwards.
			HorizontalScroller = null;
		}

		private void OnVerticalScrollerDisposed(object sender, EventArgs e)
		{
			VerticalScroller = null;
		}

		/// <summary>
		/// Creates the scroller control (scroll bar or scroll indicator)
		/// </summary>
		/// <param name="orientation">The orientation of the scroller</param>
		/// <returns></returns>
		protected virtual UIBaseScroller CreateScroller(System.Windows.Forms.Orientation orientation)
		{
			// The scroller type is fixed when the scroller is created: a horizontal scroller in
			// page snap mode is a page indicator, every other case a scroll indicator.
			if (orientation == System.Windows.Forms.Orientation.Horizontal)
			{
				if (m_snapMode == ScrollSnapMode.SnapToPage)
					return new UIPageIndicator(orientation);
				else
                    return new UIScrollIndicator(orientation);
			}
			else
                return new UIScrollIndicator(orientation);
		}

		#endregion ScrollBars

		/// <summary>
		/// Determines whether scroll bars or scroll indicators are visible
		/// </summary>
		private System.Windows.Forms.ScrollBars m_scrollBars = System.Windows.Forms.ScrollBars.Both;
			
		/// <summary>
		/// Scrolling mode of the rolled panel.
		/// </summary>
		private ScrollSnapMode m_snapMode;

        /// <summary>
        /// Determine whether the control will scrolls by touch and how.
        /// </summary>
		private ScrollBarsMode m_scrollBarsMode = ScrollBarsMode.Autohide;

        /// <summary>
        /// Type of the touch bounce.
        /// </summary>
		private BounceMode m_bounceMode = BounceMode.BothSides;

        /// <summary>
        /// Touch scroll sensitivity.
        /// </summary>
		private int m_touchScrollSensitivity = 10;

		/// <summary>
		/// Friction of kinetic scroll during touch scroll.
		/// </summary>
		private int m_touchScrollFriction = 10;

		/// <summary>
		/// Direction in which the touch scroll is allowed, either vertical, horizontal or both.
		/// </summary>
        private ScrollDirection m_touchScrollDirection = ScrollDirection.Both;

        /// <summary>
        /// Allowed scroll directions. 
        /// </summary>
		internal ScrollDirection m_allowedScrollDirection = ScrollDirection.Both;

		/// <summary>
		/// Internal state flags of the scroll view.
		/// </summary>
		internal ScrollViewFlags m_scrollViewFlags = ScrollViewFlags.EnableScroll | ScrollViewFlags.DrawScrollers;
			
		/// <summary>
		/// Current scroll position, cannot be negative.
		/// </summary>
		private Point m_scrollPosition = Point.Empty;

		/// <summary>
		/// View origin - specified offset of panel content.
		/// </summary>
		private Point m_viewOrigin = Point.Empty;

		/// <summary>
		/// The dimensions of a single row and column.
		/// </summary>
		private Size m_gridSize = new Size(1,1);
			
		/// <summary>
		/// Holds the size of the document content (width x height).
		/// </summary>
		private Size m_documentSize = Size.Empty;

		/// <summary>
		/// Optimized virtual back buffer
		/// </summary>
        ScrollHelper m_scrollHelper;

		/// <summary>
		/// SctiptView Horizontal scroller.
		/// </summary>
		private UIBaseScroller m_horizontalScroller;

		/// <summary>
		/// SctiptView Vertical scroller.
		/// </summary>
		private UIBaseScroller m_verticalScroller;
        
		/// <summary>
		/// Scroll helper
		/// </summary>
		internal TouchScrollHelper m_autoScrolling;

        /// <summary>
		/// Scroll event args
		/// </summary>
		internal UIScrollEventArgs m_scrollEvent;
			
        
		/// <summary>
		/// Auto hide timer.
		/// </summary>
		private System.Windows.Forms.Timer m_autoHideTimer;

		/// <summary>
		/// Lazily created by ScrollBarBox and positioned by RestoreBackground before each corner
		/// draw.
		/// </summary>
		private UIElement m_scrollBarBox; // ScrollBarBox for Everytime/OutOfContent mode

        /// <summary>
        /// Set by ScrollDC from RestoreBackground and reset by DrawScrollers after one use, making
        /// that draw paint scrollers regardless of the clip.
        /// </summary>
        private bool m_backgroundWasRestored = false;

        /// <summary>
        /// Guards DrawElement while it draws and records the last drawn position.
        /// </summary>
        private object m_lockDraw = new object();

		/// <summary>
		/// Position as of the last draw; ScrollDC shifts pixels by its difference from the current
		/// position.
		/// </summary>
		private Point m_lastDrawPosition = Point.Empty;

		/// <summary>
		/// Requested vertical scroller thickness, where 0 leaves the scroller's own size in place.
		/// </summary>
		private short m_vScrollerSize = 0;

		/// <summary>
		/// Requested horizontal scroller thickness, where 0 leaves the scroller's own size in
		/// place.
		/// </summary>
		private short m_hScrollerSize = 0;


	}

}
