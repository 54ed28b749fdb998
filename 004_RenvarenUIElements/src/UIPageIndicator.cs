using Renvaren.UIElements.Internals;
using System.ComponentModel;

namespace Renvaren.UIElements
{ 
	/// <summary>
	/// Represents a pagination control.
	/// </summary>
	public class UIPageIndicator : UIBaseScroller
	{
        /// <summary>
        /// Brush of the selected indicator
        /// </summary>
        private UIBrush m_selectedDot;

        /// <summary>
        /// Brush of the unselected indicator
        /// </summary>
        private UIBrush m_unselectedDot;

        /// <summary>
        /// Style of rounded corners
        /// </summary>
        private Renvaren.Drawing.RoundedCornerStyles m_dotsCornerStyle = Renvaren.Drawing.RoundedCornerStyles.All;

        /// <summary>
        /// Draw objects for unselected indicator
        /// </summary>
		private DrawObjects m_unselectedTrackerDrawObj = new DrawObjects();

        /// <summary>
        /// Draw objects for selected indicator
        /// </summary>
        private DrawObjects m_selectedTrackerDrawObj = new DrawObjects();

        /// <summary>
        /// Padding between the dots
        /// </summary>
        private Thickness m_dotsPadding = new Thickness(1);

        /// <summary>
        /// Dots corner radii
        /// </summary>
        private int m_dotsCornerRadius = -1;
		

        /// <summary>
        /// Creates a pagination control with horizontal orientation with default minimum value 0 and maximum value 3.
        /// </summary>
        public UIPageIndicator()
            : this(System.Windows.Forms.Orientation.Horizontal)
        {
        }

        /// <summary>
        /// Creates a pagination control with given orientation and default minimum value 0 and maximum value 3.
        /// </summary>
        /// <param name="bOrientation">Orientation of the control.</param>
        public UIPageIndicator(System.Windows.Forms.Orientation bOrientation)
            : base(bOrientation)
        {
			// Three dots by default: MeasureTracker and OnPaint draw one dot per unit of Maximum,
			// so dots are indexed 0 to Maximum - 1 and Value picks the selected one.
			m_maximum = 3;		
		}

        /// <summary>
        /// Disposes the pagination control
        /// </summary>
        /// <param name="disposing">False if called from destructor</param>
        protected override void Dispose(bool disposing)
        {
            // Managed members are touched only when disposing is true; from the finalizer they may
            // already be collected.
            if (disposing)
            {
                // Each draw cache is emptied and then dropped, so a second Dispose call finds null
                // and does nothing.
                if (m_selectedTrackerDrawObj != null)
                {
                    m_selectedTrackerDrawObj.Empty();
                    m_selectedTrackerDrawObj = null;
                }
                if (m_unselectedTrackerDrawObj != null)
                {
                    m_unselectedTrackerDrawObj.Empty();
                    m_unselectedTrackerDrawObj = null;
                }
                if (m_selectedDot != null)
                {
                    // The handler is detached before the brush is disposed, so a late
                    // PropertyChanged cannot reach a disposed control.
                    m_selectedDot.PropertyChanged -= new UIBrushEventHandler(OnDotBrushChanged);
                    m_selectedDot.Dispose();
                    m_selectedDot = null;
                }
                if (m_unselectedDot != null)
                {
                    m_unselectedDot.PropertyChanged -= new UIBrushEventHandler(OnDotBrushChanged);
                    m_unselectedDot.Dispose();
                    m_unselectedDot = null;
                }
            }
            base.Dispose(disposing);
        }

        internal override ElementInternalFlags DefaultFlags()
        {
            // Clipping is added because dots centred by MeasureTracker can start at a negative
            // offset when they are wider than the content area.
            return base.DefaultFlags() | ElementInternalFlags.ClipContent;
        }

        /// <summary>
        /// Gets the default size of the control.
        /// </summary>
        protected internal override System.Drawing.Size DefaultSize
        {
            get
            {
                // The default height of 8 becomes the dot diameter in horizontal mode, since each
                // dot is as tall as the content area.
                return new System.Drawing.Size(200, 8);
            }
        }

