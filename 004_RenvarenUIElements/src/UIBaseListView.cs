/*
 * Shows a bound list as a grid of cells, where each cell is drawn by a template control that is
 * positioned on one data row before it paints. Setting DataSource, DataSourceMember or the data
 * context leads to OnDataSourceChanged, which hooks a CurrencyManager and wraps its list for the
 * templates, then marks the layout dirty. DoLayoutUpdate then runs OnLayoutUpdated, which measures
 * the cell size through GetOptimalCellSize and sets rows, columns and the document size. Painting
 * first applies any pending layout, then CalculateDraw finds the visible range, which is kept in
 * m_viewX and m_viewY, and DrawItems places and draws one template per cell. Selection, click and
 * key handling keep m_selectedIndex and the binding manager's Position in step, and can scroll a
 * row into view.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Controls;
using Renvaren.UIElements.Internals;
using Renvaren.UIElements.Themes;
using Renvaren.UIElements.Binding;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Shows a bound list with per-row templates, cell sizing, optional rows of varying height,
	/// selection, and looping scroll.
	/// </summary>
	public class UIBaseListView : UIScrollView
	{
		#region constructor & overrides
		/// <summary>
		/// Passes no style or name to the base, so the bounce mode, scroll direction and flag
		/// defaults set in the internal constructor are not applied on this path.
		/// </summary>
		public UIBaseListView() : base(null, null)
		{
		}

		/// <summary>
		/// Starts with scrolling both ways on a single axis, touch input, clipping, scrollers, a
		/// stroked background, click reporting and loop scrolling enabled.
		/// </summary>
		internal UIBaseListView(UIStyle style, string name) : base(style, name)
		{
			BounceMode = BounceMode.HorizontalAndAlwaysVertical;
			m_allowedScrollDirection = ScrollDirection.BothSingle;
			m_scrollViewFlags = ScrollViewFlags.EnableScroll | ScrollViewFlags.DrawScrollers | ScrollViewFlags.ClipToBorders | ScrollViewFlags.StrokeBackground
							   | ScrollViewFlags.ShowBackground | ScrollViewFlags.EnableTouch
							   | ScrollViewFlags.ReturnClick | ScrollViewFlags.LoopScrolling;
		}

		/// <summary>
		/// Frees the row separator brush and drops the template list before the base class
		/// disposes.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (m_rowLineBrush != null)
			{
				m_rowLineBrush.Dispose();
				m_rowLineBrush = null;
			}
			m_templates = null;
			base.Dispose(disposing);
		}

		/// <summary>
		/// BothSingle is the value set by the internal constructor, so only other values are
		/// serialized.
		/// </summary>
		protected override bool ShouldSerializeAllowedScrollDirection()
		{
			return (m_allowedScrollDirection != ScrollDirection.BothSingle);
		}

		public override void ResetAllowedScrollDirection()
		{
			AllowedScrollDirection = ScrollDirection.BothSingle;
		}


		internal override TemplateList Templates
		{
			get { return m_templates; } 
		}

		/// <summary>
		/// Sets the number of slots in the template list; slots 0, 1 and 2 back DataTemplate,
		/// AlternateDataTemplate and SelectedDataTemplate.
		/// </summary>
		static internal int RowTemplateCount = 4;
		internal TemplateList m_templates = new TemplateList(RowTemplateCount);
		/// <summary>
		/// Fallback minimum cell size, 30 wide and 1 high, before any scaling.
		/// </summary>
		static internal Size DefaultMinCellSize = new Size(30, 1);
		/// <summary>
		/// Marks a dimension as unbounded: MeasureCellSize measures only the dimensions that hold
		/// this value and replaces them with the measured size.
		/// </summary>
		static internal int MAX_CONTENT_SIZE = int.MaxValue;
		static internal Size MaxContentSize = new Size(MAX_CONTENT_SIZE, MAX_CONTENT_SIZE);

		/// <summary>
		/// The vertical touch direction set here is also what makes Orientation read as Vertical by
		/// default.
		/// </summary>
		protected override void OnInitializeStyle(UIStyle style, string styleName)
		{
			base.OnInitializeStyle(style, styleName);
			ClipContentArea = true;
			SnapMode = ScrollSnapMode.SnapToGrid;
			TouchScrollDirection = ScrollDirection.Vertical;
		}

		/// <summary>
		/// The minimum cell size is scaled and truncated, so a factor of 1.5 turns 30x1 into 45x1.
		/// The setter then clamps the cell size, and clearing the auto height makes the next layout
		/// measure the cells again. Templates are scaled together with the list.
		/// </summary>
		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{
			if (specified != BoundsSpecified.None)
			{
				CellMinimumSize = new Size((int)(m_cellMinimumSize.Width * factor.Width), (int)(m_cellMinimumSize.Height * factor.Height));
				ResetAutoCellSize(false);
			}
			m_templates.Scale(factor);
			base.ScaleElement(factor, specified);
		}
		#endregion

		#region DataBinding
		/// <summary>
		/// Data source set directly; when it is set it takes precedence over DataSourceMember.
		/// </summary>
		object m_dataSource;
		string m_dataSourceMember;
		/// <summary>
		/// Currency manager obtained from BindingContext for the current data source; it gives the
		/// item count and the list position, and its events are hooked.
		/// </summary>
		CurrencyManager m_bindingManager;
		/// <summary>
		/// Wraps the source list and is shared as the DataContext of every template, so each
		/// template's own binding manager can be moved to the row it draws.
		/// </summary>
		TemplateDataCollection m_dataCollection;
		/// <summary>
		/// Set when the same source is assigned again or a layout update runs; it makes
		/// SelectTemplateData refresh row bindings, and OnPaint clears it after a full paint.
		/// </summary>
		bool bRefreshDataFlag;

		/// <summary>
		/// Binding manager of the current DataContext, hooked so that a change of its current item
		/// can re-derive a member-based data source.
		/// </summary>
		BindingManagerBase m_dataContextBindingManager;

		/// <summary>
		/// An empty name is stored as null. The change notice has force set to false, so it only
		/// acts when no explicit data source is set.
		/// </summary>
		public string DataSourceMember
		{
			get	{ return m_dataSourceMember; }
			set
			{
				if (m_dataSourceMember != value)
				{
					if (String.IsNullOrEmpty(value))
						value = null;
					m_dataSourceMember = value;
					NotifyDataSourceChanged(false);
				}
			}
		}

		protected virtual bool ShouldSerializeDataSourceMember()
		{
			return !String.IsNullOrEmpty(m_dataSourceMember);
		}

		public void ResetDataSourceMember()
		{
			DataSourceMember = null;
		}

		protected override object GetDataContext()
		{
			return DataSource;
		}

		/// <summary>
		/// An explicit source is returned as is. Otherwise a member equal to DataContextSource
		/// returns the data context itself, and any other member is read as a property of the
		/// context's current item. The result is null when there is no binding context, no data
		/// context or no binding manager.
		/// </summary>
		public virtual object DataSource
		{
			get
			{
				if (m_dataSource != null)
					return m_dataSource;
				if (!String.IsNullOrEmpty(m_dataSourceMember))
				{
					if (m_dataSourceMember.Equals(DataContextSource))
						return DataContext;
					BindingContext bindingContext = BindingContext;
					if (bindingContext != null)
					{
						object dataContext = DataContext;
						if (dataContext != null)
						{
							BindingManagerBase bindingManager = bindingContext[dataContext];
							if (bindingManager != null)
								return BindingHelper.GetPropertyValue(bindingManager, m_dataSourceMember, bindingManager.Current);
						}
					}
				}
				return null;
			}
			set
			{
				SetDataSource(value, false);
			}
		}

		protected virtual bool ShouldSerializeDataSource()
		{
			return m_dataSource != null;
		}

		public virtual void ResetDataSource()
		{
			DataSource = null;
		}

		/// <summary>
		/// Assigning the same source again does not rebind; it only sets the refresh flag so that
		/// the next paint re-reads row data.
		/// </summary>
		void SetDataSource(object value, bool force)
		{
			if (m_dataSource != value || force)
			{
				m_dataSource = value;
				NotifyDataSourceChanged(true);
			}
			else
				bRefreshDataFlag = true;
		}

		/// <summary>
		/// A forced call, or any call with no explicit source, resets the auto size and marks the
		/// layout dirty. The rebinding in OnDataSourceChanged runs only once a BindingContext
		/// exists; for an explicit source, OnBindingContextChanged repeats this later.
		/// </summary>
		void NotifyDataSourceChanged(bool force)
		{
			if (force || m_dataSource == null)
			{
				ResetAutoSizeValue();
				SetFlags(ElementInternalFlags.LayoutUpdated, true);
				if (BindingContext != null)
				{
					OnDataSourceChanged(EventArgs.Empty);
					Invalidate();
				}
			}
		}

		/// <summary>
		/// The old manager is unhooked and every derived state is cleared before the new source is
		/// checked. A source that yields no CurrencyManager throws ArgumentException. A plain
		/// IEnumerable that is not an IList leaves m_dataCollection null, so templates get a null
		/// DataContext while DataObjectCount still uses the manager's count.
		/// </summary>
		protected virtual void OnDataSourceChanged(EventArgs e)
		{
			m_templates.SetDataContext(null);
			m_dynamicRowsList = null;

			object newDataSource = DataSource;
			if (m_bindingManager != null)
				HookBindingManager(m_bindingManager, false);
			m_bindingManager = null;
			m_dataCollection = null;
			if (newDataSource != null)
			{
				if (newDataSource is IList || newDataSource is IListSource || newDataSource is IEnumerable)
				{
					m_bindingManager = BindingContext[newDataSource] as CurrencyManager;
					if (m_bindingManager != null)
						HookBindingManager(m_bindingManager, true);
				}
				if (m_bindingManager == null)
					throw new ArgumentException("Not an IList, IListSource or IEnumerable");
				IList ilist = (newDataSource is IListSource) ? ((IListSource)newDataSource).GetList() : (newDataSource as IList);
				if (ilist != null)
					m_dataCollection = new TemplateDataCollection(ilist);
			}
			// While the cell size and scroll position are reset, the container's layout suspension
			// counter is held up by one. UpdateLayout then runs once, only when this call brought
			// the counter back to zero. Nothing is suspended when this element's layout is already
			// suspended.
			UIElementControl supressRecalcLayout = (!IsLayoutSuspended) ? ElementContainer : null;
			if (supressRecalcLayout != null)
				supressRecalcLayout.m_bSuspendLayout++;

			if (HasFlags(ScrollViewFlags.AutoResizeCell))
				ResetAutoCellSize(false);
			else
				SetFlags(ElementInternalFlags.LayoutUpdated, true);
			// The flag is set only while the context's current item changes, so a re-derived
			// source keeps the current scroll position.
			if (!m_bNotResetPosition)
				ResetScrollPosition();

			if (supressRecalcLayout != null)
			{
				supressRecalcLayout.m_bSuspendLayout--;
				if (supressRecalcLayout.m_bSuspendLayout == 0)
					UpdateLayout();
			}
		}

		private void HookBindingManager(CurrencyManager cm, bool bHook)
		{
			if (bHook)
			{
				cm.PositionChanged += OnBindingManagerPositionChanged;
				cm.ListChanged += OnBindingManagerListChanged;
			}
			else
			{
				cm.PositionChanged -= OnBindingManagerPositionChanged;
				cm.ListChanged -= OnBindingManagerListChanged;
			}
		}

		/// <summary>
		/// Moves to the control's thread first. The dynamic row cache sees the change before the
		/// layout reacts to it. Added, deleted and moved items relayout; a reset also drops the row
		/// cache and the measured cell size. A changed item repaints only its own cell, and other
		/// change types are ignored.
		/// </summary>
		void OnBindingManagerListChanged(object sender, ListChangedEventArgs e)
		{
			if (InvokeRequired)
			{
				Invoke(new Action<object, ListChangedEventArgs>(OnBindingManagerListChanged), new object[] { sender, e });
				return;
			}

			if (m_dynamicRowsList != null)
				m_dynamicRowsList.OnDataChanged(e);

			switch (e.ListChangedType)
			{
				case ListChangedType.ItemAdded:
				case ListChangedType.ItemDeleted:
				case ListChangedType.ItemMoved:
					UpdateLayout();
					break;

				case ListChangedType.Reset:
					m_dynamicRowsList = null;
					ResetAutoCellSize(false);
					UpdateLayout();
					break;

				case ListChangedType.ItemChanged:
					ResetRowInfoCache(e.NewIndex);
					Invalidate(e.NewIndex);
					break;
			}
		}

		/// <summary>
		/// Follows the binding manager's position by selecting that row and scrolling it into view;
		/// the comparison skips the call when the selection already matches.
		/// </summary>
		void OnBindingManagerPositionChanged(object sender, EventArgs e)
		{
			if (InvokeRequired)
			{
				Invoke(new Action<object, EventArgs>(OnBindingManagerPositionChanged), new object[] { sender, e });
				return;
			}

			if (BindingManager != null && SelectedIndex != BindingManager.Position)
				Select(BindingManager.Position, true, 0);
		}

		protected CurrencyManager BindingManager
		{
			get { return m_bindingManager; }
		}


		/// <summary>
		/// Zero whenever no binding manager is hooked, so every index check in this class treats an
		/// unbound list as empty.
		/// </summary>
		internal virtual int DataObjectCount
		{
			get
			{
				if (m_bindingManager == null)
					return 0;
				return m_bindingManager.Count;
			}
		}

		void HookDataContextBindingManager(BindingManagerBase bmb, bool bHook)
		{
			if (bmb != null)
			{
				if (bHook)
					bmb.CurrentItemChanged += OnDataContextCurrentItemChanged;
				else
					bmb.CurrentItemChanged -= OnDataContextCurrentItemChanged;
			}
		}

		/// <summary>
		/// The data context's current item changed, so a member-derived source may now be another
		/// list; it is rebound without moving the scroll position.
		/// </summary>
		void OnDataContextCurrentItemChanged(object sender, EventArgs e)
		{
			m_bNotResetPosition = true;
			NotifyDataSourceChanged(false);
			m_bNotResetPosition = false;
		}

		/// <summary>
		/// Moves the CurrentItemChanged hook from the old context's binding manager to the new one
		/// before the base class handles the change and the source is re-derived.
		/// </summary>
		protected override void OnDataContextChanged(EventArgs e)
		{
			HookDataContextBindingManager(m_dataContextBindingManager, false);
			m_dataContextBindingManager = null;
			object dataContext = DataContext;
			if (dataContext != null)
			{
				m_dataContextBindingManager = BindingContext[dataContext];
				if (m_dataContextBindingManager != null)
					HookDataContextBindingManager(m_dataContextBindingManager, true);
			}
			base.OnDataContextChanged(e);
			NotifyDataSourceChanged(false);
		}

		/// <summary>
		/// Binding managers belong to a BindingContext, so an explicit source is forced through
		/// SetDataSource to get a manager from the new context.
		/// </summary>
		protected internal override void OnBindingContextChanged(EventArgs e)
		{
			if (m_dataSource != null)
				SetDataSource(m_dataSource, true);
			base.OnBindingContextChanged(e);
		}

		#endregion

		#region DataTemplate Selection

		bool m_bNotResetPosition;
		DataTemplateSelector m_dataTemplateSelector;

		/// <summary>
		/// Changing the selector drops the dynamic row cache, because row heights depend on the
		/// templates that are picked.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DataTemplateSelector DataTemplateSelector
		{
			get { return m_dataTemplateSelector; }
			set
			{
				if (m_dataTemplateSelector != value)
				{
					m_dynamicRowsList = null;
					m_dataTemplateSelector = value;
					Invalidate();
				}
			}
		}

		protected virtual bool ShouldSerializeDataTemplateSelector()
		{
			return DataTemplateSelector != null;
		}

		public virtual void ResetDataTemplateSelector()
		{
			DataTemplateSelector = null;
		}

		internal UIPanel m_activeTemplate;
		/// <summary>
		/// Receives key down and key up events first while it has focus.
		/// </summary>
		internal UIElement m_activeElement;

		/// <summary>
		/// An index outside the bound items becomes -1 with a null item; without a binding manager
		/// the index passes through unchanged. The chosen template is registered when needed,
		/// pointed at the row's data, and its height is reported to the dynamic row cache.
		/// Painting, measuring and bounds queries all rely on these side effects.
		/// </summary>
		protected internal UIControl SelectTemplate(int itemIndex)
		{
			object item = null;
			if (BindingManager != null)
			{
				if (itemIndex >= 0 && itemIndex < DataObjectCount)
					item = BindingManager.List[itemIndex];
				else
					itemIndex = -1;
			}

			UIControl template = SelectTemplate(item, itemIndex);
			if (template != null && template != m_activeTemplate && !template.IsTemplate)
				template.RegisterAsTemplate(this);
			SelectTemplateData(template, itemIndex);
			if (m_dynamicRowsList != null)
			{
				bool bDynamic = false;
				int height = TemplateHeight(template, out bDynamic);
				m_dynamicRowsList.OnHeightChanged(itemIndex, height);
			}
			return template;
		}

		/// <summary>
		/// The selector is asked first, and the built-in choice is used when it returns null.
		/// </summary>
		protected virtual UIControl SelectTemplate(object item, int itemIndex)
		{
			UIControl template = null;
			if (DataTemplateSelector != null)
				template = DataTemplateSelector.SelectTemplate(this, item, itemIndex);
			if (template == null)
				template = SelectDefaultTemplate(item, itemIndex);
			return template;
		}

		/// <summary>
		/// The selected template wins for the selected row. The alternate template is used for odd
		/// indexes only when one is set: index 3 gets it and index 4 gets DataTemplate. In C# -1 %
		/// 2 is -1, so index -1 falls to DataTemplate.
		/// </summary>
		internal UIControl SelectDefaultTemplate(object item, int itemIndex)
		{
			if (itemIndex >= 0 && itemIndex == SelectedIndex && SelectedDataTemplate != null)
				return SelectedDataTemplate;
			if (m_templates[1] != null && (itemIndex % 2 == 1))
				return AlternateDataTemplate;
			return DataTemplate;
		}

		/// <summary>
		/// Each template binds to the shared collection through its own BindingContext, so moving
		/// that manager's Position to itemIndex shows that row's values. When the refresh flag is
		/// set and the position already equals the index, Refresh makes the bindings read the row
		/// again.
		/// </summary>
		protected void SelectTemplateData(UIControl template, int itemIndex)
		{
			if (template != null)
			{
				template.DataContext = m_dataCollection;
				if (itemIndex >= 0 && m_dataCollection != null)
				{
					BindingManagerBase bindingManager = template.BindingContext[m_dataCollection];
					if (bindingManager != null && bindingManager is CurrencyManager)
					{
						if (bRefreshDataFlag && bindingManager.Position == itemIndex)
							((CurrencyManager)bindingManager).Refresh();
						bindingManager.Position = itemIndex;
					}
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual UIControl DataTemplate
		{
			get { return m_templates[0]; }
			set { SetTemplate(0, value); }
		}

		/// <summary>
		/// The old template is detached from its container and loses its Template flag. The row
		/// cache and auto size are dropped because cell sizes may change, and the layout is rebuilt
		/// at once.
		/// </summary>
		private void SetTemplate(int id, UIControl value)
		{
			if (m_templates[id] != value)
			{
				ResetAutoSizeValue();
				if (m_templates[id] != null)
				{
					m_templates[id].SetContainer(null, null);
					m_templates[id].SetFlags(ElementInternalFlags.Template, false);
				}
				m_dynamicRowsList = null;
				m_templates[id] = value;
				if (value != null)
					value.RegisterAsTemplate(this);
				UpdateLayout();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual UIControl AlternateDataTemplate
		{
			get { return m_templates[1]; }
			set { SetTemplate(1, value); }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual UIControl SelectedDataTemplate
		{
			get { return m_templates[2]; }
			set { SetTemplate(2, value); }
		}
		#endregion

		#region Cells Properties
		/// <summary>
		/// A negative top or bottom value is raised to 0, so a top of -3 is stored as 0; the left
		/// and right values are kept as given.
		/// </summary>
		Thickness m_cellPadding = Thickness.Empty;
		[DefaultValue("0,0,0,0")]
		public Thickness CellPadding
		{
			get { return m_cellPadding; }
			set
			{
				if (value.Top < 0)
					value.Top = 0;
				if (value.Bottom < 0)
					value.Bottom = 0;
				if (m_cellPadding != value)
				{
					m_cellPadding = value;
					Invalidate();
				}
			}
		}

		protected internal override Size DefaultSize
		{
			get { return new Size(80, 100); }
		}

		/// <summary>
		/// OnLayoutUpdated resets this to 1; only the horizontal layout in UpdateDocumentSize
		/// computes more columns.
		/// </summary>
		internal int m_columns = 1;

		/// <summary>
		/// The step between cells: a 100x20 cell with a horizontal padding of 4 and a vertical
		/// padding of 6 gives 104x26, and grid positions are multiples of it.
		/// </summary>
		internal Size FullCellArea
		{
			get
			{
				return new Size(m_cellSize.Width + m_cellPadding.Horizontal, m_cellSize.Height + m_cellPadding.Vertical);
			}
		}

		/// <summary>
		/// Starts at 1x1; OnResize treats a height of 1 as a size that was never measured.
		/// </summary>
		internal Size m_cellSize = new Size(1, 1);
		Size m_cellMinimumSize = DefaultMinCellSize;
		/// <summary>
		/// Height of the separator drawn at the bottom of each cell, used only when m_rowLineBrush
		/// is set.
		/// </summary>
		internal int m_itemLineThickness;
		/// <summary>
		/// Cached measured cell size; a height of 0 makes GetOptimalCellSize measure again.
		/// </summary>
		internal Size m_AutoCellSize = Size.Empty;
		internal SolidBrush m_rowLineBrush;

		/// <summary>
		/// Orientation is stored as TouchScrollDirection; any direction other than Horizontal,
		/// including BothSingle, reads as Vertical.
		/// </summary>
		[DefaultValue(Orientation.Vertical)]
		public Orientation Orientation
		{
			get { return TouchScrollDirection == ScrollDirection.Horizontal ? Orientation.Horizontal : Orientation.Vertical; }
			set
			{
				if (Orientation != value)
				{
					TouchScrollDirection = value == Orientation.Vertical ? ScrollDirection.Vertical : ScrollDirection.Horizontal;
					SetFlags(ElementInternalFlags.LayoutUpdated, true);
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Each dimension is raised to the minimum first, so with a minimum of 30x1 a value of
		/// 10x20 becomes 30x20. A value of zero or less that is still left throws, and an explicit
		/// size turns automatic cell resizing off.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Size CellSize
		{
			get	{ return m_cellSize; }
			set
			{
				if (value.Width < m_cellMinimumSize.Width)
					value.Width = m_cellMinimumSize.Width;
				if (value.Height < m_cellMinimumSize.Height)
					value.Height = m_cellMinimumSize.Height;

				if (m_cellSize != value)
				{
					if (value.Width <= 0 || value.Height <= 0)
						throw new ArgumentException("Value must be a positive number.");
					m_cellSize = value;
					SetFlags(ElementInternalFlags.LayoutUpdated, true);
					SetFlags(ScrollViewFlags.AutoResizeCell, false);
				}
			}
		}

		/// <summary>
		/// The new minimum is checked against the measured auto size, not the current cell size.
		/// When the measured size is 0x0 and the new minimum is 30x1, the cell becomes 30x1. A
		/// repaint happens only when the cell size actually changed.
		/// </summary>
		public Size CellMinimumSize
		{
			get	{ return m_cellMinimumSize; }
			set
			{
				if (m_cellMinimumSize != value)
				{
					Size cellSizeOld = m_cellSize;
					m_cellMinimumSize = value;
					if (m_AutoCellSize.Width < m_cellMinimumSize.Width)
					{
						m_cellSize.Width = m_cellMinimumSize.Width;
						SetFlags(ElementInternalFlags.LayoutUpdated, true);
					}
					if (m_AutoCellSize.Height < m_cellMinimumSize.Height)
					{
						m_cellSize.Height = m_cellMinimumSize.Height;
						SetFlags(ElementInternalFlags.LayoutUpdated, true);
					}
					if (cellSizeOld != m_cellSize)
					{
						if (Parent != null && HasFlags(ScrollViewFlags.AutoResizeCell) && HasFlags(ElementInternalFlags.LayoutUpdated))
							Parent.SetFlags(ElementInternalFlags.RearrangePanel, false);
						Invalidate();
					}
				}
			}
		}

		protected virtual bool ShouldSerializeCellMinimumSize()
		{
			// The default is compared after DPI scaling, so an unchanged 30x1 minimum on a scaled
			// display is not serialized.
			return (m_cellMinimumSize != Constants.DPIScaleSize(30, 1));
		}

		/// <summary>
		/// Row count; in the vertical layout it equals the item count, and in the horizontal layout
		/// it is the number of rows that fit.
		/// </summary>
		internal int m_rows;
		/// <summary>
		/// Used by EnsureVisible when a negative timeout is passed.
		/// </summary>
		private int m_animationDelay = 300;

		/// <summary>
		/// Read from the last painted vertical range, so the value is only as current as the last
		/// paint.
		/// </summary>
		internal int TopVisibleRow
		{
			get { return m_viewY.StartIndex; }
		}

		internal int BottomVisibleRow
		{
			get { return m_viewY.EndIndex; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int AnimationDelay
		{
			get { return m_animationDelay; }
			set { m_animationDelay = value; }
		}

		/// <summary>
		/// Returns Rectangle.Empty for an index out of range or an empty document. The rectangle
		/// comes from the grid only, without the scroll position. With one column, a full cell of
		/// 104x26 and left and top padding of 2 and 3, index 3 gives x 2, y 3+78=81 and a size of
		/// 100x20. SelectTemplate also moves that template onto the row.
		/// </summary>
		public Rectangle GetCellBounds(int iIndex)
		{
			if (iIndex >= 0 && iIndex < DataObjectCount)
				if (!DocumentSize.IsEmpty)
				{
					if (m_dynamicRowsList != null)
						return m_dynamicRowsList.GetCellBounds(iIndex, ref m_viewY);

					UIControl template = SelectTemplate(iIndex);
					if (template != null)
					{
						int row, col;
						if (TouchScrollDirection == ScrollDirection.Horizontal)
						{
							col = iIndex / m_rows;
							row = iIndex % m_rows;
						}
						else
						{
							row = iIndex / m_columns;
							col = iIndex % m_columns;
						}
						Size full = FullCellArea;
						Rectangle itemBounds = new Rectangle(m_cellPadding.Left + (col * full.Width), m_cellPadding.Top + (row * full.Height), m_cellSize.Width, m_cellSize.Height);
						return itemBounds;
					}
				}
			return Rectangle.Empty;
		}

		public bool IsVisible(int iIndex, ref Rectangle cell)
		{
			if (iIndex >= 0 && iIndex < DataObjectCount)
			{
				cell = GetCellBounds(iIndex);
				return cell.IntersectsWith(Bounds);
			}
			return false;
		}

		/// <summary>
		/// With fixed rows the cell's rectangle is repainted. With dynamic rows only rows in the
		/// last painted range are handled: heights are summed from the first visible row, each plus
		/// the vertical padding. The content rectangle is then shifted down to that row's top and
		/// repainted. An unknown height (negative) stops the walk early. A selected row above the
		/// view repaints all content.
		/// </summary>
		public void Invalidate(int iIndex)
		{
			if (m_dynamicRowsList == null)
			{
				Rectangle cell = GetCellBounds(iIndex);
				InvalidateContent(cell);
				return;
			}

			if (m_viewY.StartIndex <= iIndex && iIndex <= m_viewY.EndIndex)
			{
				Rectangle bounds = ContentRectangle;
				int pos = m_viewY.StartViewPos;
				int spaceV = m_cellPadding.Vertical;
				int rowHeight;
				for (int i = m_viewY.StartIndex; i < iIndex; i++)
				{
					rowHeight = m_dynamicRowsList.GetRowHeight(i);
					if (rowHeight < 0)
					{
						bounds.Y += pos;
						Invalidate(bounds);
						return;
					}
					pos += rowHeight + spaceV;
				}
				bounds.Y += pos;
				Invalidate(bounds);
			}
			else if (m_viewY.StartIndex > iIndex && iIndex == m_selectedIndex)
				InvalidateContent();
		}

		/// <summary>
		/// The index is clamped to the range 0 to DataObjectCount. With one column and a full cell
		/// of 104x26, index 7 gives (0, 182).
		/// </summary>
		internal Point IndexToScrollPos(int iIndex)
		{
			if (iIndex < 0)
				iIndex = 0;
			if (iIndex > DataObjectCount)
				iIndex = DataObjectCount;

			int row, col;
			if (TouchScrollDirection == ScrollDirection.Horizontal)
			{
				row = iIndex / m_rows;
				col = iIndex % m_rows;
			}
			else
			{
				row = iIndex / m_columns;
				col = iIndex % m_columns;
			}
			Size cellArea = FullCellArea;
			return new Point(col * cellArea.Width, row * cellArea.Height);
		}

		/// <summary>
		/// The column offset is adjusted only when there is more than one column. Rows are always
		/// checked. With a timeout the scroll is animated after a synchronous repaint; otherwise it
		/// jumps at once. The return value tells whether the scroll position moved.
		/// </summary>
		public bool EnsureVisible(int iIndex, int animationTimeout)
		{
			Size contentSize = ContentSize;
			Size cellArea = FullCellArea;
			Point scroll = ScrollPosition;
			if (animationTimeout < 0)
				animationTimeout = m_animationDelay;
			int row, col;
			if (TouchScrollDirection == ScrollDirection.Horizontal)
			{
				row = iIndex / m_rows;
				col = iIndex % m_rows;
			}
			else
			{
				row = iIndex / m_columns;
				col = iIndex % m_columns;
			}
			if (m_columns > 1)
				scroll.X = CalculateVisibility(scroll.X, scroll.X - ViewOrigin.X, col, m_columns, cellArea.Width, contentSize.Width);
			scroll.Y = CalculateVisibility(scroll.Y, scroll.Y - ViewOrigin.Y, row, m_rows, cellArea.Height, contentSize.Height);
			if (scroll != ScrollPosition)
			{
				if (animationTimeout > 0)
				{
					Refresh();
					SetScrollPosition(scroll, animationTimeout);
				}
				else
				{
					ScrollPosition = scroll;
					Invalidate();
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Here y is the offset of the view from the scroll origin, and start and last are the
		/// first and last visible cells. A cell above the view is scrolled to the top; a cell below
		/// or cut off is scrolled near the bottom. With cells of 26, a view of 100 and y 0, the
		/// visible cells are 0 to 3, and index 5 returns 3*26=78. An index outside [0, count) keeps
		/// pos.
		/// </summary>
		private int CalculateVisibility(int pos, int y, int index, int count, int cellSize, int contentSize)
		{
			if (index >= 0 && index < count)
			{
				int start = (y) / cellSize;
				int last = (y + contentSize - 1) / cellSize;
				if (index < start)
					return index * cellSize;
				else if (index > last || ((index + 1) * cellSize - y - 1) > contentSize)
				{
					int idx = last - start;
					index -= idx - 1;
					if (index < 0)
						index = 0;
					return index * cellSize;
				}
			}
			return pos;
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool EnableAutoResizeCell
		{
			get { return HasFlags(ScrollViewFlags.AutoResizeCell); }
			set
			{
				// Only a real change of the flag resets the auto size, with an immediate layout.
				if (SetFlags(ScrollViewFlags.AutoResizeCell, value))
					ResetAutoCellSize(true);
			}
		}

		/// <summary>
		/// Does nothing unless automatic cell resizing is on. Clearing the measured height makes
		/// the next GetOptimalCellSize measure again, and the layout runs now or on the next paint,
		/// depending on the argument.
		/// </summary>
		public void ResetAutoCellSize(bool bRecalculateDocument)
		{
			if (HasFlags(ScrollViewFlags.AutoResizeCell))
			{
				m_AutoCellSize.Height = 0;
				if (bRecalculateDocument)
					UpdateLayout();
				else
					SetFlags(ElementInternalFlags.LayoutUpdated, true);
			}
		}

		/// <summary>
		/// Clears the selection before the base scroll reset.
		/// </summary>
		public override void ResetScrollPosition()
		{
			if (SelectedIndex != -1)
				SelectedIndex = -1;
			base.ResetScrollPosition();
		}

		/// <summary>
		/// Only dimensions equal to MAX_CONTENT_SIZE are measured and replaced. An available size
		/// of (200, MAX) with a measured size of (150, 24) returns (200, 24). The container's
		/// graphics are used when there is a container, and screen graphics otherwise.
		/// </summary>
		protected Size MeasureCellSize(Size availableSize)
		{
			if (availableSize.Width == MAX_CONTENT_SIZE || availableSize.Height == MAX_CONTENT_SIZE)
			{
				Size contentSize = Size.Empty;
				if (ElementContainer != null)
				{
					using (Graphics gx = ElementContainer.CreateGraphics())
						contentSize = MeasureCellSize(gx, availableSize);
				}
				else
				{
					using (Renvaren.Drawing.ScreenGraphics gx = new Renvaren.Drawing.ScreenGraphics())
						contentSize = MeasureCellSize(gx.Graphics, availableSize);
				}

				if (availableSize.Width == MAX_CONTENT_SIZE)
					availableSize.Width = contentSize.Width;
				if (availableSize.Height == MAX_CONTENT_SIZE)
					availableSize.Height = contentSize.Height;
			}
			return availableSize;
		}

		/// <summary>
		/// All items are measured only when the width is unbounded; otherwise item 0 stands for all
		/// of them. A cached layout size is reused unless the template needs measuring or its
		/// height is 0. The largest width and height are kept, so heights of 20 and 32 give 32.
		/// </summary>
		protected virtual Size MeasureCellSize(Graphics gx, Size availableSize)
		{
			int count = DataObjectCount;
			if (count > 0)
			{
				Size maxSize = Size.Empty;
				if (availableSize.Width != MAX_CONTENT_SIZE)
					count = 1;
				for (int i = 0; i < count; i++)
				{
					UIControl template = SelectTemplate(i);
					if (template != null)
					{
						Size size = template.MeasureNeeded() ? Size.Empty : template.Layout.Size;
						if (size.Height == 0)
							size = template.Measure(gx, availableSize);
						if (maxSize.Width < size.Width)
							maxSize.Width = size.Width;
						if (maxSize.Height < size.Height)
							maxSize.Height = size.Height;
					}
				}
				return maxSize;
			}
			return Size.Empty;
		}

		/// <summary>
		/// The selection is cleared for a moment, so item 0 is measured with its normal template
		/// rather than the selected one. When neither axis stretches, the template's layout size is
		/// used directly. A stretched UIUserPanel that does not size itself gets the content width
		/// minus padding, per column: 200 minus 4 over 1 column gives 196.
		/// </summary>
		protected System.Drawing.Size MeasureCellSize()
		{
			int idxSel = m_selectedIndex;
			m_selectedIndex = -1;
			UIControl template = (DataObjectCount > 0) ? SelectTemplate(0) : DataTemplate;
			ElementLayout lt = template.Layout;
			m_selectedIndex = idxSel;

			if (lt.HorizontalAlignment != HAlignment.Stretch && lt.VerticalAlignment != VAlignment.Stretch)
				return lt.Size;

			Size availableSize = MaxContentSize;
			if (lt.HorizontalAlignment != HAlignment.Stretch)
				availableSize.Width = lt.Width;
			else if (template is UIUserPanel && !template.AutoSize)
				availableSize.Width = (ContentSize.Width - m_cellPadding.Horizontal) / m_columns;

			if (lt.VerticalAlignment != VAlignment.Stretch)
				availableSize.Height = lt.Height;

			return MeasureCellSize(availableSize);
		}

		internal int m_oldFontHeight;

		/// <summary>
		/// A negative count or one above the item count means all items. The height is one cell
		/// times the count, so 3 items of 100x20 give 100x60 before CorrectMeasure; padding is not
		/// added.
		/// </summary>
		internal System.Drawing.Size Measure(int count)
		{
			int itemCount = DataObjectCount;
			if (count < 0 || count > itemCount)
				count = itemCount;
			Size csize = Size.Empty;
			if (count > 0)
			{
				csize = GetOptimalCellSize();
				csize.Height *= count;
			}
			return CorrectMeasure(csize);
		}

		/// <summary>
		/// The graphics and the available size are ignored; the list is sized for all its items.
		/// </summary>
		protected internal override System.Drawing.Size Measure(System.Drawing.Graphics gx, System.Drawing.Size availableSize)
		{
			return Measure(-1);
		}

		/// <summary>
		/// A null template is picked by index, and the cell height is returned when none is found.
		/// Only a vertically stretched template is measured, with an unbounded height and the cell
		/// width when it also stretches horizontally; an empty result falls back to the cell size.
		/// </summary>
		internal int MeasureTemplateHeight(Graphics gx, UIControl tmp, int iIndex)
		{
			if (tmp == null)
			{
				if ((tmp = SelectTemplate(iIndex)) == null)
					return m_cellSize.Height;
			}
			Size size = tmp.Size;
			if (tmp.VerticalAlignment == VAlignment.Stretch)
			{
				if (tmp.HorizontalAlignment == HAlignment.Stretch)
					size.Width = m_cellSize.Width;
				size.Height = MAX_CONTENT_SIZE;
				if (gx != null)
					size = tmp.Measure(gx, size);
				else
				{
					using (Graphics gxTmp = ElementContainer.CreateGraphics())
						size = tmp.Measure(gxTmp, size);
				}
				if (size.IsEmpty)
					size = m_cellSize;
			}
			return size.Height;
		}

		/// <summary>
		/// Vertical grids are filled row by row and horizontal grids column by column: with 3
		/// columns, row 2 and column 1 give 7; with 4 rows, row 1 and column 2 give 9.
		/// </summary>
		internal int ToIndex(int row, int col)
		{
			if (TouchScrollDirection == ScrollDirection.Horizontal)
				return col * m_rows + row;
			return row * m_columns + col;
		}

		/// <summary>
		/// Only the scroll axis is divided. With fixLoopMargins the index wraps into the item
		/// range: 5 items, a cell height of 26 and y -30 give -1, then 49, then 4. Otherwise
		/// negative positions round down, so -30 gives -2, and the result is not clamped. With no
		/// items 0 is returned.
		/// </summary>
		public int PositionToIndex(Point p, bool fixLoopMargins)
		{
			int index = 0;
			int count;
			if ((count = DataObjectCount) > 0)
			{
				if (fixLoopMargins)
				{
					if (TouchScrollDirection == ScrollDirection.Vertical)
						index = p.Y / FullCellArea.Height;
					else
						index = p.X / FullCellArea.Width;
					if (index < 0)
						index += 10 * count;
					index %= count;
				}
				else if (TouchScrollDirection == ScrollDirection.Vertical)
				{
					if (p.Y < 0)
						p.Y -= FullCellArea.Height - 1;
					index = p.Y / FullCellArea.Height;
				}
				else
				{
					if (p.X < 0)
						p.X -= FullCellArea.Width - 1;
					index = p.X / FullCellArea.Width;
				}
			}
			return index;
		}

		/// <summary>
		/// Same grid mapping as GetCellBounds, but without padding.
		/// </summary>
		public Point IndexToPosition(int iIndex)
		{
			int row, col;
			if (TouchScrollDirection == ScrollDirection.Horizontal)
			{
				col = iIndex / m_rows;
				row = iIndex % m_rows;
			}
			else
			{
				row = iIndex / m_columns;
				col = iIndex % m_columns;
			}
			return new Point(col * FullCellArea.Width, row * FullCellArea.Height);
		}

		#endregion
		#region Active cell selection

		/// <summary>
		/// -1 means no selection.
		/// </summary>
		internal int m_selectedIndex = -1;
		/// <summary>
		/// Source of the current change, passed in the selection events; click and key handlers set
		/// it for one call and then reset it to None.
		/// </summary>
		internal ChangeAction m_selectionAction;

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectedIndex
		{
			get { return m_selectedIndex; }
			set { Select(value, false, -1); }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object SelectedItem
		{
			// Null when nothing is selected, the list is unbound or the index is past the end.
			get
			{
				int idx = SelectedIndex;
				return ((idx >= 0) && (BindingManager != null) && (idx < BindingManager.Count)) ? BindingManager.List[idx] : null;
			}
			// Finds the first list item equal to the value and selects it. An item equal to the
			// current selection, or a value with no match, leaves the selection alone. A null
			// value or a missing binding manager clears the selection.
			set
			{
				if (BindingManager != null && value != null)
				{
					object tmpRowData = SelectedItem;
					if (tmpRowData == null || !value.Equals(tmpRowData))
						for (int i = 0; i < DataObjectCount; i++)
						{
							object item = BindingManager.List[i];
							if (item != null && value.Equals(item))
							{
								SelectedIndex = i;
								return;
							}
						}
				}
				else
					SelectedIndex = -1;
			}
		}

		public void Select(int iIndex, bool ensureVisible)
		{
			Select(iIndex, ensureVisible, -1);
		}

		/// <summary>
		/// With no items the index becomes -1, and a too-large index is clamped to the last item,
		/// so 10 with 3 items gives 2. Values below -1 are not clamped. A cancelled
		/// SelectedIndexChanging keeps the old selection; otherwise the new index is also pushed to
		/// the binding manager's Position.
		/// </summary>
		internal bool ChangeSelection(int iIndex)
		{
			int oldSelected = SelectedIndex;
			if (DataObjectCount == 0)
				iIndex = -1;
			else if (DataObjectCount <= iIndex)
				iIndex = DataObjectCount - 1;
			if (iIndex != oldSelected)
			{
				SelectedIndexChangingEventArgs e = new SelectedIndexChangingEventArgs(iIndex, oldSelected, m_selectionAction);
				OnSelectedIndexChanging(e);
				if (e.Cancel)
					return false;
				m_selectedIndex = iIndex;
				if (m_selectedIndex >= 0 && BindingManager != null)
					BindingManager.Position = m_selectedIndex;
				return true;
			}
			return false;
		}

		/// <summary>
		/// The old and new rows are repainted only when the element is shown, not a template and
		/// can be invalidated. Invalidate(int) reads m_selectedIndex for rows above the view, so
		/// the old index is put in for that one call. Row caches are reset because the selected
		/// template may have another height. When EnsureVisible scrolled, the forced Update is
		/// skipped. Change events are raised even when nothing was repainted.
		/// </summary>
		public virtual bool Select(int iIndex, bool ensureVisible, int animationDelay)
		{
			int oldSelected = SelectedIndex;
			if (ChangeSelection(iIndex))
			{
				if (!IsLayoutSuspended && ElementContainer.Visible && !IsTemplate && CanInvalidate)
				{
					bool bUpdate = false;
					if (oldSelected >= 0)
					{
						int num = m_selectedIndex;
						m_selectedIndex = oldSelected;
						Invalidate(m_selectedIndex);
						m_selectedIndex = num;

						ResetRowInfoCache(oldSelected);
						bUpdate = true;
					}
					if (m_selectedIndex >= 0)
					{
						bUpdate = true;
						ResetRowInfoCache(m_selectedIndex);
						if (!(ensureVisible && EnsureVisible(m_selectedIndex, animationDelay)))
							Invalidate(m_selectedIndex);
						else
							bUpdate = false;
					}
					if (bUpdate)
						ElementContainer.Update();
				}
				OnSelectedItemChanged(EventArgs.Empty);
				OnSelectedIndexChanged(new SelectedIndexChangedEventArgs(m_selectedIndex, oldSelected, m_selectionAction));
				return true;
			}
			return false;
		}

		public event SelectedIndexChangingEventHandler SelectedIndexChanging;

		/// <summary>
		/// SelectionNtfLocked silences this event and SelectedIndexChanged, but not
		/// SelectedItemChanged.
		/// </summary>
		protected virtual void OnSelectedIndexChanging(SelectedIndexChangingEventArgs e)
		{
			if (SelectedIndexChanging != null && !HasFlags(ScrollViewFlags.SelectionNtfLocked))
				SelectedIndexChanging(this, e);
		}

		public event SelectedIndexChangedEventHandler SelectedIndexChanged;

		protected virtual void OnSelectedIndexChanged(SelectedIndexChangedEventArgs e)
		{
			if (SelectedIndexChanged != null && !HasFlags(ScrollViewFlags.SelectionNtfLocked))
				SelectedIndexChanged(this, e);
		}

		public event EventHandler SelectedItemChanged;
		protected virtual void OnSelectedItemChanged(EventArgs args)
		{
			if (SelectedItemChanged != null)
				SelectedItemChanged(this, args);
		}

		/// <summary>
		/// A pending layout is applied before painting, so cell size and row counts are current
		/// during OnPaint.
		/// </summary>
		internal override void DrawElement(UIPaintEventArgs e, Point pos)
		{
			if (HasFlags(ElementInternalFlags.LayoutUpdated))
				DoLayoutUpdate();

			ValidateLoopScroll();
			base.DrawElement(e, pos);
		}

		/// <summary>
		/// Nothing is drawn without items or with an empty cell. The clip is narrowed to rect, and
		/// CalculateDraw stores the visible range per axis in m_viewX and m_viewY. The first
		/// DrawItems pass draws every cell except the selected one and reports whether the selected
		/// one was in range. The second pass draws only that cell, so it paints over its
		/// neighbours.
		/// </summary>
		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			if (DataObjectCount == 0)
				return;
			Size cellSize = CellSize;
			if (cellSize.Width <= 0 || cellSize.Height <= 0)
				return;
			m_templates.Enabled(Enabled);
			UIControl active;
			if ((active = Templates[2]) != null)
			{
				if (Focused)
					active.CreateActualDrawObjects(ElementState.Focused);
				else
					active.CreateActualDrawObjects(Enabled ? ElementState.Normal : ElementState.Disabled);
			}

			Rectangle clipBounds = ActualDrawObjects.ClipRectangle;
			ListViewDrawInfo drawX = new ListViewDrawInfo(clipBounds.Left, clipBounds.Right);
			ListViewDrawInfo drawY = new ListViewDrawInfo(clipBounds.Top, clipBounds.Bottom);
			bool bHasSelected = false;

			if (drawY.StartClipPos < rect.Top)
				drawY.StartClipPos = rect.Top;
			if (drawY.EndClipPos > rect.Bottom)
				drawY.EndClipPos = rect.Bottom;
			if (drawX.StartClipPos < rect.Left)
				drawX.StartClipPos = rect.Left;
			if (drawX.EndClipPos > rect.Right)
				drawX.EndClipPos = rect.Right;

			drawX.CanScrollInLoop = drawY.CanScrollInLoop = CanScrollInLoop();

			CalculateDraw(ref m_viewX, ref drawX, ScrollPosition.X, ViewOrigin.X, cellSize.Width + m_cellPadding.Horizontal, m_columns, rect.Left, rect.Right);
			if (m_dynamicRowsList != null)
				m_dynamicRowsList.CalculateDraw(e.Graphics, ref m_viewY, ref drawY, ScrollPosition.Y, ViewOrigin.Y, m_rows, rect.Top, rect.Bottom);
			else
				CalculateDraw(ref m_viewY, ref drawY, ScrollPosition.Y, ViewOrigin.Y, cellSize.Height + m_cellPadding.Vertical, m_rows, rect.Top, rect.Bottom);

			drawX.StartDrawPos += m_cellPadding.Left;
			drawY.StartDrawPos += m_cellPadding.Top;
			DrawItems(e, ref drawX, ref drawY, ref bHasSelected);
			if (bHasSelected && m_selectedIndex >= 0)
				DrawItems(e, ref drawX, ref drawY, ref bHasSelected);

			// Stored view positions are kept relative to the painted rectangle's origin.
			m_viewX.OffsetView(-rect.Left);
			m_viewY.OffsetView(-rect.Top);
			// Every visible row has been bound again by now, so forced refreshes stop here.
			bRefreshDataFlag = false;
		}

		/// <summary>
		/// Repaints because the selected template uses a focused or a normal look.
		/// </summary>
		protected internal override void OnLostFocus()
		{
			base.OnLostFocus();
			Invalidate();
		}

		protected internal override void OnGotFocus()
		{
			base.OnGotFocus();
			Invalidate();
		}

		/// <summary>
		/// Looping also needs content that at least fills the viewport along the scroll axis: 3
		/// rows of 26 give 78, which does not fill 100, so there is no loop.
		/// </summary>
		internal override bool CanScrollInLoop()
		{
			if (!base.CanScrollInLoop())
				return false;
			if (TouchScrollDirection == ScrollDirection.Horizontal)
			{
				if (m_columns * FullCellArea.Width < ContentSize.Width)
					return false;
			}
			else if (TouchScrollDirection == ScrollDirection.Vertical)
			{
				if (m_rows * FullCellArea.Height < ContentSize.Height)
					return false;
			}
			return true;
		}

		/// <summary>
		/// iX starts at the first visible row and iY at the first visible column. When looping, an
		/// index past the end wraps to 0; without looping, such an index ends the loop and a
		/// negative index is skipped one cell at a time. bSelected chooses which cells this pass
		/// draws and returns whether the selected cell was met. The separator is drawn at the
		/// bottom of each drawn cell, across the clip width.
		/// </summary>
		void DrawItems(UIPaintEventArgs e, ref ListViewDrawInfo drawX, ref ListViewDrawInfo drawY, ref bool bSelected)
		{
			Rectangle clip = e.Clip.Rectangle;
			Graphics gx = e.Graphics;
			Point origin = new Point(drawX.StartDrawPos, drawY.StartDrawPos);
			Size cellSize = m_cellSize;
			Size totalCellSize = FullCellArea;
			bool hasSelected = false;
			int iX = drawY.StartDrawIndex;
			int iY = drawX.StartDrawIndex;
			int lineThickness = m_itemLineThickness;
			int rowWidth = clip.Width;

			if (m_rowLineBrush == null)
				lineThickness = 0;

			Rectangle rect;
			if (TouchScrollDirection == ScrollDirection.Horizontal)
			{
				int Y = origin.Y;
				while (origin.X < drawX.EndClipPos)
				{
					int posX1 = origin.X + totalCellSize.Width;
					if (drawX.CanScrollInLoop)
					{
						if (iY >= m_columns)
							iY = 0;
					}
					else if (iY >= m_columns)
						break;
					else if (iY < 0)
					{
						iY++;
						origin.X = posX1;
						continue;
					}
                    origin.Y = Y;
					for (int i = iX; origin.Y < drawY.EndClipPos && i < m_rows && ToIndex(i, iY) < DataObjectCount; i++)
					{
						int dataIndex = ToIndex(i, iY);
						bool bCur = (m_selectedIndex == dataIndex);
						if (bCur)
							hasSelected = true;
						if (bSelected && bCur == true || (!bSelected && bCur == false))
						{
							UIControl template = SelectTemplate(dataIndex);
							if (template != null)
							{
								template.SetPosition(origin, cellSize);
								if (drawX.InClipHArea(template))
								{
									OnPaintCell(e, i, iY, template);
									if (lineThickness > 0)
									{
										rect = new Rectangle(clip.X, origin.Y + totalCellSize.Height - lineThickness, rowWidth, lineThickness);
										gx.FillRectangle(m_rowLineBrush, rect);
									}
								}
							}
						}
						origin.Y += totalCellSize.Height;
					}
					iY++;
					origin.X = posX1;
				}
			}
			else
			{
				int X = origin.X;
				while (origin.Y < drawY.EndClipPos)
				{
					int posY = origin.Y + totalCellSize.Height;
					if (drawX.CanScrollInLoop)
					{
						if (iX >= m_rows)
							iX = 0;
					}
					else if (iX >= m_rows)
						break;
					else if (iX < 0)
					{
						iX++;
						origin.Y = posY;
						continue;
					}
					origin.X = X;
					// Dynamic rows hold one template per row, with the height measured for that
					// row, and the next row starts after that height plus the vertical padding.
					if (m_dynamicRowsList != null)
					{
						UIControl template = SelectTemplate(iX);
						Size itemSize = cellSize;
						itemSize.Height = m_dynamicRowsList.CalculateRowHeight(gx, template, iX);
						if (template != null)
						{
							template.SetPosition(origin, itemSize);
							if (drawX.InClipHArea(template))
							{
								OnPaintCell(e, iX, 0, template);
								if (lineThickness > 0)
								{
									Rectangle hRect = new Rectangle(clip.X, origin.Y + itemSize.Height - lineThickness, rowWidth, lineThickness);
									gx.FillRectangle(m_rowLineBrush, hRect);
								}
							}
						}
						posY = origin.Y + itemSize.Height + m_cellPadding.Vertical;
					}
					else
						for (int i = iY; origin.X < drawX.EndClipPos && i < m_columns; i++)
						{
							int dataIndex = ToIndex(iX, i);
							bool bCur = (m_selectedIndex == dataIndex);
							if (bCur)
								hasSelected = true;
							if (bSelected && bCur == true || (!bSelected && bCur == false))
							{
								UIControl template = SelectTemplate(dataIndex);
								if (template != null)
								{
									template.SetPosition(origin, cellSize);
									if (drawX.InClipHArea(template))
									{
										OnPaintCell(e, iX, i, template);
										if (lineThickness > 0)
										{
											Rectangle hRect = new Rectangle(clip.X, origin.Y + totalCellSize.Height - lineThickness, rowWidth, lineThickness);
											gx.FillRectangle(m_rowLineBrush, hRect);
										}
									}
								}
							}
							origin.X += totalCellSize.Width;
						}
					iX++;
					origin.Y = posY;
				}
			}

			bSelected = hasSelected;
		}

		/// <summary>
		/// Override to change how a placed template is drawn; row and column give its grid
		/// position.
		/// </summary>
		protected virtual void OnPaintCell(UIPaintEventArgs e, int row, int col, UIControl template)
		{
			template.DrawElement(e, template.Bounds.Location);
		}
		#endregion
		#region Scroll Position

		/// <summary>
		/// Built by OnLayoutUpdated when SupportDynamicRows says rows differ in height; it caches
		/// row heights and answers positions and bounds.
		/// </summary>
		internal DynamicRowsList m_dynamicRowsList;
		internal bool m_bDynamicRows;
		/// <summary>
		/// Guards DoLayoutUpdate against running again while it is already running.
		/// </summary>
		bool bLockDocRecalc;
		/// <summary>
		/// Visible ranges from the last paint; positions are relative to the painted rectangle.
		/// </summary>
		ListViewInfo m_viewX = ListViewInfo.Empty;
		internal ListViewInfo m_viewY = ListViewInfo.Empty;

		/// <summary>
		/// Returns -1 for a row out of range. Dynamic rows add the vertical padding to the measured
		/// height; fixed rows use the full cell height.
		/// </summary>
		internal int GetRowHeight(Graphics gx, int row)
		{
			if (row < 0 || row >= DataObjectCount)
				return -1;
			if (m_dynamicRowsList != null)
			{
				UIControl template = SelectTemplate(row);
				int height = m_dynamicRowsList.CalculateRowHeight(gx, template, row);
				return height + m_cellPadding.Vertical;
			}
			return FullCellArea.Height;
		}

		/// <summary>
		/// With cells of 26, a scroll of 60, no view offset and a view from 0 to 100, the first
		/// index is 2 at -8, and the last index grows until the covered span reaches 100, giving 6.
		/// The view span is then 2..6, ending at 122. A positive view offset pulls in earlier
		/// cells. When looping, a negative start index wraps, so -1 with 10 items gives 9; without
		/// looping, missing cells just push the start down to index 0. The draw start then skips
		/// cells that end above the clip.
		/// </summary>
		void CalculateDraw(ref ListViewInfo rowInfo, ref ListViewDrawInfo draw, int scrollPos, int viewOffset, int itemSize, int count, int minViewPos, int maxViewPos)
		{
			int start, end;
			int index = scrollPos / itemSize;
			start = -(scrollPos % itemSize);
			start += minViewPos + viewOffset;

			int rows = ((start - minViewPos + (itemSize - 1)) / itemSize);
			index -= rows;
			start -= rows * itemSize;

			if (index < 0)
			{
				if (draw.CanScrollInLoop)
				{
					if (count > 0)
					{
						int remain = -index % count;
						index = count - remain;
					}
				}
				else
				{
					start += -index * itemSize;
					index = 0;
				}
			}

			rowInfo.StartIndex = index;
			rowInfo.StartLogPos = index * itemSize;
			rowInfo.StartViewPos = start;

			end = ((maxViewPos - minViewPos) / itemSize) - 1;
			int posEnd = start + (end + 1) * itemSize;
			end += index;
			while (posEnd < maxViewPos)
			{
				posEnd += itemSize;
				end++;
			}

			if (end >= count)
				end = count - 1;

			rowInfo.EndIndex = end;
			rowInfo.EndViewPos = rowInfo.StartViewPos + (end - index + 1) * itemSize;

			while (draw.StartClipPos > start + itemSize && (index + 1) < count)
			{
				start += itemSize;
				index++;
			}

			draw.StartDrawIndex = index;
			draw.StartDrawPos = start;
		}

		/// <summary>
		/// Only dynamic rows keep per-row info; with fixed rows there is nothing to reset.
		/// </summary>
		void ResetRowInfoCache(int iIndex)
		{
			if (m_dynamicRowsList != null)
				m_dynamicRowsList.Reset(iIndex);
		}

		/// <summary>
		/// Sets one column and one row per item, creates the dynamic row cache once when the
		/// templates need it, measures the cell and then sizes the document.
		/// </summary>
		protected internal override void OnLayoutUpdated()
		{
			m_columns = 1;
			m_rows = DataObjectCount;
			if (m_dynamicRowsList == null && m_rows > 0 && SupportDynamicRows())
				m_dynamicRowsList = new DynamicRowsList(this);
			m_cellSize = GetOptimalCellSize();
			UpdateDocumentSize();
		}

		/// <summary>
		/// A horizontal layout fits as many rows as the viewport height allows: 100 high with cells
		/// 20 high gives 5 rows, and 12 items then give 3 columns; the cell width is taken from the
		/// measured auto width. A vertical layout stretches the cell width to a wider viewport when
		/// AlignCellWidth is set, so 300 minus 4 gives 296. It switches to BothSingle when the
		/// viewport is narrower than the document. The direction is written back to
		/// TouchScrollDirection.
		/// </summary>
		void UpdateDocumentSize()
		{
			if (DataObjectCount > 0)
			{
				Size viewPortRect = ContentSize;
				ScrollDirection sd = TouchScrollDirection;
				if (sd == ScrollDirection.Horizontal)
				{
					int height = m_cellSize.Height;
					if (m_cellSize.Height == 0 && ElementContainer != null)
					{
						UIControl template = SelectTemplate(-1);
						if (template != null)
						{
							Size itemSize = template.DesiredSize;
							height = itemSize.Height;
						}
					}
					m_cellSize.Width = m_AutoCellSize.Width;
					if (height > 0)
					{
						m_rows = viewPortRect.Height / height;
						if (m_rows <= 0)
							m_rows = 1;
						// Horizontal layout fills as many rows as fit in the viewport height, with
						// at least 1. A last partial column is counted as a full column.
						m_columns = (DataObjectCount + m_rows - 1) / m_rows;
					}
				}
				else
				{
					int docWidth = FullCellArea.Width * m_columns;
					sd = ScrollDirection.Vertical;
					if (viewPortRect.Width > docWidth)
					{
						if (HasFlags(ScrollViewFlags.AlignCellWidth))
							m_cellSize.Width = viewPortRect.Width / m_columns - m_cellPadding.Horizontal;
					}
					else if (viewPortRect.Width < docWidth)
						sd = ScrollDirection.BothSingle;
				}
				TouchScrollDirection = sd;
			}
			RefreshDocumentSize();
		}

		/// <summary>
		/// Passes rows, columns and the full cell area to the scroll view; the arguments are in
		/// another order when scrolling both ways. The selected row's cached info is then dropped.
		/// </summary>
		internal void RefreshDocumentSize()
		{
			Size docSize = FullCellArea;
			if (TouchScrollDirection == ScrollDirection.BothSingle)
				SetDocument(m_rows, docSize.Width, docSize.Height, 1);
			else
				SetDocument(m_rows, m_columns, docSize.Height, docSize.Width);
			ResetRowInfoCache(m_selectedIndex);
		}

		/// <summary>
		/// Measures again only when automatic resizing is on or no height is cached, and only when
		/// the cached size has a zero dimension. ValidAutoSize is set during the measure and then
		/// restored. With no items the minimum size is returned. The result is raised to the
		/// minimum, so 0x18 with a minimum of 30x1 gives 30x18.
		/// </summary>
		internal Size GetOptimalCellSize()
		{
			Size csize = m_cellSize;
			if ((m_scrollViewFlags & ScrollViewFlags.AutoResizeCell) == ScrollViewFlags.AutoResizeCell || m_AutoCellSize.Height == 0)
			{
				if (DataObjectCount > 0)
				{
					if (m_AutoCellSize.Height == 0 || m_AutoCellSize.Width == 0)
					{
						bool autoSizeValid = HasFlags(ElementInternalFlags.ValidAutoSize);
						SetFlags(ElementInternalFlags.ValidAutoSize, true);
						m_AutoCellSize.Height = 1;
						m_AutoCellSize = MeasureCellSize();
						m_oldFontHeight = FontHeight;
						SetFlags(ElementInternalFlags.ValidAutoSize, autoSizeValid);
					}
					csize = m_AutoCellSize;
				}
				else
					return m_cellMinimumSize;
			}
			if (csize.Width < m_cellMinimumSize.Width)
				csize.Width = m_cellMinimumSize.Width;
			if (csize.Height < m_cellMinimumSize.Height)
				csize.Height = m_cellMinimumSize.Height;
			return csize;
		}

		/// <summary>
		/// A cell still at its initial height of 1 forces a full layout; otherwise only the
		/// document size is recomputed for the new viewport, unless layout is suspended.
		/// </summary>
		protected override void OnResize(Size newCtrlSize)
		{
			if (m_cellSize.Height == 1)
				SetFlags(ElementInternalFlags.LayoutUpdated, true);
			if (HasFlags(ElementInternalFlags.LayoutUpdated))
				DoLayoutUpdate();
			else if (!IsLayoutSuspended)
				UpdateDocumentSize();
			base.OnResize(newCtrlSize);
		}

		/// <summary>
		/// A new container can change fonts and graphics, so cells are measured again with an
		/// immediate layout.
		/// </summary>
		protected override void OnParentChanged(EventArgs e)
		{
			if (ElementContainer != null)
				ResetAutoCellSize(true);
			base.OnParentChanged(e);
		}

		/// <summary>
		/// Skipped while layout is suspended or an update is already running. Rows are marked for a
		/// data refresh and scrolling is stopped first. The AutoResizeCell flag is saved and
		/// written back, so the update does not leave it changed.
		/// </summary>
		internal override void DoLayoutUpdate()
		{
			if (!IsLayoutSuspended && !bLockDocRecalc)
			{
				bool autoCellSize = HasFlags(ScrollViewFlags.AutoResizeCell);
				bLockDocRecalc = true;
				bRefreshDataFlag = true;
				StopScroll();
				OnLayoutUpdated();
				SetFlags(ScrollViewFlags.AutoResizeCell, autoCellSize);
				SetFlags(ElementInternalFlags.LayoutUpdated, false);
				bLockDocRecalc = false;
			}
		}

		/// <summary>
		/// A template that does not stretch vertically has the fixed height of its layout. A
		/// stretched one reports its font height, and is flagged dynamic when its focused text uses
		/// another font height.
		/// </summary>
		int TemplateHeight(UIControl tmp, out bool bDynamicRow)
		{
			if (tmp.VerticalAlignment != VAlignment.Stretch)
			{
				bDynamicRow = false;
				return tmp.Layout.Height;
			}
			else
			{
				int templateHeight = tmp.FontHeight;
				UIText ut = tmp.FocusedText;
				if (ut != null && ut.Font != null && templateHeight != ut.FontHeight(ElementContainer))
					bDynamicRow = true;
				else
					bDynamicRow = false;
				return templateHeight;
			}
		}

		/// <summary>
		/// m_bDynamicRows forces dynamic rows. Otherwise, for vertical scrolling, item 0 is
		/// measured with its normal template and then with m_selectedIndex set to 0 for the
		/// selected template; heights of 20 and 40, or any dynamic text, turn dynamic rows on. The
		/// real selection is restored afterwards.
		/// </summary>
		internal virtual bool SupportDynamicRows()
		{
			if (m_bDynamicRows)
				return true;

			if ((TouchScrollDirection & ScrollDirection.Vertical) == ScrollDirection.Vertical)
			{
				int old = m_selectedIndex;
				m_selectedIndex = -1;

				UIControl templ = SelectTemplate(0); // normal template
				bool bDynamic = false;
				int height = TemplateHeight(templ, out bDynamic);
				int selectedHeight = height;
				if (!bDynamic)
				{
					m_selectedIndex = 0;
					templ = SelectTemplate(m_selectedIndex); // selected template
					selectedHeight = TemplateHeight(templ, out bDynamic);
					m_selectedIndex = old;
				}
				m_selectedIndex = old;

				if (height != selectedHeight || bDynamic)
					return true;
			}
			return false;
		}

		#endregion

		#region Border and Background
		protected override bool ShouldSerializeBounceMode()
		{
			// Matches the bounce mode set by the internal constructor.
			return BounceMode != BounceMode.HorizontalAndAlwaysVertical;
		}

		public override void ResetBounceMode()
		{
			BounceMode = BounceMode.HorizontalAndAlwaysVertical;
		}

		#endregion

		#region Mouse Events
		/// <summary>
		/// Takes focus first. A Return action, which comes from the Enter key, raises
		/// SelectedIndexChanged again for the current selection with the same old and new index. A
		/// click hit-tests the content point and selects that cell as a Mouse change. The base
		/// handler runs in every case.
		/// </summary>
		protected internal override void OnClick(UIMouseEventArgs e)
		{
			if (!Focused)
				Focus();
			if (!HasFlags(ScrollViewFlags.IgnoreClick))
			{
				if (m_selectionAction == ChangeAction.Return)
				{
					int selected = SelectedIndex;
					if (selected >= 0)
						OnSelectedIndexChanged(new SelectedIndexChangedEventArgs(selected, selected, m_selectionAction));
				}
				else
				{
					int itemIndex = GetCellAtPoint(e.ContentLocation);
					if (itemIndex >= 0)
					{
						m_selectionAction = ChangeAction.Mouse;
						Select(itemIndex, false);
						m_selectionAction = ChangeAction.None;
					}
				}
			}
			base.OnClick(e);
		}

		/// <summary>
		/// Returns -1 when the point lies outside the cell grid.
		/// </summary>
		protected int GetCellAtPoint(Point p)
		{
			int row = 0, col = 0;
			if (!GetCellAtPoint(p, ref row, ref col))
				return -1;
			return ToIndex(row, col);
		}

		/// <summary>
		/// With fixed rows and the full cell of 104x26, point (10, 60) gives column 0 and row 2.
		/// Points outside the document are rejected, except in the dynamic single-row branch, which
		/// asks the row cache directly. Dynamic rows never change the column. The final check keeps
		/// both values inside the grid.
		/// </summary>
		protected bool GetCellAtPoint(Point p, ref int row, ref int column)
		{
			if (m_rows == 1 && m_dynamicRowsList != null)
				row = m_dynamicRowsList.GetRowAtPosition(p.Y, ref m_viewY);
			else if (m_rows > 0)
			{
				Size docSize = DocumentSize;
				if (p.X < 0 || p.Y < 0 || p.X >= docSize.Width || p.Y >= docSize.Height)
					return false;

				if (m_dynamicRowsList == null)
				{
					Size cellSize = FullCellArea;
					column = p.X / cellSize.Width;
					row = p.Y / cellSize.Height;
				}
				else
					row = m_dynamicRowsList.GetRowAtPosition(p.Y, ref m_viewY);
			}
			return (column >= 0 && column < m_columns && row >= 0 && row < m_rows);
		}
		#endregion
		#region Keyboard Events

		/// <summary>
		/// The base handler and a focused active element get the key first. Enter raises a Return
		/// click. Up moves only when the selected index is above 0, and Down from no selection
		/// selects item 0; both scroll the row into view. Left and Right scroll one pixel when
		/// horizontal scrolling is allowed, and count as handled only if the position moved.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.Handled)
				return;
			if (m_activeElement != null && m_activeElement.Focused)
			{
				m_activeElement.ProcessKeyDown(e);
				if (e.Handled)
					return;
			}
			if (e.KeyCode == Keys.Return)
			{
				m_selectionAction = ChangeAction.Return;
				OnClick(new UIMouseEventArgs(this));
				m_selectionAction = ChangeAction.None;
			}
			else if (CanScroll)
			{
				m_selectionAction = ChangeAction.Key;
				switch (e.KeyCode)
				{
					case Keys.Up:
						if (m_selectedIndex > 0)
						{
							Select((m_selectedIndex == -1) ? DataObjectCount - 1 : m_selectedIndex - 1, true);
							e.Handled = true;
						}
						break;
					case Keys.Down:
						if (m_selectedIndex < (DataObjectCount - 1))
						{
							Select(m_selectedIndex + 1, true);
							e.Handled = true;
						}
						break;
					case Keys.Left:
					case Keys.Right:
						if ((TouchScrollDirection & ScrollDirection.Horizontal) != 0)
						{
							Point scroll = ScrollPosition;
							Point p = scroll;
							p.X += (e.KeyCode == Keys.Left) ? -1 : 1;
							ScrollPosition = p;
							if (scroll != ScrollPosition)
								e.Handled = true;
						}
						break;
				}
				m_selectionAction = ChangeAction.None;
			}
		}

		/// <summary>
		/// Key up goes to the active element only while it has focus and the base handler left it
		/// unhandled.
		/// </summary>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			if (e.Handled)
				return;
			if (m_activeElement != null && m_activeElement.Focused)
				m_activeElement.ProcessKeyUp(e);
		}

		#endregion

		#region Miscelaneous

		/// <summary>
		/// Sets the list's text alignment, window colours and, when the theme gives one that is not
		/// negative, the corner radius. It then adds the DataTemplate and SelectedDataTemplate
		/// styles with their padding and alignment. The selected style gets a highlight background
		/// derived from the theme's selected colour, separate focused and disabled brushes, and the
		/// selected text colour.
		/// </summary>
		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			m_textAlignment = Drawing.Alignment.VCenter | Drawing.Alignment.Left;
			p.SetWindowApparence(style.Colors, BoundStyle.Normal, false);
			if (style.Colors.RoundCornerRadius >= 0)
				m_roundedCornerRadius = (short)style.Colors.RoundCornerRadius;
			if (style != null)
			{
				UIThemeStyle colors = style.Colors;
				UIStyle ds;
				// DataTemplate
				if ((ds = style.AddElementStyle("DataTemplate")) != null)
				{
					p = ds.UIBaseAppearance;
					ds.m_padding = new Thickness(4, 3);
					ds.m_textAlignment = Drawing.Alignment.VCenter | Drawing.Alignment.Left;
					UIAppearance.SetForeColor(ref p.Disabled, colors.DisabledText);
				}

				// SelectedDataTemplate
				if ((ds = style.AddElementStyle("SelectedDataTemplate")) != null)
				{
					p = ds.UIBaseAppearance;
					ds.m_padding = new Thickness(4, 3);
					ds.m_textAlignment = Drawing.Alignment.VCenter | Drawing.Alignment.Left;

					// highlighted background
					UIAppearance.SetBrush(ref p.Normal, UIThemeStyle.GetColor(48, colors.SelectedBkgnd), Color.Transparent, 0);
					UIAppearance.SetBrush(ref p.Focused, colors.FocusedBkgnd, colors.SelectedBkgnd, 0);
					UIAppearance.SetBrush(ref p.Disabled, colors.DisabledBkgnd, colors.DisabledBkgnd, 0);

					UIAppearance.SetForeColor(ref p.Normal, colors.SelectedText);
				}
			}
		}

		#endregion
	}
}
