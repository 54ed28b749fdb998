/*
 * Implements a scroll bar element on top of UIScrollIndicator, with two arrow buttons, a draggable
 * thumb and a clickable track. ArrowButtonsLayout, ButtonSize and ButtonPadding feed two places:
 * OnLayoutUpdated, which places the up and down buttons, and ContentRectangle, which shrinks the
 * track area by the room those buttons take. OnMouseDown hit-tests the down button, then the up
 * button, then the thumb and track, and stores the matching nested handler in m_mouseHandler.
 * Those handlers change Value in their mouse and timer callbacks. OnPaint reads the active handler
 * to highlight the part of the track being paged.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Renvaren.UIElements.Themes;


namespace Renvaren.UIElements
{
    /// <summary>
    /// Adds arrow buttons, track paging, jump-to-click and press-and-hold repeat to the base scroll
    /// indicator; the thumb itself is inherited from the base as a template slot.
    /// </summary>
    public class UIScrollBar : UIScrollIndicator
    {
        public UIScrollBar() : this(Orientation.Horizontal) { }
        /// <summary>
        /// Sets a 20-pixel minimum track size and clears the TransparentMouse flag on the element.
        /// </summary>
        public UIScrollBar(Orientation bOrientation) : base(bOrientation)
        {
            m_minTrackSize = 20;
            this.SetFlags(ElementInternalFlags.TransparentMouse, false);
        }

        #region properties
        /// <summary>
        /// Scales the button size by the horizontal factor only, even for a vertical bar, and
        /// truncates the result: 18 at factor 1.5 gives 27, and at 1.25 gives 22 (22.5 cut down).
        /// Button padding is scaled on both axes before the base scaling runs.
        /// </summary>
        protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
        {
            m_buttonSize = (int)((double)this.m_buttonSize * factor.Width);
            this.m_buttonPadding.Scale(factor.Width, factor.Height);
            base.ScaleElement(factor, specified);
        }

        /// <summary>
        /// The 200 x 20 default is the same for both orientations, so a vertical bar needs an
        /// explicit size.
        /// </summary>
        protected internal override System.Drawing.Size DefaultSize
        {
            get
            {
                return new System.Drawing.Size(200, 20);
            }
        }

        /// <summary>
        /// Chooses where the arrow buttons sit (Edges, Beginning, End or None); both
        /// OnLayoutUpdated and ContentRectangle branch on this field.
        /// </summary>
        ScrollBarArrowButtonsLayout m_ScrollBarArrowButtonsLayout = ScrollBarArrowButtonsLayout.Edges;
        [System.ComponentModel.DefaultValue(ScrollBarArrowButtonsLayout.Edges)]
        public ScrollBarArrowButtonsLayout ArrowButtonsLayout
        {
            get { return m_ScrollBarArrowButtonsLayout; }
            set
            {
                if (m_ScrollBarArrowButtonsLayout != value)
                {
                    // The RecalculateBounds flag is set before UpdateLayout so that the layout
                    // pass sees the bounds as dirty.
                    m_ScrollBarArrowButtonsLayout = value;

                    // set dirty flag
                    this.SetFlags(ElementInternalFlags.RecalculateBounds, true);

                    // layout spin buttons
                    UpdateLayout();
                }
            }
        }

        /// <summary>
        /// Read by OnMouseDown on a track click: Jump creates a JumpMouseHandler that centres the
        /// thumb on the click, and any other value pages by LargeChange.
        /// </summary>
        ScrollBarTrackClickBehavior m_ScrollBarTrackClickBehavior;
        [System.ComponentModel.DefaultValue(ScrollBarTrackClickBehavior.Scroll)]
        public ScrollBarTrackClickBehavior TrackClickBehavior
        {
            get { return m_ScrollBarTrackClickBehavior; }
            set
            {
                if (m_ScrollBarTrackClickBehavior != value)
                {
                    m_ScrollBarTrackClickBehavior = value;
                }
            }
        }

        /// <summary>
        /// Page step used when the track is clicked beside the thumb; zero or negative values are
        /// silently ignored, and only a real change raises OnScrollPropertyChanged.
        /// </summary>
        int m_largeChange = 10;
        [System.ComponentModel.DefaultValue(10)]
        public int LargeChange
        {
            get { return m_largeChange; }
            set
            {
                if (m_largeChange != value && value > 0)
                {
                    m_largeChange = value;
                    OnScrollPropertyChanged(ScrollerPropery.LargeChange);
                }
            }
        }

        /// <summary>
        /// Same rule as LargeChange: only positive, changed values are stored and reported through
        /// OnScrollPropertyChanged.
        /// </summary>
        int m_smallChange = 1;
        [System.ComponentModel.DefaultValue(1)]
        public int SmallChange
        {
            get { return m_smallChange; }
            set
            {
                if (m_smallChange != value && value > 0)
                {
                    m_smallChange = value;
                    OnScrollPropertyChanged(ScrollerPropery.SmallChange);
                }
            }
        }

        /// <summary>
        /// Thickness of each arrow button along the scroll axis, in pixels; it sets the button
        /// extent in OnLayoutUpdated and is subtracted twice from the track in ContentRectangle.
        /// The setter does not validate the value.
        /// </summary>
        int m_buttonSize = 18;
        public int ButtonSize
        {
            get { return m_buttonSize; }
            set
            {
                if (m_buttonSize != value)
                {
                    m_buttonSize = value;
                    UpdateLayout();
                }
            }
        }
        /// <summary>
        /// Compares against 18 scaled by Constants.DPIScaleX, while the field itself starts at a
        /// plain 18.
        /// </summary>
        protected bool ShouldSerializeButtonSize()
        {
            return m_buttonSize != Constants.DPIScaleX(18);
        }

        /// <summary>
        /// Insets around the arrow-button area; which sides apply depends on the layout and
        /// orientation chosen in OnLayoutUpdated and ContentRectangle.
        /// </summary>
        Thickness m_buttonPadding = Thickness.Empty;
        public Thickness ButtonPadding
        {
            get { return m_buttonPadding; }
            set
            {
                if (m_buttonPadding != value)
                {
                    m_buttonPadding = value;
                    UpdateLayout();
                }
            }
        }
        protected bool ShouldSerializeButtonPadding()
        {
            return m_buttonPadding != Thickness.Empty;
        }

        /// <summary>
        /// Interval in milliseconds between repeated steps once a held button or track press has
        /// fired its first timer tick after 300 ms. It is assigned to a Windows Forms Timer
        /// Interval, which must be at least 1.
        /// </summary>
        int m_repeatDelay = 20;
        [System.ComponentModel.DefaultValue(20)]
        public int RepeatDelay
        {
            get
            {
                return m_repeatDelay;
            }
            set
            {
                if (m_repeatDelay != value)
                {
                    m_repeatDelay = value;                    
                }
            }
        }

        /// <summary>
        /// Fills the UpButton slot of m_templates on first read, so OnLayoutUpdated and
        /// OnPaintBackground, which read this property, create the button if it does not exist yet.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UISpinButton UpButton
        {
            get
            {
                if (this.m_templates[(int)ButtonType.UpButton] == null)
                {
                    CreateButton(ButtonType.UpButton);
                }

                return (UISpinButton)m_templates[(int)ButtonType.UpButton];
            }
        }

        /// <summary>
        /// Same lazy creation as UpButton, for the DownButton slot.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UISpinButton DownButton
        {
            get
            {
                if (this.m_templates[(int)ButtonType.DownButton] == null)
                {
                    CreateButton(ButtonType.DownButton);
                }

                return (UISpinButton)m_templates[(int)ButtonType.DownButton];
            }
        }
        /// <summary>
        /// Brush for the track part before the thumb, drawn by OnPaint while a page-up press
        /// (negative ScrollUnits) is active. The getter creates it on demand.
        /// </summary>
        private UIRoundedBrush m_HighTrackHighlight;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UIRoundedBrush HighTrackHighlight
        {
            get
            {
                if (this.m_HighTrackHighlight == null)
                {
                    m_HighTrackHighlight = new UIRoundedBrush();
                }

                return m_HighTrackHighlight;
            }
        }
        /// <summary>
        /// Reads the field directly so that a check for serialization does not create the brush; an
        /// empty brush is not serialized.
        /// </summary>
        protected bool ShouldSerializeHighTrackHighlight()
        {
            return m_HighTrackHighlight != null && !m_HighTrackHighlight.IsEmpty;
        }

        /// <summary>
        /// Brush for the track part after the thumb, drawn while a page-down press (positive
        /// ScrollUnits) is active.
        /// </summary>
        private UIRoundedBrush m_LowTrackHighlight;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public UIRoundedBrush LowTrackHighlight
        {
            get
            {
                if (this.m_LowTrackHighlight == null)
                {
                    m_LowTrackHighlight = new UIRoundedBrush();
                }

                return m_LowTrackHighlight;
            }
        }
        protected bool ShouldSerializeLowTrackHighlight()
        {
            return m_LowTrackHighlight != null && !m_LowTrackHighlight.IsEmpty;
        }

        /// <summary>
        /// Stored as the bar's own ForeColor. Each set also forces both buttons' ForeColor to
        /// Transparent, and reading UpButton and DownButton here creates them if they are missing.
        /// </summary>
        public System.Drawing.Color ArrowsColor
        {
            get
            {
                return this.ForeColor;
            }
            set
            {
                this.ForeColor = value;

                UpButton.ForeColor = System.Drawing.Color.Transparent;

                DownButton.ForeColor = System.Drawing.Color.Transparent;
            }
        }
        protected bool ShouldSerializeArrowsColor()
        {
            return this.ShouldSerializeForeColor();
        }

        #endregion

        /// <summary>
        /// The thumb slot gets a UIScrollThumb built with the current orientation and a lines grip;
        /// every other slot gets a UISpinButton, which the UpButton and DownButton casts depend on.
        /// </summary>
        internal override UIButton OnCreateButton(ButtonType type)
        {
            if (type == ButtonType.Thumb)
            {
                return new UIScrollThumb(Orientation, ScrollBarThumbGripStyle.Lines);
            }
            return new UISpinButton();
        }

        /// <summary>
        /// Places the arrow buttons after the base layout runs. The up button is handled first; the
        /// down button's None branch returns early, and by then the up button has already been
        /// hidden.
        /// </summary>
        protected internal override void OnLayoutUpdated()
        {
            base.OnLayoutUpdated();

            UISpinButton spinButton = UpButton;
            if (spinButton != null)
            {
                // With None the buttons are only hidden; their last m_layout is left as it was.
                if (ArrowButtonsLayout == ScrollBarArrowButtonsLayout.None)
                {
                    spinButton.Visible = false;
                }
                else
                {
                    spinButton.Visible = true;
                    if (this.Orientation == System.Windows.Forms.Orientation.Vertical)
                    {
                        // Edges and Beginning put the up button at the top. End anchors it to the
                        // bottom with an extra m_buttonSize, so it sits one button above the down
                        // button.
                        if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Edges || this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                            spinButton.m_layout = new ElementLayout(
                                HAlignment.Stretch, VAlignment.Top, m_buttonPadding.Left, m_buttonPadding.Top, m_buttonPadding.Right, 0, 0, m_buttonSize);
                        else if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                            spinButton.m_layout = new ElementLayout(
                                HAlignment.Stretch, VAlignment.Bottom, m_buttonPadding.Left, 0, m_buttonPadding.Right, m_buttonPadding.Bottom + m_buttonSize, 0, m_buttonSize);
                        spinButton.AdornmentType = AdornmentType.UpArrow;
                    }
                    else
                    {
                        // Horizontal mirror of the vertical case: left edge for Edges and
                        // Beginning; for End, right-aligned and pushed one button size in from the
                        // right.
                        if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Edges || this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                            spinButton.m_layout = new ElementLayout(
                                HAlignment.Left, VAlignment.Stretch, m_buttonPadding.Left, m_buttonPadding.Top, 0, m_buttonPadding.Bottom, m_buttonSize, 0);
                        else if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                            spinButton.m_layout = new ElementLayout(
                                HAlignment.Right, VAlignment.Stretch, 0, m_buttonPadding.Top, m_buttonPadding.Right + m_buttonSize, m_buttonPadding.Bottom, m_buttonSize, 0);
                        spinButton.AdornmentType = AdornmentType.LeftArrow;
                    }
                    // Records the arrow picked here as the default, so the button has a fixed
                    // baseline adornment for the current orientation.
                    spinButton.DefaultAdornmentType = spinButton.AdornmentType;
                }
            }
            spinButton = DownButton;
            if (spinButton != null)
            {
                if (ArrowButtonsLayout == ScrollBarArrowButtonsLayout.None)
                {
                    spinButton.Visible = false;
                    return;
                }
                spinButton.Visible = true;
                if (this.Orientation == System.Windows.Forms.Orientation.Vertical)
                {
                    // Edges and End put the down button at the far end with the whole padding.
                    // Beginning stacks it under the up button, offset by Top padding plus one
                    // button size.
                    if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Edges || this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                        spinButton.m_layout = new ElementLayout(
                            HAlignment.Stretch, VAlignment.Bottom, m_buttonPadding, new Size(0, m_buttonSize));
                    else if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                        spinButton.m_layout = new ElementLayout(
                            HAlignment.Stretch, VAlignment.Top, m_buttonPadding.Left, m_buttonPadding.Top + m_buttonSize, m_buttonPadding.Right, 0, 0, m_buttonSize);
                    spinButton.AdornmentType = AdornmentType.DownArrow;
                }
                else
                {
                    // Horizontal mirror: right edge for Edges and End; for Beginning, left-aligned
                    // just after the up button.
                    if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Edges || this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                        spinButton.m_layout = new ElementLayout(
                    HAlignment.Right, VAlignment.Stretch, m_buttonPadding, new Size(m_buttonSize, 0));
                    else if (this.m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                        spinButton.m_layout = new ElementLayout(
                            HAlignment.Left, VAlignment.Stretch, m_buttonPadding.Left + m_buttonSize, m_buttonPadding.Top, 0, m_buttonPadding.Bottom, m_buttonSize, 0);
                    spinButton.AdornmentType = AdornmentType.RightArrow;
                }
                spinButton.DefaultAdornmentType = spinButton.AdornmentType;
            }
        }

        /// <summary>
        /// Track rectangle in element coordinates: border, Padding and the space taken by the arrow
        /// buttons are removed. Example, vertical Edges, size 20x200, border offset 1, Padding 2,
        /// button 18, zero button padding: left 3, top 3+18=21, height 200-36-(2+4)=158, width
        /// 20-6=14. No clamping is done, so a bar shorter than its buttons gives a negative size.
        /// </summary>
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override System.Drawing.Rectangle ContentRectangle
        {
            get
            {
                Size size = Size;

                int borderOffset = BorderOffset;

                int left = borderOffset + Padding.Left;
                int top = borderOffset + Padding.Top;

                if (m_ScrollBarArrowButtonsLayout != ScrollBarArrowButtonsLayout.None)
                {
                    if (this.Orientation == System.Windows.Forms.Orientation.Vertical)
                    {
                        if (m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                        {
                            // Both buttons are stacked at the start, so the track begins after the
                            // Top padding and two button lengths; the Bottom padding is not used
                            // in this case.
                            int shift = m_buttonPadding.Top + 2 * m_buttonSize;
                            top += shift;
                            size.Height -= shift;
                        }
                        else if (m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                        {
                            size.Height -= (m_buttonPadding.Bottom + 2 * m_buttonSize);
                        }
                        else
                        {
                            // Edges: one button at each end, so the track starts after one button
                            // and loses two buttons plus vertical padding.
                            top += m_buttonPadding.Top + m_buttonSize;
                            size.Height -= (2 * m_buttonSize + m_buttonPadding.Vertical);
                        }
                    }
                    else
                    {
                        if (m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.Beginning)
                        {
                            int shift = m_buttonPadding.Left + 2 * m_buttonSize;
                            left += shift;
                            size.Width -= shift;
                        }
                        else if (m_ScrollBarArrowButtonsLayout == ScrollBarArrowButtonsLayout.End)
                        {
                            size.Width -= m_buttonPadding.Right + 2 * m_buttonSize;
                        }
                        else
                        {
                            left += m_buttonPadding.Left + m_buttonSize;
                            size.Width -= 2 * m_buttonSize + m_buttonPadding.Horizontal;
                        }
                    }
                }

                // Left and top used a single border offset; the size must lose it on both sides.
                borderOffset *= 2;

                return new Rectangle(left, top, size.Width - (borderOffset + Padding.Horizontal), size.Height - (borderOffset + Padding.Vertical));
            }
        }

        /// <summary>
        /// Fills the background and draws the two arrow buttons inside the border-inset
        /// knobsBounds. The thumb is not drawn here.
        /// </summary>
        protected internal override void OnPaintBackground(UIPaintEventArgs e, System.Drawing.Point p)
        {
            int borderThickness = BorderThickness;
            UIButton curBut;
            UIClip old = UIClip.Empty;
            UIClip oldClip = e.Clip;

            System.Drawing.Rectangle bounds = Bounds;
            System.Drawing.Rectangle knobsBounds = new Rectangle(borderThickness, borderThickness, bounds.Width - 2 * borderThickness, bounds.Height - 2 * borderThickness);

            if (m_actualDrawObjects.HasFill)
            {
                m_actualDrawObjects.FillRectangle(e, bounds, p, true);
            }

            // Clips to the element bounds when the Top, Right or Bottom button padding is more
            // negative than the border thickness, because such padding moves a button past the
            // edge. Example: thickness 1 and Top -2 gives -2 < -1, so the clip is set.
            if ((!m_actualDrawObjects.HasRoundClip && m_buttonPadding.Top < -borderThickness) || 
                (m_buttonPadding.Top < -borderThickness || m_buttonPadding.Right < -borderThickness || m_buttonPadding.Bottom < -borderThickness ))
            {
                old = new UIClip(e, bounds);
                e.SetClip(old);
            }
            
            curBut = UpButton;
            if (curBut != null && curBut.Visible)
            {
                DrawTemplate(e, curBut, knobsBounds, bounds.Location);
            }

            curBut = DownButton;
            if (curBut != null && curBut.Visible)
            {
                DrawTemplate(e, curBut, knobsBounds, bounds.Location);
            }

            // old keeps UIClip.Empty unless the clip branch ran; in that case the saved clip is
            // restored and the temporary region is disposed.
            if (old.Region != null)
            {
                e.SetClip(oldClip);
                old.Region.Dispose();
            }
        }

        /// <summary>
        /// Measures the tracker lazily when its rectangle is still unset (Right is 0).
        /// </summary>
        protected override void OnPaint(UIPaintEventArgs e, System.Drawing.Rectangle rect)
        {
            if (m_trackerRect.Right == 0) m_trackerRect = MeasureTracker();

            // Highlights only during a track page press, i.e. a MouseHandler without an active
            // button.
            if (m_mouseHandler is MouseHandler && ((MouseHandler)m_mouseHandler).IsPageScroll)
            {
                UIRoundedBrush hightlight = null;

                System.Drawing.Rectangle r = rect;

                // Negative units mean paging toward the start, so the area runs from the rect
                // origin to the thumb. Positive units cover from the thumb's far edge to the rect
                // end. Example, horizontal width 150 with tracker X 40 and Right 60: before-thumb
                // width 40; after-thumb X offset 60 and width 90.
                if (!UIBrush.IsNull(m_HighTrackHighlight) && ((MouseHandler)m_mouseHandler).ScrollUnits < 0)
                {
                    hightlight = m_HighTrackHighlight;
                    if (Orientation == Orientation.Horizontal) r.Width = m_trackerRect.X;
                    else r.Height = m_trackerRect.Y;
                }
                if (!UIBrush.IsNull(m_LowTrackHighlight) && ((MouseHandler)m_mouseHandler).ScrollUnits > 0)
                {
                    hightlight = m_LowTrackHighlight;
                    if (Orientation == Orientation.Horizontal)
                    {
                        r.X += m_trackerRect.Right;
                        r.Width = rect.Width - m_trackerRect.Right;
                    }
                    else
                    {
                        r.Y += m_trackerRect.Bottom;
                        r.Height = rect.Height - m_trackerRect.Bottom;
                    }
                }
                
                if (hightlight != null)
                {
                    // The highlight is drawn only when the whole highlight area lies inside the
                    // clip rectangle; a partial repaint skips it.
                    if (e.ClipRectangle.Contains(r))
                    {
                        hightlight.Draw(e, r);
                    }
                }
            }
            base.OnPaint(e, rect);
        }

        /// <summary>
        /// Always reports the event as handled.
        /// </summary>
        internal override bool DoMouseHandle(UIMouseEventArgs e)
        {
            return true;
        }

        /// <summary>
        /// Disabled bars ignore presses. The handler is cleared first, so a press that hits nothing
        /// active leaves m_mouseHandler null.
        /// </summary>
        protected override void OnMouseDown(UIMouseEventArgs e)
        {
            if (!this.Enabled) return;

            UIElement curBut;
            System.Drawing.Point pnt = e.Location;

            int scrollUnits = 0;

            m_mouseHandler = null;
            // The down button is tested before the up button; if their bounds overlap, the down
            // button wins.
            curBut = m_templates[(int)ButtonType.DownButton];
            if (curBut != null && curBut.IsEnabledVisible)
            {
                System.Drawing.Rectangle r = curBut.Bounds;
                if (r.Contains(pnt))
                {
                    m_mouseHandler = new MouseHandler(this, m_trackerRect.Size, (UIButton)curBut, ButtonType.DownButton);
                }
            }

            if (m_mouseHandler == null)
            {
                curBut = m_templates[(int)ButtonType.UpButton];
                if (curBut != null && curBut.IsEnabledVisible)
                {
                    System.Drawing.Rectangle r = curBut.Bounds;
                    if (r.Contains(pnt))
                    {
                        m_mouseHandler = new MouseHandler(this, m_trackerRect.Size, (UIButton)curBut, ButtonType.UpButton);
                    }
                }
            }

            if (m_mouseHandler == null)
            {
                curBut = m_templates[(int)ButtonType.Thumb];
                if (curBut != null && curBut.IsEnabledVisible)
                {
                    // Thumb bounds are relative to the content rectangle, so the press point is
                    // shifted into that space. Buttons are tested in element space. Example,
                    // vertical with content top 21: a press at Y 30 becomes 9, and a thumb top of
                    // 40 makes it a page-up of -LargeChange.
                    System.Drawing.Rectangle orect = this.ContentRectangle;
                    System.Drawing.Rectangle r = curBut.Bounds;
                    pnt.Offset(-orect.X,-orect.Y);
                    if (Orientation == System.Windows.Forms.Orientation.Vertical)
                    {
                        if (pnt.Y < r.Top)
                        {
                            scrollUnits = -this.LargeChange;
                        }
                        else if (pnt.Y < r.Bottom)
                        {
                            m_mouseHandler = new UIScrollIndicator.ThumbMouseHandler(this, m_trackerRect);							
                        }
                        else
                        {
                            scrollUnits = this.LargeChange;
                        }
                    }
                    else
                    {
                        if (pnt.X < r.Left)
                        {
                            scrollUnits = -this.LargeChange;
                        }
                        else if (pnt.X < r.Right)
                        {
                            m_mouseHandler = new UIScrollIndicator.ThumbMouseHandler(this, m_trackerRect);
                        }
                        else
                        {
                            scrollUnits = this.LargeChange;
                        }
                    }

                    // track bar has been clicked out of the thumb
                    if (m_mouseHandler == null)
                    {
                        if (m_ScrollBarTrackClickBehavior == ScrollBarTrackClickBehavior.Jump)						
                        {
                            m_mouseHandler = new UIScrollBar.JumpMouseHandler(this, m_trackerRect);
                        }
                        else 
                        {
                            m_mouseHandler = new MouseHandler(this, m_trackerRect.Size, scrollUnits);
                        }
                    }
                }
            }

            // Runs after m_mouseHandler is chosen.
            base.OnMouseDown(e);
        }

        /// <summary>
        /// Sets this element's Padding to 2, then a grey-bordered control-coloured background with
        /// unscaled borders. After that, p is rebound to each sub-style so the UpButton, DownButton
        /// and Thumb appearances are edited in turn.
        /// </summary>
        internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
        {
            Padding = new Renvaren.UIElements.Thickness(2);

            p.Background.BackColor = style.Colors.Control;
            p.Background.BorderThickness = 1;
            p.Background.DoNotScaleBorders = true;
            p.Background.BorderColor = System.Drawing.Color.DarkGray;

            UIStyle compl;

            if ((compl = style.AddElementStyle("UpButton")) != null)
            {
                p = compl.UIBaseAppearance;
                UIAppearance.ResetBrush(p.Normal);
                UIAppearance.SetForeColor(ref p.Pressed, System.Drawing.Color.White);
                UIAppearance.SetForeColor(ref p.Disabled, System.Drawing.Color.Gray);
            }
            if ((compl = style.AddElementStyle("DownButton")) != null)
            {
                p = compl.UIBaseAppearance;
                UIAppearance.ResetBrush(p.Normal);
                UIAppearance.SetForeColor(ref p.Pressed, System.Drawing.Color.White);
                UIAppearance.SetForeColor(ref p.Disabled, System.Drawing.Color.Gray);
            }

            if ((compl = style.AddElementStyle("Thumb")) != null)
            {
                p = compl.UIBaseAppearance;
                compl.m_roundedCornerRadius = 2;
                UIAppearance.SetBrush(ref p.Normal, System.Drawing.Color.White, System.Drawing.Color.Gray, 1);
                UIAppearance.SetBrush(ref p.Disabled, System.Drawing.Color.LightGray, System.Drawing.Color.Gray, 1);
                p.Normal.m_brush.DoNotScaleBorders = true;
                p.Disabled.m_brush.DoNotScaleBorders = true;
            }
        }

        /// <summary>
        /// Handles a track press in Jump mode by moving the thumb so its centre lands on the press
        /// point, then continues as a thumb drag from there.
        /// </summary>
        private class JumpMouseHandler : ThumbMouseHandler
        {
            private System.Drawing.Rectangle m_trackerRect;

            public JumpMouseHandler(UIScrollBar ctrl,System.Drawing.Rectangle trackerRect)
                : base(ctrl, trackerRect)
            {
                m_trackerRect = trackerRect;
            }

            public override void ProcessMouseDown(UIMouseEventArgs e)
            {
                int pos;
                if (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical)
                {
                    System.Drawing.Point pnt = e.Location;
                    // Subtracting half the tracker length centres the thumb on the pointer.
                    // Example, vertical: press at Y 100, content top 21, tracker height 30 gives
                    // 100-21-15=64, which CalculatePosition turns into a Value.
                    pos = pnt.Y - m_scroller.ContentRectangle.Top - m_trackerRect.Height / 2;
                }
                else 
                {
                    pos = e.Location.X - m_scroller.ContentRectangle.Left - m_trackerRect.Width / 2;
                }

                m_scroller.Value = this.CalculatePosition(pos);
                base.ProcessMouseDown(e);

                // Update runs before m_trackerRect is read back, so the copy is taken after the
                // element has handled the new Value. downPosition is then reset to the thumb's new
                // origin so a following drag starts from where the thumb landed.
                m_scroller.Update();
                m_trackerRect = m_scroller.m_trackerRect;
                this.downPosition = (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical) ? m_trackerRect.Y : m_trackerRect.X;
            }
        }

        /// <summary>
        /// Serves two modes: button mode, where m_activeTmp is the pressed arrow, and page mode,
        /// where m_activeTmp is null and scroll units are plus or minus LargeChange. Both step
        /// Value through a timer while the mouse is held.
        /// </summary>
        private class MouseHandler : Renvaren.UIElements.UIBaseScroller.IMouseHandler
        {            
            private UIButton m_activeTmp;
            private ButtonType m_buttonType;
            private System.Windows.Forms.Timer m_timer;
            private System.Drawing.Point m_mousePos;
            private int m_thumbOffset;
            private int m_scrollUnits;
            /// <summary>
            /// 0 until the first timer step runs; then it becomes 1 and the interval switches from
            /// 300 ms to RepeatDelay.
            /// </summary>
            private int m_timerState;

            public MouseHandler(UIScrollBar ctrl, System.Drawing.Size trackerSize, int scrollUnits)
                : base(ctrl, trackerSize)
            {                
                m_activeTmp = null;
                m_scrollUnits = scrollUnits;
                m_buttonType = ButtonType.Thumb;
            }

            public MouseHandler(UIScrollBar ctrl, System.Drawing.Size trackerSize,UIButton activeTmp, ButtonType type)
                : base(ctrl,trackerSize)
            {
                m_activeTmp = activeTmp;
                m_buttonType = type;
                m_scrollUnits = 0;
            }

            public bool IsPageScroll
            {
                get
                {
                    return (m_activeTmp == null);
                }
            }

            public int ScrollUnits
            {
                get
                {
                    return m_scrollUnits;
                }
            }

            /// <summary>
            /// Stops repeating and releases the timer, clears the pressed look of the button, and
            /// repaints the whole bar so any track highlight disappears.
            /// </summary>
            public override void ProcessMouseUp(UIMouseEventArgs e)
            {
                if (m_timer != null)
                {
                    m_timer.Dispose();
                    m_timer = null;
                }

                if (m_activeTmp != null) m_activeTmp.Check = false;                

                this.m_scroller.Invalidate();
            }

            /// <summary>
            /// An up press steps -1 and a down press steps +1; any other button type only records
            /// the pointer's offset from the button origin for ProcessMouseMove. Page mode starts a
            /// timer only when its units are non-zero.
            /// </summary>
            public override void ProcessMouseDown(UIMouseEventArgs e)
            {
                m_mousePos = e.Location;

                if (m_activeTmp != null)
                {   
                    if (m_activeTmp != null)
                    {
                        m_activeTmp.Check = true;   
                        m_scroller.Invalidate(m_activeTmp.Bounds);
                    }

                    if(m_buttonType == ButtonType.UpButton)
                    {
                        m_scrollUnits = -1;
                        m_timer = new System.Windows.Forms.Timer();
                    }
                    else if(m_buttonType == ButtonType.DownButton)
                    {
                        m_scrollUnits = 1;
                        m_timer = new System.Windows.Forms.Timer();
                    }
                    else 
                    {   
                        System.Drawing.Point pnt = m_activeTmp.Location;
                        m_thumbOffset = (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical) ? (m_mousePos.Y - pnt.Y) : (m_mousePos.X - pnt.X);
                    }
                }                
                else if (m_scrollUnits != 0)
                {
                    m_timer = new System.Windows.Forms.Timer();
                }

                // One step is applied at once, then the timer waits 300 ms. Holding down for a
                // second with RepeatDelay 20 gives a step at press time, one at 300 ms, then one
                // about every 20 ms.
                if (m_timer != null)
                {
                    m_scroller.Value += m_scrollUnits;
                    m_timer.Interval = 300;
                    m_timer.Tick += new EventHandler(OnTimerTick);
                    m_timer.Enabled = true;
                }

                m_scroller.Update();
            }

            /// <summary>
            /// The timer keeps running while steps are skipped. A button repeats only while the
            /// last pointer position is inside it. A page press stops once the thumb has reached
            /// the pointer, but resumes if the pointer moves beyond it again.
            /// </summary>
            void OnTimerTick(object sender, EventArgs e)
            {
                if (m_activeTmp != null)
                {
                    if (!m_activeTmp.Bounds.Contains(m_mousePos))
                    {
                        return;
                    }
                }
                else if (m_buttonType == ButtonType.Thumb)
                {
                    // m_mousePos is in element space and the thumb bounds are in content space, so
                    // the pointer is shifted the same way as in OnMouseDown.
                    System.Drawing.Rectangle orect = m_scroller.ContentRectangle;
                    System.Drawing.Rectangle r = ((UIScrollBar)m_scroller).Thumb.Bounds;
                    System.Drawing.Point pnt = m_mousePos;
                    pnt.Offset(-orect.X, -orect.Y);

                    if (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical)
                    {
                        if (m_scrollUnits < 0 && pnt.Y > r.Top) return;
                        if (m_scrollUnits > 0 && pnt.Y < r.Bottom) return;
                    }
                    else
                    {
                        if (m_scrollUnits < 0 && pnt.X > r.Left) return;
                        if (m_scrollUnits > 0 && pnt.X < r.Right) return;
                    }
                }
                m_scroller.Value += m_scrollUnits;

                // The interval drops to RepeatDelay only after the first step that actually runs;
                // skipped ticks keep the 300 ms wait.
                if (m_timerState == 0)
                {
                    m_timerState = 1;
                    m_timer.Interval = ((UIScrollBar)m_scroller).RepeatDelay;
                }
            }

            /// <summary>
            /// Always refreshes m_mousePos, which OnTimerTick tests against. For a thumb drag it
            /// keeps the recorded grab offset and maps the thumb's new origin to a Value.
            /// </summary>
            public override void ProcessMouseMove(UIMouseEventArgs e)
            {
                m_mousePos = e.Location;

                if (m_activeTmp != null && m_buttonType == ButtonType.Thumb)
                {
                    System.Drawing.Rectangle r = m_activeTmp.Bounds;

                    if (m_scroller.Orientation == System.Windows.Forms.Orientation.Vertical)
                    {
                        r.Y = m_mousePos.Y - m_thumbOffset;
                        m_scroller.Value = this.CalculatePosition(r.Y);
                    }
                    else
                    {
                        r.X = m_mousePos.X - m_thumbOffset;
                        m_scroller.Value = this.CalculatePosition(r.X);
                    }
                }
            }
        }

    }
}