        /// <summary>
        /// Overrides the base method. Scales the internal variables.
        /// </summary>
        /// <param name="factor">Scale factor.</param>
        /// <param name="specified">Specified bounds.</param>
        protected override void ScaleElement(System.Drawing.SizeF factor, System.Windows.Forms.BoundsSpecified specified)
        {
            // A radius of -1 or 0 is left alone: -1 means half the dot size, worked out at paint
            // time, so scaling it would corrupt that sentinel.
            if (m_dotsCornerRadius > 0)
            {
                // The radius scales by the width factor only; for example 4 at a factor of 1.5
                // becomes 6, with the fraction truncated.
                m_dotsCornerRadius = (int)(m_dotsCornerRadius * factor.Width);
            }

            // Padding and both brushes are scaled before the base call, so any layout the base
            // runs afterwards already sees scaled values.
            m_dotsPadding.Scale(factor.Width, factor.Height);
            UnselectedIndicator.Scale(factor.Width, factor.Height, false);
            SelectedIndicator.Scale(factor.Width, factor.Height, false);

            base.ScaleElement(factor, specified);
        }

        /// <summary>
        /// Gets or sets the corner radius for the selected and unselected dots.
        /// </summary>
        [DefaultValue(-1)]
        public int DotsCornerRadius
        {
            get
            {
                return m_dotsCornerRadius;
            }
            set
            {
                if (m_dotsCornerRadius != value)
                {
                    m_dotsCornerRadius = value;
                    // Radius is only used while painting, so a repaint is enough; the draw objects
                    // receive it again through InitDraw.
                    InvalidateContent();
                }
            }
        }

        /// <summary>
        /// Gets or sets style of rounded corners of the selected and unselected dots. 
        /// </summary>
        [DefaultValue(Renvaren.Drawing.RoundedCornerStyles.All)]
        public Renvaren.Drawing.RoundedCornerStyles DotsRoundedCornerStyles
        {
            get
            {
                return m_dotsCornerStyle;
            }
            set
            {
                if (m_dotsCornerStyle != value)
                {
                    m_dotsCornerStyle = value;
                    // Both caches are marked stale because the corner style is shared by the
                    // selected and unselected dots.
                    m_selectedTrackerDrawObj.OutdatedStyle = true;
                    m_unselectedTrackerDrawObj.OutdatedStyle = true;
                    InvalidateContent();
                }
            }
        }

        /// <summary>
        /// Gets or sets the padding between the dots.
        /// </summary>
        public Thickness DotsPadding
        {
            get
            {
                return m_dotsPadding;
            }
            set
            {
                if (m_dotsPadding != value)
                {
                    m_dotsPadding = value;
                    m_selectedTrackerDrawObj.OutdatedStyle = true;
                    m_unselectedTrackerDrawObj.OutdatedStyle = true;
                    // Padding changes the total tracker length, so layout is redone rather than
                    // only repainting.
                    UpdateLayout();
                }
            }
        }

        /// <summary>
        /// Returns true if DotsPadding should be serialized.
        /// </summary>
        /// <returns>True if DotsPadding should be serialized..</returns>
        protected bool ShouldSerializeDotsPadding()
        {
            // The default is compared as a DPI-scaled one-pixel thickness, not the raw value 1
            // used by the field initialiser.
            return m_dotsPadding != Constants.DPIScaleThickness(1, 1, 1, 1);
        }

        /// <summary>
        /// Gets the brush definition of the background of the indicator marking the selected page.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UIBrush SelectedIndicator
        {
            get
            {
                // The brush is created lazily, and the handler is attached exactly once when it is
                // created.
                if (m_selectedDot == null)
                {
                    m_selectedDot = new UIBrush();
                    m_selectedDot.PropertyChanged += new UIBrushEventHandler(OnDotBrushChanged);
                }
                return m_selectedDot;
            }
        }

