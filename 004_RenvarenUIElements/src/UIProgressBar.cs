/*
 * Draws a progress indicator on top of a label. A value is kept between a minimum and a maximum
 * and drawn as a filled bar, or, in the two marquee styles, as a marker that a timer moves by Step
 * on each tick. Painting goes from OnPaint through the margins, background, padding and border
 * into OnDrawBar. OnDrawBar picks the corner rounding and clip, then hands the bar rectangle to
 * the block, continuous or marquee drawing routines. Value changes go through InvalidateChange,
 * which repaints only the area between the old and new bar when text is hidden. The cached display
 * text is set to null whenever value, minimum or maximum changes, so DisplayText rebuilds it on
 * the next read.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.Xml.Serialization;

using Renvaren.UI;
using Renvaren.UIElements.Themes;
using CStr = Renvaren.UIElements.Constants;

namespace Renvaren.UIElements
{
	/// <summary>Represents a ProgressBar control.</summary>
	public class UIProgressBar : UILabel
	{
		#region public
		/// <summary>Initializes a new instance of the <see cref="UIProgressBar" /> class.</summary>
		public UIProgressBar()
		{
			SetFlags(ElementInternalFlags.ClipRoundedBounds | ElementInternalFlags.TransparentMouse,
				ElementInternalFlags.IsFocusable | ElementInternalFlags.AutoSizeMode | ElementInternalFlags.ClipContent | ElementInternalFlags.TransparentMouse | ElementInternalFlags.ClipRoundedBounds);

			// Placeholder 0 receives the filled fraction, so the default format shows a
			// whole-number percentage; for example, value 37 in the range 0..100 gives 0.37.
			this.TextFormat = "{0:P0}";
		}
		/// <summary>Handling of destroying Progress.</summary>		
		/// <param name="disposing">Value of true if the control is disposing.</param>
		protected override void Dispose(bool disposing)
		{
			// Managed resources are released only on an explicit dispose. Each field is set to
			// null after release, so a repeated call skips it.
			if(disposing)
			{
				if(m_progressBackground != null)
				{
					m_progressBackground.Dispose();
					m_progressBackground = null;
				}
				if(m_progressFill != null)
				{
					m_progressFill.Dispose();
					m_progressFill = null;
				}
				if(m_progressBackgroundDrawObj != null)
				{
					// The draw objects are cleared with Empty rather than disposed before their
					// references are dropped.
					m_progressBackgroundDrawObj.Empty();
					m_progressBackgroundDrawObj = null;
				}
				if(m_progressFillDrawObj != null)
				{
					m_progressFillDrawObj.Empty();
					m_progressFillDrawObj = null;
				}
				if(_marqueeTimer != null)
				{
					// Disabling the timer first stops further ticks, each of which would call
					// PerformStep, before the timer is released.
					_marqueeTimer.Enabled = false;
					_marqueeTimer.Dispose();
					_marqueeTimer = null;
				}
				if(_usefulRegion != null)
				{
					_usefulRegion.Dispose();
					_usefulRegion = null;
				}
			}
			// The base class is disposed whether or not disposing is true.
			base.Dispose(disposing);
		}
		/// <summary>Get or set the orientation of progress bar.</summary>
		[DefaultValue(System.Windows.Forms.Orientation.Horizontal)]
		public System.Windows.Forms.Orientation Orientation
		{
			get { return m_orientation; }
			set
			{
				// Like the other appearance setters, this one repaints only when the value
				// actually changes, so assigning the same value causes no redraw.
				if(m_orientation != value)
				{
					m_orientation = value;
					Invalidate();
				}
			}
		}
		/// <summary>Get the text which will be displayed.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string DisplayText
		{
			get
			{
				// The text is built lazily and cached. Value, Minimum, Maximum, Increment and
				// PerformStep set the cache to null, which forces a rebuild here.
				if(m_displayText == null)
				{
					// An empty range, where minimum equals maximum, counts as full and shows 100
					// percent instead of dividing by zero.
					float percentage = 1f;
					// For example, minimum 20, maximum 220 and value 70 give (70-20)/(220-20) =
					// 0.25.
					if(m_minimum != m_maximum)
						percentage = ((float)(m_value - m_minimum)) / ((float)(m_maximum - m_minimum));
                    // The format arguments are, in order, the fraction, the value, the minimum and
                    // the maximum, so a format of "{1}/{3}" would show 70/220.
                    if (this.TextFormat != null)
                        m_displayText = string.Format(this.TextFormat, percentage, m_value, m_minimum, m_maximum);
                    else
                        m_displayText = string.Format("{0:P0}", percentage);
				}
				return m_displayText;
			}
		}
		/// <summary>Get or set the text displayed in the element.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), XmlIgnore] 
		public override string Text { get { return this.DisplayText; } set { } }
		/// <summary>Gets or sets the text format to draw "{0}, {1}, {2}, {3}" placeholders.</summary>
		[DefaultValue("{0:P0}")]
		public override string TextFormat { get { return base.TextFormat; } set { base.TextFormat = value; } }
		/// <summary>Gets or sets the margins of the bar, using a Thickness value.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Thickness BarMargins
		{
			get { return m_BarMargins; }
			set
			{
				if (m_BarMargins != value)
				{
					m_BarMargins = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the BarMargins property should persist.</summary>
		protected virtual bool ShouldSerializeBarMargins() { return m_BarMargins != Thickness.Empty; }
		/// <summary>Resets the BarMargins property to its default value.</summary>
		public virtual void ResetBarMargins() { BarMargins = Thickness.Empty; }
		/// <summary>Gets or sets the inside margin of the Bar value, using a Thickness value.</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Thickness BarPadding
		{
			get { return m_BarPadding; }
			set
			{
				if (m_BarPadding != value)
				{
					m_BarPadding = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the BarPadding property should persist.</summary>
		protected virtual bool ShouldSerializeBarPadding() { return m_BarPadding.All != CStr.DPIScaleX(1); }
		/// <summary>Resets the BarPadding property to its default value.</summary>
		public virtual void ResetBarPadding() { BarPadding = new Thickness(CStr.DPIScaleX(1)); }
		/// <summary>Gets or sets whether the progress bar displays from right to left rather than from left to right.</summary>
		[DefaultValue(false)]
		public bool RightToLeft
		{
			get { return _rightToLeft; }
			set
			{
				if(_rightToLeft != value)
				{
					_rightToLeft = value;
					Invalidate();
				}
			}
		}	

		#region ProgressBackground
		/// <summary>Gets the brush used to draw the progress background.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)] 
		public UIBrush ProgressBackground
		{
			get
			{
				// The brush is created on first access, and its PropertyChanged is wired to
				// OnBrushPropertyChanged, so edits to the brush mark the draw object dirty and
				// repaint. OnPaint reads this getter, which guarantees the brush exists during
				// drawing.
				if (m_progressBackground == null)
				{
					m_progressBackground = new UIBrush();
					m_progressBackground.PropertyChanged += new UIBrushEventHandler(OnBrushPropertyChanged);
				}
				return m_progressBackground;
			}
		}
		/// <summary>Gets a value indicating whether the ProgressBackground property should persist.</summary>
        protected bool ShouldSerializeProgressBackground() { return m_baseAppearance.ShouldSerialize(m_progressBackground, "ProgressBackground"); }
		/// <summary>Resets the ProgressBackground property to its default value.</summary>
		public virtual void ResetProgressBackground() { m_baseAppearance.Reset(m_progressBackground, "ProgressBackground"); }
		#endregion
		#region ProgressFill
		/// <summary>Gets the brush used to draw the progress fill.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)] 
		public UIBrush ProgressFill
		{
			get
			{
				// Created lazily like the background brush and wired to the same change handler.
				if (m_progressFill == null)
				{
					m_progressFill = new UIBrush();
					m_progressFill.PropertyChanged += new UIBrushEventHandler(this.OnBrushPropertyChanged);
				}
				return m_progressFill;
			}
		}
		/// <summary>Gets a value indicating whether the ProgressFill property should persist.</summary>
        protected bool ShouldSerializeProgressFill() { return m_baseAppearance.ShouldSerialize(m_progressFill, "ProgressFill"); }
		/// <summary>Resets the ProgressFill property to its default value.</summary>
		public virtual void ResetProgressFill() { m_baseAppearance.Reset(m_progressFill, "ProgressFill"); }
		#endregion
		#region ProgressCornerRadius
		/// <summary>Determines the radius of circular corners to apply to the drawing of UIProgressBar object.</summary>
		[DefaultValue(0)]
		public int ProgressCornerRadius
		{
			get { return m_progressCornerRadius; }
			set
			{
				if (m_progressCornerRadius != value)
				{
					// The radius is stored as a short, so the cast truncates any value outside the
					// short range.
					m_progressCornerRadius = (short)value;
					// Only the background draw object is marked here. It is created lazily in
					// OnPaint, so when it does not exist yet there is nothing to refresh.
					if (m_progressBackgroundDrawObj != null)
						m_progressBackgroundDrawObj.m_flags |= Internals.DrawObjects.Flags.RoundParamsDirty;
					Invalidate();
				}
			}
		}	
		/// <summary>Gets or sets the ProgressCornerStyles.</summary>
		[DefaultValue(Renvaren.Drawing.RoundedCornerStyles.TopLeft | Renvaren.Drawing.RoundedCornerStyles.TopRight | Renvaren.Drawing.RoundedCornerStyles.BottomRight | Renvaren.Drawing.RoundedCornerStyles.BottomLeft)]
		public Renvaren.Drawing.RoundedCornerStyles ProgressCornerStyles
		{
			get { return m_progressCornerStyles; }
			set
			{
				if (m_progressCornerStyles != value)
				{
					m_progressCornerStyles = value;
					// The round parameters of the background depend on the corner styles, so they
					// are marked for recalculation.
					if (m_progressBackgroundDrawObj != null)
						m_progressBackgroundDrawObj.m_flags |= Internals.DrawObjects.Flags.RoundParamsDirty;
					Invalidate();
				}
			}
		}
		#endregion

		/// <summary>Gets or sets whether the progress bar should show a textual representation of its progress.</summary>
		[DefaultValue(true)]
		public bool ShowText
		{
			get { return m_showText; }
			set
			{
				if(m_showText != value)
				{
					m_showText = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets or sets the type of bar used by the progress bar.</summary>
		public ProgressBarBarStyle BarStyle
		{
			get { return _barStyle; }
			set
			{
				if(_barStyle != value)
				{
					_barStyle = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the BarStyle property should persist.</summary>
		protected virtual bool ShouldSerializeBarStyle() { return _barStyle != ProgressBarBarStyle.Continuous; }
		/// <summary>Gets or sets the current position of progress reported by the progress bar.</summary>
		[DefaultValue(0)]
		public int Value
		{
			get { return m_value; }
			set
			{
				// Out-of-range values are clamped rather than rejected. With range 0..100, setting
				// 150 stores 100 and setting -5 stores 0.
				if(value < m_minimum)
					value = m_minimum;
				else if(value > m_maximum)
					value = m_maximum;

				// Only a real change clears the cached text and repaints. The previous position is
				// passed so InvalidateChange can limit the repaint to the changed part.
				if(m_value != value)
				{
					int oldPos = m_value;
					m_displayText = null;
					m_value = value;

					InvalidateChange(oldPos);
				}
			}
		}
		/// <summary>Gets or sets the maximum value of the range of the control.</summary>
		[DefaultValue(100)]
		public int Maximum
		{
			get { return m_maximum;	 }
			set
			{
				// A maximum below the minimum is raised to the minimum, so the range never
				// inverts.
				if(value < m_minimum)
					value = m_minimum;

				if(m_maximum != value)
				{
					m_maximum = value;
					m_displayText = null;
					// Reassigning Value runs its clamp again against the new bounds; for example,
					// value 80 with a new maximum of 50 becomes 50. The full Invalidate follows
					// because every bar length scales with the range.
					Value = m_value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets or sets the minimum value of the range of the control.</summary>
		[DefaultValue(0)]
		public int Minimum
		{
			get { return m_minimum; }
			set
			{
				// A minimum above the maximum is lowered to the maximum, keeping minimum less than
				// or equal to maximum.
				if(value > m_maximum)
					value = m_maximum;

				if(m_minimum != value)
				{
					m_minimum = value;
					m_displayText = null;
					// Value is clamped again into the new range; for example, value 10 with a new
					// minimum of 30 becomes 30.
					Value = m_value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets or sets the amount by which to increment the current Value property when the PerformStep method is called.</summary>
		[DefaultValue(10)]
		public int Step
		{
			get { return m_step; }
			// Step is not checked. A negative step moves the value or marquee backward, and zero
			// leaves them in place.
			set { m_step = value; }
		}
		/// <summary>Gets or sets the direction and speed of marquee.</summary>
		public ProgressBarMarqueeStyle MarqueeStyle
		{
			get { return _marqueeStyle; }
			set
			{
				if(_marqueeStyle != value)
				{
					_marqueeStyle = value;
					Invalidate();
				}
			}
		}	
		/// <summary>Gets a value indicating whether the MarqueeStyle property should persist.</summary>
		protected virtual bool ShouldSerializeMarqueeStyle() { return _marqueeStyle != ProgressBarMarqueeStyle.Move; }
		/// <summary>Gets or sets the width of marquee when BarStyle is MarqueeContinuous ProgressBarMarqueeStyle.</summary>
		public int MarqueeWidth
		{
			get { return _marqueeWidth; }
			set
			{
				// A width of zero or less throws instead of being clamped, unlike the block sizes
				// below, which are clamped silently.
				if(value < 1)
					throw new ArgumentOutOfRangeException("MarqueeWidth", "Value of '" + value.ToString() + "' is not valid for 'MarqueeWidth'. 'MarqueeWidth' must be greater than or equal to 1.");
			
				if(_marqueeWidth != value)
				{
					_marqueeWidth = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the MarqueeWidth property should persist.</summary>
		protected virtual bool ShouldSerializeMarqueeWidth() { return _marqueeWidth != CStr.DPIScaleX(20); }
		/// <summary>Gets or sets the width of block.</summary>
		public int BarBlockWidth
		{
			get { return _barBlockWidth; }
			set
			{
				// The block width is clamped to at least 2 pixels instead of throwing.
				if(value < 2)
					value = 2;
				if(_barBlockWidth != value)
				{
					_barBlockWidth = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the BarBlockWidth property should persist.</summary>
		protected virtual bool ShouldSerializeBarBlockWidth() { return _barBlockWidth != CStr.DPIScaleX(10); }
		/// <summary>Gets or sets the space between two blocks.</summary>
		public int BarBlockSpace
		{
			get { return _barBlockSpace; }
			set
			{
				// The gap between blocks is clamped to at least 1 pixel.
				if(value < 1)
					value = 1;
				if(_barBlockSpace != value)
				{
					_barBlockSpace = value;
					Invalidate();
				}
			}
		}
		/// <summary>Gets a value indicating whether the BarBlockSpace property should persist.</summary>
		protected virtual bool ShouldSerializeBarBlockSpace() { return _barBlockSpace != CStr.DPIScaleX(2); }
		/// <summary>Gets or sets the count of block in marquee when BarStyle is MarqueeBlocks.</summary>
		[DefaultValue(3)]
		public int MarqueeBlockCount
		{
			get { return _marqueeBlockCount; }
			set
			{
				// A marquee must have at least one block; smaller counts throw.
				if(value < 1)
					throw new ArgumentOutOfRangeException("MarqueeBlockCount", "Value of '" + value.ToString() + "' is not valid for 'MarqueeBlockCount'. 'MarqueeBlockCount' must be greater than or equal to 1.");
			
				if(_marqueeBlockCount != value)
				{
					_marqueeBlockCount = value;
					Invalidate();
				}
			}
		}
		/// <summary>Specifies the interval, in milliseconds, at which to increment the progress bar. The default value is 100.</summary>
		[DefaultValue(100)]
		public int MarqueeAnimationSpeed
		{
			// Reading goes through MarqueeTimer, which creates the timer with a 100 ms interval if
			// none exists, so the getter returns a live timer's interval.
			get { return MarqueeTimer.Interval; }
			set
			{
				// The comparison reads through MarqueeTimer first, so _marqueeTimer is guaranteed
				// to be non-null when the next line assigns to it directly.
				if(MarqueeTimer.Interval != value)
					_marqueeTimer.Interval = value;
			}
		}

		/// <summary>Advances the current position of the progress bar by a specified amount.</summary>
		public void Increment(int value)
		{
			// In the marquee styles the value is not drawn, so Increment does nothing there;
			// PerformStep advances the marquee instead.
			if(_barStyle != ProgressBarBarStyle.MarqueeBlocks && _barStyle != ProgressBarBarStyle.MarqueeContinuous)
			{
				int oldPos = m_value;
				// The sum is clamped after the addition. For example, value 95 plus 10 in 0..100
				// ends at 100, and negative amounts stop at the minimum.
				m_value += value;
				if(m_value < m_minimum)
					m_value = m_minimum;
				else if(m_value > m_maximum)
					m_value = m_maximum;

				m_displayText = null;
				InvalidateChange(oldPos);
			}
		}

		/// <summary>Advances the current position of the progress bar by the amount of the Step property.</summary>
		public void PerformStep()
		{
			// PerformStep has two roles: in the marquee styles it moves the marker, and otherwise
			// it adds Step to Value.
			int oldPosition = m_value;
			if(_barStyle == ProgressBarBarStyle.MarqueeBlocks || _barStyle == ProgressBarBarStyle.MarqueeContinuous)
			{
				// The inner bar area sets the wrap bounds and is also the fallback repaint area.
				Rectangle barRect = this.GetBarRectangle();
				Rectangle oldRect = Rectangle.Empty, newRect = Rectangle.Empty;
				int width = _marqueeWidth;
				int areaSize = (m_orientation == System.Windows.Forms.Orientation.Horizontal) ? barRect.Width : barRect.Height;
				bool showText = m_showText;

				// When text is hidden, the marker's current rectangle is captured before it moves,
				// so only the swept area needs repainting. If the marker cannot be one rectangle
				// (MoveInside wrapping across the end), showText is forced true, which leaves the
				// whole bar area to be invalidated.
				if(!showText)
					if(!GetMarqueeBarRectangle(barRect, ref oldRect))
						showText = true;

				// In MarqueeBlocks the marker length is its blocks plus the gaps between them; for
				// example, 3 blocks of width 10 with spacing 2 give 2*12+10 = 34.
				if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
					width = (((_marqueeBlockCount - 1) * (_barBlockWidth + _barBlockSpace)) + _barBlockWidth);
				// The position moves by Step in the current direction, which is +1 or -1 and flips
				// only in the bounce styles.
				_marqueePosition += m_step * _marqueeDirection;
				switch(_marqueeStyle)
				{
					// Move lets the marker leave the view completely, then jumps by the area plus
					// the marker width so it re-enters from the other side. With area 100 and
					// width 20, position 105 becomes 105-120 = -15.
					case ProgressBarMarqueeStyle.Move :
						if(_marqueePosition >= areaSize)
							_marqueePosition = _marqueePosition - (areaSize + width);
						else if(_marqueePosition <= -width)
							_marqueePosition = _marqueePosition + (areaSize + width);
						break;
					// MoveInside wraps by the area only, so the marker can straddle the end and is
					// then drawn in two pieces by DoDrawMarquee; position 104 in area 100 becomes
					// 4.
					case ProgressBarMarqueeStyle.MoveInside :
						if(_marqueePosition >= areaSize)
							_marqueePosition = _marqueePosition - areaSize;
						else if(_marqueePosition < 0)
							_marqueePosition = _marqueePosition + areaSize;
						break;
					// Bounce reverses direction once the marker has passed an edge and pins the
					// position to that edge. With width 20, position -25 becomes -20; in area 100,
					// position 105 becomes 100.
					case ProgressBarMarqueeStyle.Bounce :
						if(_marqueePosition < -width)
						{
							_marqueeDirection = _marqueeDirection * -1;
							_marqueePosition = _marqueePosition - (width + _marqueePosition);
						}
						else if(_marqueePosition >= areaSize)
						{
							_marqueeDirection = _marqueeDirection * -1;
							_marqueePosition = _marqueePosition + (0 - (_marqueePosition - areaSize));
						}
						break;
					// BounceInside keeps the whole marker inside the area. A negative position is
					// mirrored, so -4 becomes 4. An overrun is pulled back until the far end
					// touches the edge, so position 85 with width 20 in area 100 becomes 80.
					case ProgressBarMarqueeStyle.BounceInside :
						if(_marqueePosition < 0)
						{
							_marqueeDirection = _marqueeDirection * -1;
							_marqueePosition = _marqueePosition * -1;
						}
						else if(_marqueePosition + width >= areaSize)
						{
							_marqueeDirection = _marqueeDirection * -1;
							_marqueePosition = _marqueePosition - (_marqueePosition + width - areaSize); 
						}
						break;				
				}
				// The new rectangle is taken after the move. The repaint area below is the
				// bounding box of the old and new marker rectangles.
				if(!showText)
					if(!GetMarqueeBarRectangle(barRect, ref newRect))
						showText = true;

				if(!showText)
				{
					barRect.X = newRect.X < oldRect.X ? newRect.X : oldRect.X;
					barRect.Y = newRect.Y < oldRect.Y ? newRect.Y : oldRect.Y;
					barRect.Width = (newRect.Right > oldRect.Right ? newRect.Right : oldRect.Right) - barRect.X;
					barRect.Height = (newRect.Bottom > oldRect.Bottom ? newRect.Bottom : oldRect.Bottom) - barRect.Y;
				}
				// Marquee steps never touch Value or the cached text, and they leave the method
				// here.
				Invalidate(barRect);
				return;
			}

			// Outside the marquee styles this matches Increment(Step), clamped to the range.
			m_value += m_step;

			if(m_value < m_minimum)
				m_value = m_minimum;
			else if(m_value > m_maximum)
				m_value = m_maximum;

			m_displayText = null;
			InvalidateChange(oldPosition);
		}

		/// <summary>Gets an System.Windows.Forms.Timer control for progress bar marquee animation.</summary>
		private Timer MarqueeTimer
		{
			get
			{
				// The timer is created disabled with a 100 ms interval; in this class only
				// StartMarquee enables it.
				if(_marqueeTimer == null)
				{
					_marqueeTimer = new Timer();
					_marqueeTimer.Tick += new EventHandler(this.MarqueeTimerTick);
					_marqueeTimer.Interval = 100;
					_marqueeTimer.Enabled = false;
				}
				return _marqueeTimer;
			}
		}
		/// <summary>Starts the marquee animation visually on a ProgressBar control set to Marquee style.</summary>
		public void StartMarquee()
		{
			// Starting is ignored for non-marquee styles. Changing BarStyle later does not touch
			// the timer, so StopMarquee is what ends the animation.
			if(_barStyle == ProgressBarBarStyle.MarqueeBlocks || _barStyle == ProgressBarBarStyle.MarqueeContinuous)
				MarqueeTimer.Enabled = true;
		}
		/// <summary>Stops the marquee animation on a ProgressBar control set to Marquee style.</summary>
		public void StopMarquee()
		{
			// Without a timer this call has no effect, so StopMarquee can be called before
			// StartMarquee.
			if(_marqueeTimer != null)
				_marqueeTimer.Enabled = false;
		}
		/// <summary>Marquee animation tick procedure.</summary>
		private void MarqueeTimerTick(object sender, EventArgs e)
		{
			// Each tick moves the marker one Step, so the speed is Step times 1000 divided by the
			// interval; for example, step 10 at 100 ms moves 100 pixels per second.
			PerformStep();
		}
		#endregion

		#region protected
		/// <summary>Called when the element gets repainted.</summary>
		/// <param name="e">An <see cref="UIPaintEventArgs" /> that contains the event data.</param>
		/// <param name="rect">A Rectangle specifing area to be painted.</param>
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			// The background area is the element rectangle shrunk by BarMargins; for example,
			// 164x20 with 2-pixel margins on each side gives 160x16.
			Rectangle bckRect = new Rectangle(rect.Left + m_BarMargins.Left, rect.Top + m_BarMargins.Top, 
				rect.Width - m_BarMargins.Horizontal, rect.Height - m_BarMargins.Vertical);
			// If the margins take up the whole rectangle, both the background and the bar are
			// skipped, but text may still be drawn below.
			if(bckRect.Width > 0 && bckRect.Height > 0)
			{
				int borderOffset = 0;
				// When the background brush is NULL, no background is drawn and no room is kept
				// for its border.
				if(!ProgressBackground.IsNULL)
				{
					borderOffset = m_progressBackground.BorderThickness;
					if(m_progressBackgroundDrawObj == null)
						m_progressBackgroundDrawObj = new Renvaren.UIElements.Internals.DrawObjects();

					// The corner style and radius are passed on every paint, before Draw.
					m_progressBackgroundDrawObj.InitDraw(e, m_progressBackground, m_progressCornerStyles, m_progressCornerRadius);
					m_progressBackgroundDrawObj.Draw(e, m_progressBackground, bckRect);
				}

				// The bar area is inset from the background by padding plus the background border
				// on every side; for example, padding 1 and border 1 shrink 160x16 to 156x12.
				Rectangle clientRect = new Rectangle(bckRect.Left + m_BarPadding.Left + borderOffset,
					bckRect.Top + m_BarPadding.Top + borderOffset, 
					bckRect.Width - (m_BarPadding.Horizontal + 2 * borderOffset),
					bckRect.Height - (m_BarPadding.Vertical + 2 * borderOffset));

				if(clientRect.Width > 0 && clientRect.Height > 0)
					this.OnDrawBar(e, clientRect);
			}

			// Text is laid out over the full element rectangle, not the bar area, and drawn after
			// the bar so it appears on top.
			if (m_showText)
				OnDrawImageAndText(e, rect, DisplayText, ImageToDraw);
		}

		/// <summary>
		/// Scales clientRect down to the part that value fills and returns false when a
		/// block style yields no block. The division by range only runs when value &lt;
		/// m_maximum, which needs m_maximum &gt; m_minimum, so an empty range never divides by zero
		/// and a full bar keeps the whole length.
		/// </summary>
		private bool CalculateBarRectangle(ref Rectangle clientRect, bool bBlocks, int value)
		{
			int range = m_maximum - m_minimum;
			if(bBlocks)
			{
				int blockWidth = _barBlockWidth;
				int blockSpace = _barBlockSpace;
				int blockSize = blockWidth + blockSpace;
				if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
				{
					// rectLeft keeps the original right edge, so a right-to-left bar can be
					// anchored to it after its width shrinks.
					int rectLeft = clientRect.Right;
					int width = clientRect.Width;
					int testWidth = width;
					if(value < m_maximum)
					{
						// The fill length scales linearly with integer truncation; for example,
						// width 156 and value 30 in 0..100 give 156*30/100 = 46.
						testWidth = (testWidth * (value - m_minimum)) / range;
						// Any value above the minimum shows at least one pixel, so very small
						// progress is still visible.
						if(testWidth == 0 && value > m_minimum)
							testWidth = 1;
					}

					int blockCount;
					// The block count rounds up, so a partial block counts: length 46 with 10+2
					// blocks gives (46+11)/12 = 4. A length of zero gives no block, so false is
					// returned and nothing is drawn.
					if((blockCount = (testWidth + blockSize - 1) / blockSize) <= 0)
						return false;

					// ContinuousBlocks keeps the exact length and lets the gaps cut into it.
					// Blocks snaps to whole blocks, so 4 blocks give 3*12+10 = 46, capped at the
					// available width.
					if(_barStyle == ProgressBarBarStyle.ContinuousBlocks)
						clientRect.Width = testWidth;
					else
					{
						clientRect.Width = ((blockCount - 1) * (blockWidth + blockSpace)) + blockWidth;
						if(clientRect.Width > width)
							clientRect.Width = width;
					}
					// When right-to-left, the shortened bar is moved to grow from the right edge.
					if(_rightToLeft)
						clientRect.X = rectLeft - clientRect.Width;
				}
				else
				{
					int rectBottom = clientRect.Bottom;
					int height = clientRect.Height;
					int testHeight = height;

					if(value < m_maximum)
					{
						testHeight = (testHeight * (value - m_minimum)) / range;
						if(testHeight == 0 && value > m_minimum)
							testHeight = 1;
					}

					int blockCount;
					if((blockCount = (testHeight + blockSize - 1) / blockSize) <= 0)
						return false;

					if(_barStyle == ProgressBarBarStyle.ContinuousBlocks)
						clientRect.Height = testHeight;
					else
					{
						clientRect.Height = ((blockCount - 1) * (blockWidth + blockSpace)) + blockWidth;
						if(clientRect.Height > height)
							clientRect.Height = height;
					}
					// Vertical bars grow upward from the bottom by default. In right-to-left mode
					// they instead grow down from the top, keeping the original Y.
					if(!_rightToLeft)
						clientRect.Y = rectBottom - clientRect.Height;
				}
			}
			else
			{
				if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
				{
					int width = clientRect.Width;
					if(value < m_maximum)
					{
						width = (width * (value - m_minimum)) / range;
						if(width == 0 && value > m_minimum)
							width = 1;
					}
					// Continuous styles have no zero-length exit, so value equal to the minimum
					// yields a rectangle of width 0.
					if(_rightToLeft)
						clientRect = new Rectangle(clientRect.Right - width, clientRect.Top, width, clientRect.Height);
					else
						clientRect = new Rectangle(clientRect.Left , clientRect.Top, width, clientRect.Height);
				}
				else
				{
					int height = clientRect.Height;
					if(value < m_maximum)
					{
						height = (height * (value - m_minimum)) / range;
						if(height == 0 && value > m_minimum)
							height = 1;
					}
					// Vertical continuous bars use the same mapping: from the top when
					// right-to-left, otherwise up from the bottom.
					if(_rightToLeft)
						clientRect = new Rectangle(clientRect.Left, clientRect.Top, clientRect.Width, height);
					else
						clientRect = new Rectangle(clientRect.Left, clientRect.Bottom - height, clientRect.Width, height);
				}
			}

			return true;
		}

		/// <summary>
		/// Works out the fill's corner radius and which corners to round, clips to the rounded
		/// shape when needed, draws the bar for the current style, then restores the caller's clip.
		/// </summary>
		private void OnDrawBar(UIPaintEventArgs e, Rectangle clientRect)
		{
			Renvaren.Drawing.RoundedCornerStyles cornerStyles = 0;
			UIClip usefulArea = UIClip.Empty;
			UIClip orgArea = e.Clip;
			int cornerRadius = 0;

			// A custom progress radius is used only when both the radius and at least one corner
			// style are set.
			if(m_progressCornerRadius > 0 && m_progressCornerStyles != 0)
				cornerRadius = m_progressCornerRadius;

			if(m_progressFillDrawObj == null)
				m_progressFillDrawObj = new Internals.DrawObjects();

			// The radius is reduced by what lies between the outer curve and the fill, so the fill
			// follows the inner curve. A progress radius of 8 with border 1 and padding 1 gives 6.
			// Otherwise the element's own radius is reduced by its border offset, margins and
			// padding. The background brush exists here because OnPaint reads its getter first.
			if(cornerRadius > 0)
				cornerRadius -= m_progressBackground.BorderThickness + m_BarPadding.All;
			else
				cornerRadius = GetCornerRoundRadius - (BorderOffset + m_BarMargins.All + m_BarPadding.All);

			if (cornerRadius > 0)
			{
				// The corners at the growing end are dropped so only the anchored end is rounded.
				// Left-to-right horizontal bars lose their right corners and bottom-up vertical
				// bars lose their top corners; right-to-left mirrors both.
				if (_rightToLeft)
				{
					if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
						cornerStyles = m_progressCornerStyles & ~(Renvaren.Drawing.RoundedCornerStyles.TopLeft | Renvaren.Drawing.RoundedCornerStyles.BottomLeft);
					else
						cornerStyles = m_progressCornerStyles & ~(Renvaren.Drawing.RoundedCornerStyles.BottomLeft | Renvaren.Drawing.RoundedCornerStyles.BottomRight);
				}
				else
				{
					if (m_orientation == System.Windows.Forms.Orientation.Horizontal)
						cornerStyles = m_progressCornerStyles & ~(Renvaren.Drawing.RoundedCornerStyles.TopRight | Renvaren.Drawing.RoundedCornerStyles.BottomRight);
					else
						cornerStyles = m_progressCornerStyles & ~(Renvaren.Drawing.RoundedCornerStyles.TopLeft | Renvaren.Drawing.RoundedCornerStyles.TopRight);
				}
			}
			// A negative result means the rounding fits inside the inset, so no rounding is
			// applied.
			if(cornerRadius < 0)
				cornerRadius = 0;

			// The corner styles are passed as zero when the radius is not positive.
			m_progressFillDrawObj.InitDraw(e, m_progressFill, cornerRadius > 0 ? cornerStyles : 0, cornerRadius);

			if (_barStyle == ProgressBarBarStyle.Blocks || _barStyle == ProgressBarBarStyle.ContinuousBlocks)
			{
				Rectangle barRect = clientRect;
				if(this.CalculateBarRectangle(ref barRect, true, m_value))
				{
					if(cornerRadius > 0)
					{
						// For blocks, the rounded clip covers only the part of the current clip
						// that overlaps the filled length.
						Rectangle clipRect = e.Clip.Rectangle;
						clipRect.Intersect(barRect);
						// The returned clip is applied only when it carries a region.
						usefulArea = m_progressFillDrawObj.SetClip(e, clientRect, clipRect, true);
						if(usefulArea.Region != null)
							e.SetClip(usefulArea);
					}
					DoDrawBlocks(e, clientRect, barRect, _rightToLeft, usefulArea);
				}
			}
			else if (_barStyle == ProgressBarBarStyle.MarqueeBlocks || _barStyle == ProgressBarBarStyle.MarqueeContinuous)
			{
				if(cornerRadius > 0)
				{
					// For marquees, the whole bar area is clipped to the rounded shape, because
					// the marker can appear anywhere along it.
					usefulArea = m_progressFillDrawObj.SetClip(e, clientRect, true);
					if(usefulArea.Region != null)
						e.SetClip(usefulArea);
				}
				DoDrawMarquee(e, clientRect, usefulArea);
			}
			else
			{
				Rectangle barRect = clientRect;
				// The return value is not needed here, since the non-block path always returns
				// true.
				this.CalculateBarRectangle(ref barRect, false, m_value);
				DoDrawContinuous(e, clientRect, barRect, usefulArea);
			}
			// Any clip region made above is disposed and the original clip restored, so every
			// paint ends with the caller's clip.
			if (usefulArea.Region != null)
				usefulArea.Region.Dispose();
			e.SetClip(orgArea);
			// The round-clip counter on the paint arguments is decremented whenever the fill draw
			// object reports a round clip.
			if (m_progressFillDrawObj.HasRoundClip)
				e.RoundClipCounter--;
		}

		/// <summary>
		/// Draws blocks along drawRect and uses clientRect as the fill bounds. The rtl flag places
		/// a partial block at the start so that full blocks line up against the far end.
		/// </summary>
		private void DoDrawBlocks(UIPaintEventArgs e, Rectangle clientRect, Rectangle drawRect, bool rtl, UIClip clipRegion)
		{
			int blockWidth = _barBlockWidth;
			int blockSpace = _barBlockSpace;
			int blockSize = blockWidth + blockSpace;
			int areaSize = (m_orientation == System.Windows.Forms.Orientation.Horizontal) ? drawRect.Width : drawRect.Height;
			// The block count rounds up over the area length; for example, 46 pixels with 10+2
			// blocks gives 4.
			int blockCount = (areaSize + blockSize - 1) / blockSize;
			if(blockCount == 0)
				return;

			int bPos = 0, i = 0;
			// In right-to-left mode the first block takes up the remainder. Area 46 with 4 blocks
			// gives bPos = 46-36 = 10. Area 48 gives 12, which exceeds the block width, so i
			// becomes a 2-pixel leading gap and bPos is cut to 10.
			if(rtl)
			{
				bPos = areaSize - ((blockCount - 1) * blockSize);
				if(bPos > blockWidth)
				{
					i = bPos - blockWidth;
					bPos = blockWidth;
				}
			}

			Graphics g = e.Graphics;
			int startPos = 0;
			int nIndex = 0;
			// A solid fill is painted block by block with a brush. Any other fill is drawn once
			// through a region with the gaps cut out.
			if(m_progressFill.HasSolidFill)
			{
				// InitDraw is called again with only the brush before BackBrush is read.
				m_progressFillDrawObj.InitDraw(e, m_progressFill);
				SolidBrush br = m_progressFillDrawObj.BackBrush;

				if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
				{
					Rectangle rect = new Rectangle(drawRect.Left, drawRect.Top, blockWidth, drawRect.Height);
					if(rtl)
					{
						// The leading gap i is skipped first, then the partial first block of
						// length bPos is filled and the walk moves past its gap.
						if(i > 0)
						{
							startPos += i;
							rect.X = drawRect.Left + startPos;
						}
						if(bPos > 0)
						{
							rect.Width = bPos;
							g.FillRectangle(br, rect);
						}
						rect.Width = blockWidth;
						startPos += bPos + blockSpace;
						nIndex++;
					}

					int nWidth = drawRect.Width;
					// Each full block advances by its width plus a gap. A block that would reach
					// the end is cut to the remaining length and ends the run.
					while(nIndex < blockCount)
					{
						rect.X = drawRect.Left + startPos;
						if(nWidth - startPos > blockWidth)
						{
							g.FillRectangle(br, rect);
							startPos += blockWidth;
							if(Width - startPos > blockSpace)
								startPos += blockSpace;
							else 
								startPos = nWidth;
						}
						else
						{
							rect.Width = nWidth - startPos;
							g.FillRectangle(br, rect);
							startPos = nWidth;
						}
						nIndex++;
					}
				}
				else
				{
					Rectangle rect = new Rectangle(drawRect.Left, drawRect.Top, drawRect.Width, blockWidth);
					if(rtl)
					{
						if(i > 0)
						{
							startPos += i;
							rect.Y = drawRect.Top + startPos;
						}
						if(bPos > 0)
						{
							rect.Height = bPos;
							g.FillRectangle(br, rect);
						}
						rect.Height = blockWidth;
						startPos += bPos + blockSpace;
						nIndex++;
					}

					// The vertical walk mirrors the horizontal one using heights and Y positions.
					int nHeight = drawRect.Height;
					while(nIndex < blockCount)
					{
						rect.Y = drawRect.Top + startPos;
						if(nHeight - startPos > blockWidth)
						{
							g.FillRectangle(br, rect);
							startPos += blockWidth;
							if(Height - startPos > blockSpace)
								startPos += blockSpace;
							else 
								startPos = nHeight;
						}
						else
						{
							rect.Height = nHeight - startPos;
							g.FillRectangle(br, rect);
							startPos = nHeight;
						}
						nIndex++;
					}
				}

				return;
			}
			
			// The region is cached in a field and reused across paints. It is reset to the draw
			// rectangle, and every gap is then subtracted from it.
			if(_usefulRegion == null)
				_usefulRegion = new Region();

			_usefulRegion.MakeEmpty();
			_usefulRegion.Union(drawRect);

			if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
			{
				// rect is one gap-sized strip that is moved along the bar and subtracted at each
				// gap.
				Rectangle rect = new Rectangle(drawRect.Left, drawRect.Top, blockSpace, drawRect.Height);
				if(rtl)
				{
					// In right-to-left mode the leading gap i is removed first, then the gap after
					// the partial first block.
					if(i > 0)
					{
						rect.Width = i;
						_usefulRegion.Exclude(rect);
						rect.Width = blockSpace;
						startPos += i;
					}

					startPos += bPos;
					rect.X = drawRect.Left + startPos;
					_usefulRegion.Exclude(rect);
					startPos += blockSpace;
					nIndex++;
				}

				int nWidth = drawRect.Width;
				// After each block the gap that follows is removed. Once a block would reach the
				// end, the walk jumps to the end.
				while(nIndex < blockCount)
				{
					if(startPos + blockWidth < nWidth)
					{
						startPos += blockWidth;
						rect.X = drawRect.Left + startPos;
						_usefulRegion.Exclude(rect);
						if(startPos + blockSpace < nWidth)
							startPos += blockSpace;
						else
							startPos = nWidth;
					}
					else
						startPos = nWidth;
					nIndex++;
				}
				// Any length left after the counted blocks is removed as well, so the fill stays
				// within blockCount blocks.
				if(nWidth > startPos)
				{
					rect.X = drawRect.X + startPos;
					rect.Width = nWidth - startPos;
					_usefulRegion.Exclude(rect);
				}
			}
			else
			{
				Rectangle rect = new Rectangle(drawRect.Left, drawRect.Top, drawRect.Width, blockSpace);
				if(rtl)
				{
					if(i > 0)
					{
						rect.Height = i;
						_usefulRegion.Exclude(rect);
						rect.Height = blockSpace;
						startPos += i;
					}

					startPos += bPos;
					rect.Y = drawRect.Top + startPos;
					_usefulRegion.Exclude(rect);
					startPos += blockSpace;
					nIndex++;
				}

				int nHeight = drawRect.Height;
				while(nIndex < blockCount)
				{
					if(startPos + blockWidth < nHeight)
					{
						startPos += blockWidth;
						rect.Y = drawRect.Top + startPos;
						_usefulRegion.Exclude(rect);
						if(startPos + blockSpace < nHeight)
							startPos += blockSpace;
						else
							startPos = nHeight;
					}
					else
						startPos = nHeight;
					nIndex++;
				}
				if(nHeight > startPos)
				{
					rect.Y = drawRect.Y + startPos;
					rect.Height = nHeight - startPos;
					_usefulRegion.Exclude(rect);
				}
			}

			// The fill is drawn once with the whole bar area as its bounds, clipped to the block
			// region, and the previous clip is restored afterwards.
			UIClip oldArea = e.Clip;
			e.SetClip(_usefulRegion);
			m_progressFillDrawObj.Draw(e, m_progressFill, clientRect);
			e.SetClip(oldArea);
		}

		/// <summary>
		/// Draws a solid stretch of fill, either the filled part of the bar or a marquee piece,
		/// followed by its border.
		/// </summary>
		private void DoDrawContinuous(UIPaintEventArgs e, Rectangle clientArea, Rectangle barRect, UIClip clipRegion)
		{
			UIClip diffArea = UIClip.Empty;
			UIClip barArea = clipRegion;
			// When the gradient runs along the bar, the fill is drawn across the full bar area and
			// clipped to the filled part. This keeps the colours fixed in place as the bar grows
			// instead of stretching with it.
			if(UIBrush.IsGradientBrush(m_progressFill) && ((m_orientation == System.Windows.Forms.Orientation.Horizontal && m_progressFill.Gradient.FillDirection == Renvaren.Drawing.FillDirection.Horizontal) ||
				(m_orientation == System.Windows.Forms.Orientation.Vertical && m_progressFill.Gradient.FillDirection == Renvaren.Drawing.FillDirection.Vertical)))
			{
				// If no clip came in, a temporary clip is made from the filled rectangle and
				// disposed after drawing.
				if(barArea.Region == null)
				{
					diffArea = new UIClip(barRect);
					barArea = diffArea;
				}
				barRect = clientArea;
			}

			if(barArea.Region != null)
			{
				UIClip oldArea = e.Clip;
				e.SetClip(barArea);
				m_progressFillDrawObj.Draw(e, m_progressFill, barRect);
				e.SetClip(oldArea);
				if(diffArea.Region != null)
					diffArea.Region.Dispose();
			}
			else
				m_progressFillDrawObj.Draw(e, m_progressFill, barRect);
			
			// The border surrounds barRect, which is the whole bar area in the along-bar gradient
			// case and the filled part otherwise.
			m_progressFillDrawObj.DrawBorder(e, barRect);
		}

		/// <summary>
		/// Turns the marquee position into the visible marker rectangle, cutting it at either edge.
		/// It reports through rtl whether the start was cut.
		/// </summary>
		private void CalculateMarqueeBar1(ref Rectangle clientRect, ref bool rtl)
		{
			int newWidth = clientRect.Width;
			int newHeight = clientRect.Height;
			int posX = 0;
			int posY = 0;
			int width = _marqueeWidth;

			// rtl is set true only when the marker is cut at its start, so DoDrawBlocks aligns the
			// blocks to the far end and they appear to slide out.
			rtl = false;
			if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
				width = (((_marqueeBlockCount - 1) * (_barBlockWidth + _barBlockSpace)) + _barBlockWidth);

			if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
			{
				posX = _marqueePosition;
				newWidth = width;
				// A marker hanging off the start is reduced to its visible part; position -8 with
				// width 20 leaves 12 pixels at offset 0. A marker running past the end is cut to
				// what fits.
				if(_marqueePosition < 0)
				{
					posX = 0;
					newWidth = newWidth + _marqueePosition;
					rtl = true;
				}
				else if(_marqueePosition + width >= clientRect.Width)
					newWidth = (clientRect.Width - _marqueePosition);
			}
			else
			{
				posY = _marqueePosition;
				newHeight = width;
				if(_marqueePosition < 0)
				{
					posY = 0;
					newHeight = newHeight + _marqueePosition;
					rtl = true;
				}
				else if(_marqueePosition + width >= clientRect.Height)
					newHeight = (clientRect.Height - _marqueePosition);
			}
			clientRect = new Rectangle(clientRect.Left + posX, clientRect.Top + posY, newWidth, newHeight);
		}

		private void DoDrawMarquee(UIPaintEventArgs e, Rectangle clientRect, UIClip clipRegion)
		{
			switch(_marqueeStyle)
			{
				// These styles produce a single marker rectangle, possibly cut at an edge.
				case ProgressBarMarqueeStyle.Move:
				case ProgressBarMarqueeStyle.Bounce:
				case ProgressBarMarqueeStyle.BounceInside:
				{
					bool rtl = false;
					Rectangle barRect= clientRect;
					CalculateMarqueeBar1(ref barRect, ref rtl);

					if(_barStyle == ProgressBarBarStyle.MarqueeContinuous)
						DoDrawContinuous(e, clientRect, barRect, clipRegion);
					else if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
						DoDrawBlocks(e, clientRect, barRect, rtl, clipRegion);
					break;
				}
				// MoveInside can wrap, so a marker crossing the end is drawn as two pieces: the
				// overflow at the start and the rest from its position to the end.
				case ProgressBarMarqueeStyle.MoveInside:
				{
					int newWidth = clientRect.Width;
					int newHeight = clientRect.Height;
					int markeeSize, posX = 0, posY = 0;
					int width = _marqueeWidth;

					if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
						width = (((_marqueeBlockCount - 1) * (_barBlockWidth + _barBlockSpace)) + _barBlockWidth);

					if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
					{
						markeeSize = newWidth;
						posX = _marqueePosition;
						newWidth = width;
					}
					else
					{
						markeeSize = newHeight;
						posY = _marqueePosition;
						newHeight = width;
					}

					if(_marqueePosition + width < markeeSize)
					{
						Rectangle barRect = new Rectangle(clientRect.Left + posX, clientRect.Top + posY, newWidth, newHeight);
						if(_barStyle == ProgressBarBarStyle.MarqueeContinuous)
							DoDrawContinuous(e, clientRect, barRect, clipRegion);
						else if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
							DoDrawBlocks(e, clientRect, barRect, false, clipRegion);
					}
					else
					{
						// For example, area 100, width 20 and position 90 give 10 pixels at the
						// start and 10 from position 90 to the end.
						int leftWidth = clientRect.Width;
						int leftHeight = clientRect.Height;
						if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
							leftWidth = (_marqueePosition + width) - markeeSize;
						else
							leftHeight = (_marqueePosition + width) - markeeSize;

						if(_barStyle == ProgressBarBarStyle.MarqueeContinuous)
						{
							DoDrawContinuous(e, clientRect, new Rectangle(clientRect.Left, clientRect.Top, leftWidth, leftHeight), clipRegion);
							DoDrawContinuous(e, clientRect, new Rectangle(clientRect.Left + posX, clientRect.Top + posY, clientRect.Width - posX, clientRect.Height - posY), clipRegion);
						}
						else if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
						{
							// The start piece is drawn right-to-left so its blocks stay aligned
							// with the end of the marker.
							DoDrawBlocks(e, clientRect, new Rectangle(clientRect.Left, clientRect.Top, leftWidth, leftHeight), true, clipRegion);
							DoDrawBlocks(e, clientRect, new Rectangle(clientRect.Left + posX, clientRect.Top + posY, clientRect.Width - posX, clientRect.Height - posY), false, clipRegion);
						}
					}
					break;
				}
			}
		}

		/// <summary>
		/// Gives the inner bar area used for invalidation: ContentRectangle inset by margins,
		/// padding and the fill brush's border on every side.
		/// </summary>
		private Rectangle GetBarRectangle()
		{
			int borderOffset = m_progressFill != null ? m_progressFill.BorderThickness : 0;

			Rectangle barRect = this.ContentRectangle;
			return new Rectangle(barRect.Left + m_BarMargins.Left + m_BarPadding.Left + borderOffset, barRect.Top + m_BarMargins.Top + m_BarPadding.Top + borderOffset, 
				barRect.Width - (m_BarMargins.Horizontal + m_BarPadding.Horizontal + 2 * borderOffset), barRect.Height - (m_BarMargins.Vertical + m_BarPadding.Vertical + 2 * borderOffset));
		}

		/// <summary>
		/// Maps a value to the rectangle its bar covers for the current style. Block styles return
		/// false when no block exists, and marquee styles ignore pos and use the marquee position.
		/// </summary>
		private bool GetBarRectangle(int pos, Rectangle barRect, ref Rectangle bar)
		{
			if (_barStyle == ProgressBarBarStyle.Blocks || _barStyle == ProgressBarBarStyle.ContinuousBlocks)
			{
				bar = barRect;
				if(!this.CalculateBarRectangle(ref bar, true, pos))
					return false;
			}
			else if (_barStyle == ProgressBarBarStyle.MarqueeBlocks || _barStyle == ProgressBarBarStyle.MarqueeContinuous)
				return GetMarqueeBarRectangle(barRect, ref bar);
			else
			{
				bar = barRect;
				this.CalculateBarRectangle(ref bar , false, pos);
			}
			return true;
		}

		/// <summary>
		/// Returns false only for MoveInside when the marker wraps across the end and cannot be one
		/// rectangle; callers then invalidate the whole bar area.
		/// </summary>
		private bool GetMarqueeBarRectangle(Rectangle barRect, ref Rectangle bar)
		{
			if(_marqueeStyle == ProgressBarMarqueeStyle.MoveInside)
			{
				int maxSize, width = barRect.Width;
				int height = barRect.Height;
				int dx = 0, dy = 0;
				int markerWidth = _marqueeWidth;

				if(_barStyle == ProgressBarBarStyle.MarqueeBlocks)
					markerWidth = (((_marqueeBlockCount - 1) * (_barBlockWidth + _barBlockSpace)) + _barBlockWidth);

				if(m_orientation == System.Windows.Forms.Orientation.Horizontal)
				{
					maxSize = width;
					dx = _marqueePosition;
					width = markerWidth;
				}
				else
				{
					maxSize = height;
					dy = _marqueePosition;
					height = markerWidth;
				}

				if(_marqueePosition + markerWidth < maxSize)
				{
					bar = new Rectangle(barRect.Left + dx, barRect.Top + dy, width, height);
					return true;
				}
				return false;
			}
			else
			{
				bool rtl = false;
				bar = barRect;
				CalculateMarqueeBar1(ref bar, ref rtl);
				return true;
			}
		}

		/// <summary>Invalidate modified part of element.</summary>
		private void InvalidateChange(int oldPos)
		{
			// No change, such as an Increment at a bound that gets clamped back, means no repaint.
			if(oldPos == m_value)
				return;
			
			// The visible text changes with the value, so the whole element repaints.
			if (m_showText)
				Invalidate();
			else
			{
				Rectangle barRect = GetBarRectangle();
				Rectangle oldR = Rectangle.Empty, newR = Rectangle.Empty;

				// If either rectangle fails, the whole bar rectangle is invalidated instead.
				if (GetBarRectangle(oldPos, barRect, ref oldR) && GetBarRectangle(m_value, barRect, ref newR))
				{
					// The repaint area is the bounding box of both bars; an old bar spanning 0..46
					// and a new one spanning 0..78 give 0..78.
					barRect.X = newR.X < oldR.X ? newR.X : oldR.X;
					barRect.Y = newR.Y < oldR.Y ? newR.Y : oldR.Y;
					barRect.Width = (newR.Right > oldR.Right ? newR.Right : oldR.Right) - barRect.X;
					barRect.Height = (newR.Bottom > oldR.Bottom ? newR.Bottom : oldR.Bottom) - barRect.Y;
				}
				Invalidate(barRect);
			}
		}

		/// <summary>Handles the element property changed event of the Brush.</summary>
		private void OnBrushPropertyChanged(object obj, UIBrushEventArgs e)
		{
			// Each brush marks only its own draw object dirty; a draw object that has not been
			// created yet needs nothing.
			if(obj == m_progressBackground && m_progressBackgroundDrawObj != null)
				m_progressBackgroundDrawObj.m_flags |= Internals.DrawObjects.Flags.RoundParamsDirty;
			if(obj == m_progressFill && m_progressFillDrawObj != null)
				m_progressFillDrawObj.m_flags |= Internals.DrawObjects.Flags.RoundParamsDirty;
			Invalidate();
		}
		/// <summary>Gets the default size of the control.</summary>
        protected internal override Size DefaultSize { get { return new Size(164, 20); } }
		/// <summary>Gets the current desired size of an element based on its current contents.</summary>
		public override System.Drawing.Size DesiredSize
		{
			get
			{
				// The width comes from DefaultSize, and the height fits the font plus 2 scaled
				// pixels above and below.
				Size s = DefaultSize;
				s.Height = FontHeight + 2 * Renvaren.UIElements.Constants.DPIScaleY(2);
				return s;
			}
		}
		/// <summary>Scales the element</summary>
		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{
			// Design mode is passed on to the brush scaling.
			bool designMode = Site != null && Site.DesignMode;

			m_BarMargins.Scale(factor.Width, factor.Height);
			m_BarPadding.Scale(factor.Width, factor.Height);
			ProgressBackground.Scale(factor.Width, factor.Height, designMode);
			ProgressFill.Scale(factor.Width, factor.Height, designMode);
			// These fields are set directly, so the setters' clamps and Invalidate are skipped.
			// The casts truncate; for example, width 10 at factor 1.25 gives 12.
			_marqueeWidth = (int)(_marqueeWidth * factor.Width);
			_barBlockWidth = (int)(_barBlockWidth * factor.Width);
			_barBlockSpace = (int)(_barBlockSpace * factor.Width);

			// The base scaling runs after the progress-specific sizes have been scaled.
			base.ScaleElement(factor, specified);
		}
		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			// The default appearance resets the size, centres the text and applies the style's
			// progress colours.
			this.Size = DefaultSize;
			m_textAlignment = Renvaren.Drawing.Alignment.Center;
			p.SetProgressApparence(style.Colors, 1);
			// A negative style radius leaves the current corner radius unchanged.
			if (style.Colors.RoundCornerRadius >= 0)
				m_roundedCornerRadius = (short)style.Colors.RoundCornerRadius;

			UIBrushStyle s;
			// A null result from AddBrushStyle skips that default brush.
			s = style.AddBrushStyle("ProgressFill");
			if (s != null)
				s.Brush.SetBrush(Color.DarkGray, Color.Black, 1, false);

			s = style.AddBrushStyle("ProgressBackground");
			// The background style is made NULL, which OnPaint treats as no background and no room
			// kept for a border.
			if (s != null)
				s.Brush.MakeNULL();
		}
		#endregion

		#region private
		/// <summary>Orientation of progress bar.</summary>
		private System.Windows.Forms.Orientation m_orientation;
		/// <summary>indicates whether the progress bar displays from right to left rather than from left to right</summary>
		private bool _rightToLeft;
		/// <summary>Characteristics of background brush of progress bar.</summary>
		private UIBrush m_progressBackground;
		/// <summary>Characteristics of fill brush of progress bar.</summary>
		private UIBrush m_progressFill;

		/// <summary>margins of progress bar</summary>
		private Thickness m_BarMargins = Thickness.Empty;
		/// <summary>margins inside the progress bar</summary>
		private Thickness m_BarPadding = new Thickness(1);
		/// <summary>Radius of rounded corners of progress bar.</summary>
		private short m_progressCornerRadius;
		/// <summary>Style of rounded corners of progress bar.</summary>
		private Renvaren.Drawing.RoundedCornerStyles m_progressCornerStyles = Renvaren.Drawing.RoundedCornerStyles.TopLeft | Renvaren.Drawing.RoundedCornerStyles.TopRight | Renvaren.Drawing.RoundedCornerStyles.BottomRight | Renvaren.Drawing.RoundedCornerStyles.BottomLeft;

		/// <summary>flag indicating whether the progress bar should show a textual representation</summary>
		private bool m_showText = true;
		/// <summary>type of bar used by the progress bar</summary>
		private ProgressBarBarStyle _barStyle = ProgressBarBarStyle.Continuous;
		/// <summary>maximum value of the range of the control</summary>
		private int m_maximum = 100;
		/// <summary>minimum value of the range of the control</summary>
		private int m_minimum;
		/// <summary>current value</summary>
		private int m_value;
		/// <summary>amount by which to increment the current Value when the PerformStep method is called</summary>
		private int m_step = 10;

		/// <summary>type of bar marquee animation</summary>
		private ProgressBarMarqueeStyle _marqueeStyle;
		/// <summary>width of marquee when BarStyle is MarqueeContinuous</summary> 
		private int _marqueeWidth = 20;
		/// <summary>Current position of marquee in control.</summary> 
		private int _marqueePosition;
		/// <summary>Width of one block in blocks bar.</summary> 
		private int _barBlockWidth = 10;
		/// <summary>Width of space between two blocks in blocks bar.</summary> 
		private int _barBlockSpace = 2;
		/// <summary>Count of blocks in marquee when barStyle is MarqueeBlocks.</summary> 
		private int _marqueeBlockCount = 3;
		/// <summary>Animation direction of marquee.</summary> 
		private int _marqueeDirection = 1;
		/// <summary>Marquee animation timer.</summary> 
		private Timer _marqueeTimer;
		/// <summary>Draw object that represents progress background.</summary> 
		private Renvaren.UIElements.Internals.DrawObjects m_progressBackgroundDrawObj;
		/// <summary>Draw object that represents progress fill.</summary> 
		private Renvaren.UIElements.Internals.DrawObjects m_progressFillDrawObj;
		/// <summary>Used region when draw blocks bar style.</summary> 
		private Region _usefulRegion;
		#endregion
	}
}
