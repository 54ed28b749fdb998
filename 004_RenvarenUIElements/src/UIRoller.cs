/*
 * A vertical, looping list view that keeps one selected item in a fixed-height strip, with an
 * optional title label drawn above the cells. Its height is built from m_rollerHeight (taken from
 * the theme background image, the background or the style), plus the title height and two borders.
 * Its width comes from the optimal cell size, or from the current width when AutoSize is off.
 * Select and OnTouchScroll convert between item index and scroll offset, and OnLayoutUpdated
 * rebuilds the one-column document and repositions it on the selection. RecalculateSize then
 * passes size changes to the parent, with special handling when the parent is a UIRollerPanel.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Renvaren.Drawing;
using Renvaren.UIElements.Themes;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Runtime.CompilerServices;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Single-column scrolling list in which the scroll position and the selected index are kept in
	/// step, and in which scrolling wraps around while loop scrolling is enabled.
	/// </summary>
	public class UIRoller : UIListView
	{
		internal UIRoller(UIStyle style, string name) : base(style, name)
		{
			// The roller starts with the first item selected, scrolls only vertically, loops,
			// resizes its cells automatically, and has no visible scroll bars.
			m_selectedIndex = 0;
			m_allowedScrollDirection = ScrollDirection.Vertical;
			m_scrollViewFlags = ScrollViewFlags.EnableScroll | ScrollViewFlags.CalculateThumbWhenDraggingExtent | ScrollViewFlags.UseThumbWhenDragging | ScrollViewFlags.CalculationAfterStopDragging | ScrollViewFlags.HideAutoscrollersDraggingOut | ScrollViewFlags.LoopScrollEnabled | ScrollViewFlags.AutoResizeCell;
			SetFlags(ScrollViewFlags.IgnoreClick, true);
			// Fills m_layoutRules from the current AutoSize value before any layout query reads
			// it.
			OnAutoSizeChanged();
			Orientation = Orientation.Vertical;
			ScrollBarsVisibility = ScrollBars.None;
		}
		internal override ElementInternalFlags DefaultFlags()
		{
			// Adds AutoSizeMode to whatever the base class enables by default.
			return base.DefaultFlags() | ElementInternalFlags.AutoSizeMode;
		}

		public UIRoller() : this(null, null)
		{
		}

		protected override bool ShouldSerializeAllowedScrollDirection()
		{
			// Vertical is the value the constructor sets, so only other directions are written by
			// the designer.
			return m_allowedScrollDirection != ScrollDirection.Vertical;
		}

		public override void ResetAllowedScrollDirection()
		{
			AllowedScrollDirection = ScrollDirection.Vertical;
		}

		protected internal override Size DefaultSize
		{
			get
			{
				// The default size is the size of the theme's roller background, so it follows the
				// current theme.
				return UIThemeManager.CurrentTheme.RollerBkgnd.Size;
			}
		}

		internal int RollerHeight
		{
			get
			{
				// Falls back to the default height only through this property; members that read
				// m_rollerHeight directly still see 0 until a style, image or background sets it.
				if (m_rollerHeight == 0)
					m_rollerHeight = DefaultSize.Height;
				return m_rollerHeight;
			}
			set
			{
				if (m_rollerHeight != value)
					m_rollerHeight = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public static int DefaultRollerHeight
		{
			// The value lives in the current theme's roller style, so setting it changes what
			// every reader of that theme sees, not just this instance.
			get { return UIThemeManager.CurrentTheme.m_themeStyle.Roller.DefaultHeight; }
			set { UIThemeManager.CurrentTheme.m_themeStyle.Roller.DefaultHeight = value; }
		}
		public override bool Select(int iIndex, bool ensureVisible, int animationDelay)
		{
			//----------------------
			int newIdx = iIndex, count;
			// Captured before ChangeSelection so the event can report the previous index.
			int oldIndex = SelectedIndex;
			//----------------------
			if (CanScrollInLoop())
			{
				//----------------------
				if ((count = DataObjectCount) > 0)
				{
					// A negative index is reduced modulo count and then shifted by count, so the
					// modulo below gives a value from 0 to count minus 1.
					if (iIndex < 0)
						iIndex = iIndex % count + count;
					//----------------------
					iIndex = iIndex % count;
				}
			}
			//----------------------
			if (ChangeSelection(iIndex))
			{
				//----------------------
				if (!HasFlags(ElementInternalFlags.LayoutUpdated) && !IsLayoutSuspended)
				{
					//----------------------
					Point pos = ScrollPosition;
					// The scroll target is computed from newIdx, the index as passed in, not the
					// wrapped one, e.g. index 12 with a 40 pixel cell height gives Y 480.
					if (Orientation == Orientation.Vertical)
					{
						Size cellsize = CellSize;
						pos.Y = cellsize.Height * newIdx;
					}
					else
					{
						pos.X = CellSize.Width * newIdx;
					}
					// A negative animationDelay means the control's AnimationDelay is used; no
					// scroll is started when the position is already correct.
					if (ScrollPosition != pos)
						SetScrollPosition(pos, ((animationDelay < 0) ? (AnimationDelay) : (animationDelay)));
				}
				//----------------------
				OnSelectedIndexChanged(new SelectedIndexChangedEventArgs(iIndex, oldIndex, m_selectionAction));

				// Reached only when ChangeSelection accepted the index; while layout is pending or
				// suspended, only the event fires and OnLayoutUpdated places the scroll later.
				return true;
			}
			return false;
		}
		/// <summary>
		/// Gets UIRoller LayoutBehavior
		/// </summary>
		public override LayoutBehaviorRules LayoutBehavior
		{
			get
			{

				// Rebuilt on every read and stored in m_layoutRules: height is always fixed and
				// width may grow, and SizeToContent is dropped when AutoSize is on.
				m_layoutRules = LayoutBehaviorRules.SizeToContent | LayoutBehaviorRules.HeightIsFixed | LayoutBehaviorRules.WidthCanGrow;
				if (AutoSize)
					m_layoutRules &= ~LayoutBehaviorRules.SizeToContent;
				return m_layoutRules;
			}
		}

		/// <summary>
		/// Called when <see cref="UIControl.AutoSize"/> has changed.
		/// </summary>
		protected override void OnAutoSizeChanged()
		{
			// Reading LayoutBehavior recomputes the rules for the new AutoSize state and stores
			// them.
			m_layoutRules = LayoutBehavior;
		}

		/// <summary>
		/// Gets/sets the roller title label.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UILabel TitleTemplate
		{
			get
			{
				if (m_rollerTitle == null)
				{
					// Assigned through the setter so the new label is registered as a template of
					// this roller.
					TitleTemplate = new UILabel() { WordWrap = false, TextAlignment = Alignment.Left };
				}
				return m_rollerTitle;
			}
			set
			{
				m_rollerTitle = value;
				if (m_rollerTitle == null)
				{
					// Clearing the template also turns titles off, so later layout math does not
					// add a title height.
					ShowRollerTitles = false;
					return;
				}
				// The label is registered as a template for this roller.
				m_rollerTitle.RegisterAsTemplate(this);
			}
		}

		/// <summary>
		/// show/hide roller titles.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool ShowRollerTitles
		{
			get
			{
				return m_bShowRollerTitle;
			}
			set
			{
				if (m_bShowRollerTitle != value)
				{
					// Title height is part of the roller height, so toggling titles resets the
					// auto size and forces an immediate layout and repaint.
					m_bShowRollerTitle = value;
					ResetAutoSizeValue();
					RecalculateSize(true);
				}
			}
		}

		/// <summary>
		/// Gets/sets the roller title.
		/// </summary>
		[DefaultValue("")]
		public string Title
		{
			// Returns null without creating a label; the setter goes through TitleTemplate and so
			// creates one if needed.
			get { return (m_rollerTitle == null) ? null : m_rollerTitle.Text; }
			set
			{
				TitleTemplate.Text = value;
				// A repaint is needed only when the title is visible.
				if (m_bShowRollerTitle)
					Invalidate();
			}
		}

		/// <summary>
		/// Gets/sets the EnableLoopScroll.
		/// </summary>
		[DefaultValue(true)]
		public bool EnableLoopScroll
		{
			get
			{
				return HasFlags(ScrollViewFlags.LoopScrollEnabled);
			}
			set
			{
				// Toggles ScrollViewFlags.LoopScrollEnabled; Select and ValidateScrollPosition
				// check CanScrollInLoop.
				EnableScrollInLoop(value);
			}
		}
		internal int TitleHeight
		{
			get
			{
				UILabel title = TitleTemplate;
				// Font height plus vertical padding of the title label; reading it creates the
				// label if none exists.
				return title.FontHeight + title.Padding.Vertical;
			}
		}

		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{
			// Without a brush on the normal appearance there is no roller background to fit, so
			// plain base scaling is used.
			if (!UIAppearance.HasBrush(m_baseAppearance.Normal))
			{
				base.ScaleElement(factor, specified);
				return;
			}
			//--------------
			Size oldMinCellSize = CellMinimumSize;
			Size oldCellSize = CellSize;
			// A value of zero for specified scales templates and images only; any other value also
			// scales the layout and cell sizes.
			if (specified != 0)
				ScaleLayout(factor);
			//-------------- images also scaled here
			m_templates.Scale(factor);
			//--------------
			if (specified != 0)
			{
				// Minimum cell size is scaled and truncated, e.g. 100 by 20 with factor 1.5 gives
				// 150 by 30.
				CellMinimumSize = new Size((int)(oldMinCellSize.Width * factor.Width), (int)(oldMinCellSize.Height * factor.Height));
				ResetAutoCellSize(false);
				m_cellSize = GetOptimalCellSize();
			}
			if (oldCellSize != CellSize)
			{
				// The document and control size are rebuilt only when scaling actually changed the
				// cell size.
				Size size = FullCellArea;
				ResetAutoSizeValue();
				SetDocument(m_rows, m_columns, size.Height, size.Width);
				RecalculateSize(false);
			}
		}
		private Size CalculateSize()
		{
			// Applies any pending layout first, so the optimal cell size reflects the current
			// data.
			if (HasFlags(ElementInternalFlags.LayoutUpdated))
				UpdateLayout();
			//--------------
			Size cellSize = GetOptimalCellSize();
			int borderSize = 2 * BorderOffset;
			cellSize.Height = GetOptimalHeight();
			// Width is cell width plus horizontal padding plus both borders, e.g. 80 + 8 + 2 gives
			// 90; height is the roller height plus title and borders.
			cellSize.Width += Padding.Horizontal + borderSize;
			return cellSize;
		}

		protected internal override Size Measure(Graphics gx, Size availableSize)
		{
			// The graphics object and available size are not used; the roller always reports its
			// own computed size.
			return CalculateSize();
		}

		public override Size DesiredSize
		{
			get
			{
				//----------------------
				if (ElementContainer != null)
					return CalculateSize();
				//----------------------
				return DefaultSize;
			}
		}
		/// <summary>
		/// Marks the layout dirty and resizes the roller when it is not managed by a UIRollerPanel;
		/// inside such a panel it only flags the panel to rearrange.
		/// </summary>
		internal void RecalculateSize(bool force)
		{
			//----------------------
			bool bEstimatedDataFitSize = false;

			//----------------------
			//suppress direct repaint
			if (IsLayoutSuspended)
				force = false;

			//----------------------
			SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RecalculateBounds, true);
			if (Parent != null)
			{
				Parent.SetFlags(ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
				//---------------------- base roller aspect on view
				if (!(Parent is UIRollerPanel))
				{
					// Any other parent lets the roller size itself to its estimated data-fit size.
					bEstimatedDataFitSize = true;
				}
				else
				{
					//----------------------
					Parent.SetFlags(ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, true);
					//----------------------
				}
			}
			else if (IsContainersPanel)
			{
				//----------------------
				bEstimatedDataFitSize = true;
			}
			//----------------------
			if (bEstimatedDataFitSize)
			{
				Size sizeSugg = EstimatedDataFitSize(false);
				Size sizeCurr = Size;
				if (sizeSugg != sizeCurr)
				{
					SetSize(sizeSugg, true);
				}
			}
			//----------------------
			if (force)
			{
				// Only with force is the layout applied and the control repainted right away;
				// otherwise this waits for the next layout pass.
				DoLayoutUpdate();
				Invalidate();
			}
		}
		private int EstimatedRollerHeight
		{
			// Same formula as GetOptimalHeight, e.g. roller height 120, border 2 and title 18 give
			// 120 + 4 + 18 = 142.
			get { return (m_rollerHeight + 2 * BorderOffset + (m_bShowRollerTitle ? TitleHeight : 0)); }
		}
		internal int GetOptimalWidth()
		{
			// Optimal cell width plus horizontal padding and both borders.
			return GetOptimalCellSize().Width + Padding.Horizontal + 2 * BorderOffset;
		}
		internal int GetOptimalHeight()
		{
			// Reads the field, not RollerHeight, so the default-height fallback is not applied
			// here.
			int rh = m_rollerHeight;
			return (rh + 2 * BorderOffset + (m_bShowRollerTitle ? TitleHeight : 0));
		}
		public Size EstimatedDataFitSize(bool bApplyAutosizeFlag)
		{
			//------------------------
			int borderSize = 2 * BorderOffset;
			// With AutoSize off the current width is kept; only the height is estimated.
			int ctrlWidth;
			//------------------------
			if (!AutoSize)
				ctrlWidth = Width;
			else
				ctrlWidth = GetOptimalCellSize().Width + Padding.Horizontal + borderSize;
			//------------------------
			return new Size(ctrlWidth, (m_rollerHeight + ((m_bShowRollerTitle) ? (TitleHeight) : (0)) + borderSize));
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Size EstimatedMinimumSize
		{
			get
			{
				int borderSize = 2 * BorderOffset;
				// Width uses the minimum cell width instead of the optimal one; height matches
				// EstimatedDataFitSize.
				return new Size(CellMinimumSize.Width + Padding.Horizontal + borderSize,
								(m_rollerHeight + ((m_bShowRollerTitle) ? (TitleHeight) : (0)) + borderSize));
			}
		}

		/// <summary>
		/// Sets the cell width from a control width and returns the resulting control size, e.g. w
		/// 100, padding 8 and border 2 give a cell width of 100 - 8 - 4 = 88.
		/// </summary>
		internal Size SetCtrlWidth(int w)
		{
			//------------------------
			int borderSize = 2 * BorderOffset;
			//------------------------
			int cellw = w - Padding.Horizontal - borderSize;
			// Height does not depend on w; it is the roller height plus title and borders.
			Size size = new Size(0, (m_rollerHeight + ((m_bShowRollerTitle) ? (TitleHeight) : (0)) + borderSize));
			//------------------------
			if (cellw > 0)
				m_cellSize = new Size(cellw, GetOptimalCellSize().Height);
			//------------------------
			Size FullSize = FullCellArea;
			//------------------------
			SetDocument(m_rows, m_columns, FullSize.Height, FullSize.Width);
			//------------------------
			size.Width = m_cellSize.Width + Padding.Horizontal + borderSize;
			//------------------------
			return size;
		}
		/// <summary>    
		/// This is a client rectangle of UIControl
		/// </summary>
		public override Rectangle ContentRectangle
		{
			get
			{
				//--------------------
				Thickness newPadding = Padding;
				//--------------------
				Size newSize = Size;
				int borderSize = BorderOffset;
				// The title strip is treated as extra top padding, so cells and hit tests start
				// below it.
				if (m_bShowRollerTitle)
				{

					newPadding.Top += TitleHeight;
				}
				//--------------------
				newSize.Width -= 2 * borderSize + newPadding.Horizontal;
				newSize.Height -= 2 * borderSize + newPadding.Vertical;
				return new Rectangle(borderSize + newPadding.Left, borderSize + newPadding.Top, newSize.Width, newSize.Height);
			}
		}
		internal override void DrawElement(UIPaintEventArgs e, Point pos)
		{
			// While scrolling the selection index is cleared only for drawing, so base drawing
			// shows no selected item; it is restored afterwards.
			int tmp = m_selectedIndex;
			if (IsScrolling)
				m_selectedIndex = -1;
			//----------------------
			if (m_bShowRollerTitle)
			{
				//----------------------
				int rt = TitleHeight;
				Rectangle bounds = Bounds;
				bounds.Height = rt;
				//----------------------				
				if (e.Clip.Rectangle.Y < pos.Y + bounds.Height)
					TitleTemplate.DrawElement(e, pos, bounds.Size);
			}
			//----------------------
			base.DrawElement(e, pos);
			//----------------------
			m_selectedIndex = tmp;

		}
		protected internal override void OnPaintBackground(UIPaintEventArgs e, Point p)
		{
			//----------------------
			if (!m_actualDrawObjects.HasFill)
				return;
			//----------------------
			if (m_bShowRollerTitle)
			{
				//----------------------
				int rt = TitleHeight;
				Rectangle bounds = Bounds;
				// With a title, the background fill starts below the title strip and is shortened
				// by the same height.
				bounds.Y += rt;
				bounds.Height -= rt;
				//----------------------
				m_actualDrawObjects.FillRectangle(e, bounds, p, true);
			}
			else
			{
				base.OnPaintBackground(e, p);
			}
		}
		protected internal override void OnClick(UIMouseEventArgs e)
		{
			if (Enabled && (e.Button == MouseButtons.Left))
			{
				// Clicks outside the content area, including on the title, do not change the
				// selection.
				if (ContentRectangle.Contains(e.Location))
				{
					int index = PositionToIndex(e.ContentLocation, false);
					//----------------------
					if (index != m_selectedIndex)
					{
						//----------------------
						if ((index >= 0 && index < DataObjectCount) || CanScrollInLoop())
						{
							//----------------------
							m_selectionAction = ChangeAction.Mouse;
							// m_selectionAction is set around the call so SelectedIndexChanged
							// reports a mouse change; the 300 passed as animationDelay is the
							// scroll delay.
							Select(index, false, 300);
							m_selectionAction = ChangeAction.None;
						}
					}
				}
			}
			// Base click handling runs for every click, whether or not the selection changed.
			base.OnClick(e);
		}
		protected override void OnResize(Size newCtrlSize)
		{
			// The roller's height is fixed by its content, so a resize to any other height resets
			// the layout height instead of being accepted.
			int newHeight = EstimatedRollerHeight;
			if (newHeight != newCtrlSize.Height)
			{
				m_layout.Height = newHeight;
				if (IsContainersPanel)
				{
					newCtrlSize.Height = newHeight;
					// A containers panel also resizes its container to the enforced height; base
					// resizing runs only when the requested height already matches.
					SetContainerSize(newCtrlSize);
				}
			}
			else
				base.OnResize(newCtrlSize);
		}
		/// <summary>
		/// Font changes reset template fonts; cell size and roller size are recomputed only when
		/// there is data to measure.
		/// </summary>
		protected internal override void OnFontChanged(UIElement fontOwner, Font font)
		{
			//--------------
			m_templates.ResetFont();
			//--------------
			if (DataObjectCount != 0)
			{
				ResetAutoCellSize(false);
				RecalculateSize(false);
				//----------------------
				if (Parent != null && Parent is UIRollerPanel && fontOwner == this && HasFlags(ElementInternalFlags.RearrangePanel))
				{
					((UIRollerPanel)Parent).Rearrange();
				}
			}
		}
		protected override void OnBackgroundChanged(object sender, UIBrushEventArgs e)
		{
			base.OnBackgroundChanged(sender, e);
			//----------------------
			if ((e.Property & BrushProperty.BorderThickness) == BrushProperty.BorderThickness ||
								(e.Property & BrushProperty.Image) == BrushProperty.Image)
			{
				if (BackgroundImage != null)
				{
					// The roller height follows the background image height when there is an
					// image.
					m_rollerHeight = BackgroundImage.Height;
				}
				ResetAutoSizeValue();
				RecalculateSize(false);
			}
		}
		protected override void OnScrollPropertyChanged()
		{
			//--------------
			Size size = FullCellArea;
			// The document is rebuilt first, then the scroll offset is moved to the selected index
			// in the active orientation.
			SetDocument(m_rows, m_columns, size.Height, size.Width);
			//--------------
			if (SelectedIndex >= 0)
			{
				Point pos = ScrollPosition;
				if (Orientation == Orientation.Vertical)
					pos.Y = size.Height * SelectedIndex;
				else
					pos.X = size.Width * SelectedIndex;
				if (ScrollPosition != pos)
					ScrollPosition = pos;
			}
			//--------------
			base.OnScrollPropertyChanged();
		}
		internal override Point ValidateScrollPosition(Point scrollPosition)
		{
			//--------------
			if (!CanScrollInLoop())
			{
				//--------------
				int extent;
				if (Orientation == Orientation.Vertical)
				{
					scrollPosition.X = 0;
					// Clamped to 0 up to document minus visible grid, e.g. document 500 and grid
					// 100 allow 0 to 400; a document smaller than the grid ends at 0.
					if (scrollPosition.Y > (extent = DocumentSize.Height - GridSize.Height))
						scrollPosition.Y = extent;
					if (scrollPosition.Y < 0)
						scrollPosition.Y = 0;
				}
				else
				{
					// The cross axis is always reset to 0.
					scrollPosition.Y = 0;
					if (scrollPosition.X > (extent = DocumentSize.Width - GridSize.Width))
						scrollPosition.X = extent;
					if (scrollPosition.X < 0)
						scrollPosition.X = 0;
				}
			}
			//--------------
			return scrollPosition;
		}
		internal override bool SupportDynamicRows()
		{
			// Rows are fixed at one per data object, as set in OnLayoutUpdated.
			return false;
		}
		protected internal override void OnLayoutUpdated()
		{
			//--------------
			Orientation orientation = Orientation.Vertical;
			Size minSize = CellMinimumSize;
			int count = DataObjectCount;
			//--------------
			int vp = UIThemeManager.ThemeStyle.Roller.VPadding;
			// The dirty flag is cleared at the start, so calls made during this method do not see
			// the layout as still pending.
			SetFlags(ElementInternalFlags.LayoutUpdated, false);
			//--------------
			Size size = Size;
			// Top padding always comes from the theme's roller vertical padding; the other sides
			// keep their current values.
			Padding = new Thickness(Padding.Left, vp, Padding.Right, Padding.Bottom);
			//--------------
			if (orientation == Orientation.Horizontal)
			{
				m_columns = count;
				m_rows = 1;
			}
			else
			{
				m_rows = count;
				m_columns = 1;
			}
			//--------------
			m_cellSize = GetOptimalCellSize();
			//--------------
			if (!AutoSize)
			{
				int borderSize = 2 * BorderOffset;
				int width = Size.Width - (Padding.Horizontal + borderSize);
				// Without AutoSize the cells fill the available width, as long as more than one
				// pixel remains.
				if (width > 1)
				{
					m_cellSize.Width = width;
				}
			}
			else
			{
				//----------------------
				if (Parent != null &&
					!Parent.HasFlags(ElementInternalFlags.IsRearranging))
				{
					//----------------------
					if (Parent is UIRollerPanel)
					{
						//----------------------
						Size sizeEst = EstimatedDataFitSize(false);
						//----------------------
						if (size != sizeEst)
							((UIRollerPanel)Parent).SetFlags(ElementInternalFlags.RearrangePanel, true);
					}
					else if (Parent is UIPanel)
					{
						//----------------------
						Size sizeEst = EstimatedDataFitSize(false);
						//----------------------
						if (size != sizeEst)
							SetSize(sizeEst, true);
					}
				}
			}
			//--------------
			int border = (m_rollerHeight - 2 * vp - Constants.DPIScaleY(1)) / 2;
			//--------------
			Size fullSize = FullCellArea;
			//--------------
			SetDocument(m_rows, m_columns, fullSize.Height, fullSize.Width, new Point(0, border - fullSize.Height / 2));
			//--------------
			if (count > 0)
			{
				int idx;
				idx = m_selectedIndex;
				// With no selection the first item is used as the scroll target.
				if (idx < 0)
					idx = 0;
				//--------------
				Point pos = IndexToPosition(idx);
				// The scroll is set with delay 0, so the position changes without animation during
				// layout.
				if (ScrollPosition != pos)
					SetScrollPosition(pos, 0);
			}
		}
		public override void ResetScrollPosition()
		{
			if (DataObjectCount > 0)
			{
				// With data the view jumps to the start without animation, selects the first item
				// and hides the auto scrollers; the base handles an empty roller.
				SetScrollPosition(Point.Empty, ScrollType.None);
				if (SelectedIndex != 0)
					SelectedIndex = 0;
				HideAutoScrollers();
				return;
			}
			base.ResetScrollPosition();
		}
		protected internal override void OnTouchScroll(UIScrollEventArgs e)
		{
			//---------------------
			if (bOnTouchScrollLocked)
				return;
			//---------------------
			bOnTouchScrollLocked = true;
			//---------------------
			int oldSelIdx = m_selectedIndex;
			bool moved = false;
			//---------------------
			if (e.Type == ScrollType.End || e.Type == ScrollType.ThumbTrack)
			{
				//---------------
				m_selectedIndex = PositionToIndex(e.NewScrollPosition, true);
				// The index from the scroll position is wrapped into range, e.g. 7 with 5 items
				// gives 2; with no data it becomes -1.
				m_selectedIndex = (DataObjectCount > 0) ? m_selectedIndex % DataObjectCount : -1;
				//---------------
				moved = !Moved();
			}
			//---------------------
			base.OnTouchScroll(e);
			//---------------------
			if (e.Type == ScrollType.End || e.Type == ScrollType.ThumbTrack)
			{
				//---------------------
				if (moved)
				{
					// Repaints the selected cell.
					Invalidate(SelectedIndex);
				}
				//---------------------
				if (oldSelIdx != m_selectedIndex)
				{
					int newSelIdx = m_selectedIndex;
					// The old index is restored before calling Select, so ChangeSelection sees the
					// change and the event reports the correct previous index.
					m_selectedIndex = oldSelIdx;
					Select(newSelIdx, false, 0);
				}
			}
			//---------------------
			bOnTouchScrollLocked = false;
		}
		protected override bool ShouldSerializeScrollBarsVisibility()
		{
			// None is the value the constructor sets, so only other visibilities are serialized.
			return ScrollBarsVisibility != ScrollBars.None;
		}
		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			//----------------------
			if (!e.Handled)
			{
				if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
				{
					// Up and Down are marked handled so they are not processed elsewhere.
					e.Handled = true;
				}
				else if (e.KeyCode == Keys.Left || e.KeyCode == Keys.Right || e.KeyCode == Keys.Tab)
				{
					//----------------------
					if (Parent is UIRollerPanel)
						((UIRollerPanel)Parent).ProcessKeyDown(e);
				}
			}
		}
		/// <summary>
		/// The OnInitializeStyle method is called when a style is associated with a Control.
		/// </summary>
		protected override void OnInitializeStyle(UIStyle style, string styleName)
		{
			base.OnInitializeStyle(style, styleName);
			if (BackgroundImage != null)
			{
				// A style with a background image sets the roller height to the image height.
				m_rollerHeight = BackgroundImage.Height;
			}
		}
		protected override bool ShouldSerializePadding()
		{
			//--------------------
			if (Style != null)
			{
				int hp = Style.Colors.Roller.HPadding;
				int vp = Style.Colors.Roller.VPadding;
				// Padding is serialized only when it differs from the style's DPI-scaled
				// horizontal and vertical roller padding; with no style it is always serialized.
				return Padding != Constants.DPIScaleThickness(hp, vp, hp, vp);
			}
			return true;
		}
		protected override bool ShouldSerializeScrollBarsMode()
		{
			return this.ScrollBarsMode != ScrollBarsMode.Default;
		}
		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			//--------------
			UIThemeStyle clr = style.Colors;
			//--------------
			UIRollerStyle roller = clr.Roller;
			Image rollerBack = null;
			//--------------
			UIBrush rollerBrush = UIAppearance.GetBrush(ref p.Normal);
			// The roller background has no border, and its image, when the theme provides one,
			// sets the roller height.
			rollerBrush.BorderThickness = 0;
			m_textAlignment = 0;
			//--------------

			if ((rollerBack = UIThemeManager.CurrentTheme.RollerBkgnd.SetBrushImage(rollerBrush, true)) != null)
				m_rollerHeight = rollerBack.Height;
			// Padding comes from the theme's roller style, the same values ShouldSerializePadding
			// compares against.
			Padding = new Thickness((int)roller.HPadding, (int)roller.VPadding, (int)roller.HPadding, (int)roller.VPadding);
			UIText fnt = UIAppearance.GetText(ref p.Normal);
			fnt.Font = roller.Text;
			fnt.ForeColor = Color.DimGray;
			//--------------
			if (style != null)
			{
				//--------------
				UIStyle title = style.AddElementStyle("Title");
				//--------------
				if (title != null)
				{
					p = title.UIBaseAppearance;
					title.m_padding = new Thickness(0, 0, 2, 2);
					title.m_textAlignment = 0;
					//--------------
					UIAppearance.SetBrush(ref p.Normal, roller.TitleBackColor, Color.Transparent, 0);
					fnt = UIAppearance.GetText(ref p.Normal);
					fnt.ForeColor = roller.TitleColor;
					fnt.Font = roller.Title;
				}
				//---------------------
				title = style.AddElementStyle("SelectedDataTemplate");
				//---------------------				
				if (title != null)
				{
					p = title.UIBaseAppearance;
					title.m_textAlignment = 0;
					UIAppearance.SetForeColor(ref p.Normal, Color.Black);
				}
			}
		}

		/// <summary>
		/// Zero until a style, image or background sets it; read directly by most size
		/// calculations.
		/// </summary>
		private int m_rollerHeight;
		private UILabel m_rollerTitle;
		private bool m_bShowRollerTitle = false;

		/// <summary>
		/// Set only for the duration of OnTouchScroll, to block nested calls.
		/// </summary>
		private bool bOnTouchScrollLocked = false;
	}
}