        /// <summary>
        /// Returns true if brush definition of the background of the indicator marking the selected page should be serialized.
        /// </summary>
        /// <returns>True if brush definition of the background of the indicator marking the selected page 
        /// should be serialized.</returns>
        protected bool ShouldSerializeSelectedIndicator()
        {
            // The field is passed as it is and may still be null if the getter has never run.
            return m_baseAppearance.ShouldSerialize(m_selectedDot, "SelectedIndicator");
        }

        /// <summary>
        /// Resets the brush definition of the background of the indicator marking the selected page.
        /// </summary>
        public virtual void ResetSelectedIndicator()
        {
            m_baseAppearance.Reset(m_selectedDot, "SelectedIndicator");
        }

        /// <summary>
        /// Gets the brush definition of the background of the indicator marking the unselected page
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UIBrush UnselectedIndicator
        {
            get
            {
                if (m_unselectedDot == null)
                {
                    m_unselectedDot = new UIBrush();
                    m_unselectedDot.PropertyChanged += new UIBrushEventHandler(OnDotBrushChanged);
                }
                return m_unselectedDot;
            }
        }

        /// <summary>
        /// Resturs true if brush definition of the background of the indicator marking the unselected page should be serialized.
        /// </summary>
        /// <returns>True if brush definition of the background of the indicator marking the unselected page
        /// should be serialized.</returns>
        protected bool ShouldSerializeUnselectedIndicator()
        {
            return m_baseAppearance.ShouldSerialize(m_unselectedDot, "UnselectedIndicator");
        }

        /// <summary>
        /// Resets the brush definition of the background of the indicator marking the unselected page.
        /// </summary>
        public virtual void ResetUnselectedIndicator()
        {
            m_baseAppearance.Reset(m_unselectedDot, "UnselectedIndicator");
        }

        /// <summary>
        /// Invalidates draw objects after background brush change.
        /// </summary>
        /// <param name="sender">Event source.</param>
        /// <param name="e">Event data.</param>
        private void OnDotBrushChanged(object sender, UIBrushEventArgs e)
        {
            // Either brush can affect shared draw state, so both caches are marked stale whatever
            // the sender was.
            m_selectedTrackerDrawObj.OutdatedStyle = true;
            m_unselectedTrackerDrawObj.OutdatedStyle = true;
            InvalidateContent();
        }

        /// <summary>
        /// Invalidates tracker cache after resize of the control.
        /// <param name="newCtrlSize">New control size.</param>
        /// </summary>
        protected override void OnResize(System.Drawing.Size newCtrlSize)
        {
            // Clearing the cached tracker rectangle lets the base recompute it for the new size.
            m_trackerRect = System.Drawing.Rectangle.Empty;
            base.OnResize(newCtrlSize);
        }

        /// <summary>
        /// Calculates the position of the control indicator based on the total number of indicator items and indication of the selected item.
        /// </summary>
        /// <returns>Indicator position.</returns>
        protected override System.Drawing.Rectangle MeasureTracker()
        {
            System.Drawing.Size sz = ContentRectangle.Size;
            int W = sz.Width;
            int H = sz.Height;
            int nMax = this.Maximum;
            System.Drawing.Rectangle rcResult;
            // With no pages the tracker covers the whole content area; OnPaint draws nothing in
            // that case.
            if (nMax <= 0)
            {
                rcResult = new System.Drawing.Rectangle(0, 0, W, H);
            }
            else
            {
                int All;
                if (this.Orientation == System.Windows.Forms.Orientation.Horizontal)
                {
                    // Dots are squares as tall as the content. Example: H = 8, 3 pages, horizontal
                    // padding 2 gives 8*3 + 2*2 = 28 pixels, centred at (W - 28) / 2.
                    All = H * nMax + m_dotsPadding.Horizontal * (nMax - 1);
                    // When All is larger than W, the x offset becomes negative and the row is
                    // clipped on both sides.
                    rcResult = new System.Drawing.Rectangle((W - All) / 2, 0, All, H);
                }
                else
                {
                    All = W * nMax + m_dotsPadding.Vertical * (nMax - 1);
                    rcResult = new System.Drawing.Rectangle(0, (H - All) / 2, W, All);
                }
            }
            return rcResult;
        }
		
		/// <summary>
		/// Renders the control.
		/// </summary>
		/// <param name="e">Draw event data.</param>
		/// <param name="rect">Rectangle to draw in.</param>
		protected override void OnPaint(UIPaintEventArgs e, System.Drawing.Rectangle rect)
		{
			int nMax = this.Maximum;
			if (nMax <= 0)
			{
				return;
			}

			// The cached tracker rectangle is relative to the content, so it is moved into the
			// paint rectangle's coordinates.
			System.Drawing.Rectangle rcTrack = m_trackerRect;
			rcTrack.Offset(rect.X, rect.Y);
			
			// Nothing is drawn unless the dot strip overlaps the clip.
			if (e.Clip.Rectangle.IntersectsWith(rcTrack))
			{
				bool horizontal = this.Orientation == System.Windows.Forms.Orientation.Horizontal;
				System.Drawing.Graphics gr = e.Graphics;
				int size;
				int value = Value;
                int spacing;
				System.Drawing.Point pt = rcTrack.Location;
                int cornerRadius = m_dotsCornerRadius;

				if (horizontal)
				{
					// Dot size comes from the paint rectangle, while MeasureTracker used
					// ContentRectangle, so the two must match in size for the dots to line up.
					size = rect.Height;
                    spacing = size + m_dotsPadding.Horizontal;
				}
				else
				{
					size = rect.Width;
                    spacing = size + m_dotsPadding.Vertical;
				}

                // A negative radius gives round dots: half of an 8 pixel dot is a radius of 4.
                if (cornerRadius < 0)
                {
                    cornerRadius = size / 2;                    
                }

                // draw indicator
                m_selectedTrackerDrawObj.InitDraw(e, SelectedIndicator, m_dotsCornerStyle, cornerRadius);
                // The getters are called here so that both brushes exist before the loop reads the
                // fields directly.
                m_unselectedTrackerDrawObj.InitDraw(e, UnselectedIndicator, m_dotsCornerStyle, cornerRadius);

	            for (int i = 0; i < nMax; ++i)
	            {
	                System.Drawing.Rectangle rcDot = new System.Drawing.Rectangle(pt.X, pt.Y, size, size);
	                // A Value outside 0 to Maximum - 1 leaves every dot unselected.
	                if (i == value)
	                {
	                    m_selectedTrackerDrawObj.Draw(e, m_selectedDot, rcDot);
                    }
	                else
	                {
                        m_unselectedTrackerDrawObj.Draw(e, m_unselectedDot, rcDot);
	                }

                    if (horizontal)
                    {
                        pt.X += spacing;
                    }
                    else
                    {
                        pt.Y += spacing;
                    }
	            }
			}
			
		}

        /// <summary>
        /// Sets the default appearance to the element.
        /// </summary>
        /// <param name="p">Element appearance storage.</param>
        /// <param name="style">Appearance theme.</param>
        internal override void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
        {
            Themes.UIBrushStyle brushStyle = style.AddBrushStyle("SelectedIndicator");
            if (brushStyle != null)
            {
                UIBrush br = brushStyle.Brush;
                // Both themed brushes keep a one-pixel border that is not scaled; the selected dot
                // is dark grey with black and the unselected dot is white with dark grey.
                br.SetBrush(System.Drawing.Color.DarkGray, System.Drawing.Color.Black, 1, false);
                br.DoNotScaleBorders = true;
            }
            brushStyle = style.AddBrushStyle("UnselectedIndicator");
            if (brushStyle != null)
            {
                UIBrush br = brushStyle.Brush;
                br.SetBrush(System.Drawing.Color.White, System.Drawing.Color.DarkGray, 1, false);
                br.DoNotScaleBorders = true;
            }
        }
    }
}
