using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.Controls;
using Renvaren.Controls.CommonControls;
using Renvaren.UIElements.Effects;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Specifies the position and behavior of tab pages when displayed.
	/// </summary>
	public enum UITabPanelMode
	{
		/// <summary>
		/// Tab pages are positioned at the bottom.
		/// </summary>
		Bottom = 0,
		/// <summary>
		/// Tab pages are positioned at the top.
		/// </summary>		
		Top,
		/// <summary>
		/// Tab pages are positioned at the left.
		/// </summary>		
		Left,
		/// <summary>
		/// Tab pages are positioned at the right.
		/// </summary>
		Right
	}
	
	/// <summary>
	/// Specifies how tab pages are displayed.
	/// </summary>
	public enum UITabPagesShowMode
	{
		/// <summary>
		/// Previous tab page is hidden, new tab page takes the space.
		/// </summary>
		Show = 0,
		/// <summary>
		/// Previous tab page is moved outside, new tab page enters and takes the space.
		/// </summary>		
		Push,
		/// <summary>
		/// Previous tab page slides outside, new tab page enters and is displayed like a top layer.
		/// </summary>	
		Cover
	}

	/// <summary>
	/// Represents a standard Tab page container.
	/// </summary>
	public class UITabPanel : UIPanel
	{
		private UIToolBar m_toolbar;
		private UITabPageCollection m_tabPages;
		private UITabPanelMode m_tabPagesMode;
		private GestureDirection m_currentGestureDirection;
		private int m_tabPagesSize = 26;
		private int m_selectedIndex = -1;
		private UITabPagesShowMode m_tabPagesShowMode = UITabPagesShowMode.Push;
		private IEffectMath m_animationMath = new CubicFunc();
		private int m_animationDuration = 200;
		private bool m_gesturesEnabled = true;
		private Point m_currentGestureLocation = Point.Empty;

		/// <summary>
		/// Initializes a new instance of the <see cref="UITabPanel"/> class.
		/// </summary>
		public UITabPanel() 
			:base()
		{
			this.m_tabPages = new UITabPageCollection(this);
			EnableScroll = false;		
		}		

		/// <summary>
		/// Releases the unmanaged resources used by the UITabPanel and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
		protected override void Dispose(bool disposing)		
		{
			if (disposing)
			{
				if (this.m_toolbar != null)
				{
					this.m_toolbar.SelectedIndexChanging -= new SelectedIndexChangingEventHandler(this.OnToolbarSelectedIndexChanging);
					this.m_toolbar.SelectedIndexChanged -= new System.EventHandler(this.OnToolbarSelectedIndexChanged);
				}
			}		
			base.Dispose(disposing);
			this.m_toolbar = null;
		}

		/// <summary>
		/// Scales the element.
		/// </summary>
		/// <param name="factor">The factor scale factor.</param>
		/// <param name="specified">The specified.</param>
		protected override void ScaleElement(SizeF factor, BoundsSpecified specified)
		{			
			this.m_tabPagesSize = (int)(factor.Width * this.m_tabPagesSize);			
			base.ScaleElement(factor, specified);
		}

		/// <summary>
		/// Gets the toolbar of the <see cref="UITabPanel"/>. It is the same as the TabStrip.
		/// </summary>
		/// <value><see cref="UIToolBar"/> object that represents toolbar of the <see cref="UITabPanel"/>.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[Renvaren.UIElements.Design.FilterElementAttribute("Renvaren.UIElements.Design.FilterUITabPanelToolbar")]
		public UIToolBar Toolbar
		{
			get 
			{ 
				if (this.m_toolbar == null)
				{
					this.m_toolbar = this.CreateToolbar();
					this.m_toolbar.Layout = this.GetToolbarLayout();
					this.m_toolbar.SelectedIndexChanging += new SelectedIndexChangingEventHandler(this.OnToolbarSelectedIndexChanging);
					this.m_toolbar.SelectedIndexChanged += new System.EventHandler(this.OnToolbarSelectedIndexChanged);
					this.m_toolbar.ItemPropertyChanged += new BarItemPropertyChangedEventHandler(this.OnToolbarItemPropertyChanged);

					this.Children.Add(this.m_toolbar);
					this.m_toolbar.SendToBack();
				}
				return this.m_toolbar;				
			}
		}

		/// <summary>
		/// Gets the tab pages.
		/// </summary>
		/// <value>Collection that contains <see cref="UITabPage"/> objects belonging to the tab panel.</value>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public UITabPageCollection TabPages
		{
			get { return this.m_tabPages; }
		}

		/// <summary>
		/// Specifies on which side of the tab panel the toolbar is located.
		/// </summary>
		[DefaultValue(UITabPanelMode.Bottom)]
		public UITabPanelMode TabPagesMode
		{
			get { return this.m_tabPagesMode; }
			set
			{
				if (value != this.m_tabPagesMode)
				{
					this.m_tabPagesMode = value;
					this.LayoutTabPanel();
				}
			}
		}

		/// <summary>
		/// Gets or sets the height or width (in pixels) of tabs on toolbar.
		/// </summary>
		public int TabPagesSize
		{
			get { return this.m_tabPagesSize; }
			set
			{
				if (value != this.m_tabPagesSize)
				{
					this.m_tabPagesSize = value;
					this.LayoutTabPanel();
				}
			}
		}

		/// <summary>
		/// Returns <b>true</b> if content should be serialized to designer file.
		/// Default is <b>true</b>.
		/// </summary>
		protected bool ShouldSerializeTabPagesSize()
		{
			return this.m_tabPagesSize != Constants.DPIScaleX(26);
		}

		/// <summary>
		/// Specifies how tab pages will be switched.
		/// </summary>
		[DefaultValue(UITabPagesShowMode.Push)]
		public UITabPagesShowMode TabPagesShowMode
		{
			get { return this.m_tabPagesShowMode; }
			set { this.m_tabPagesShowMode = value; }
		}

		/// <summary>
		/// Gets or sets the duration for tab page switch animation.
		/// </summary>
		[DefaultValue(200)]
		public int TabPagesAnimationDuration
		{
			get { return this.m_animationDuration; }
			set { this.m_animationDuration = value; }
		}

		/// <summary>
		/// Enable or disable gestures (swipes) for selecting tabs.
		/// </summary>
		[DefaultValue(true)]
		public bool TabPagesGesturesEnabled
		{
			get { return this.m_gesturesEnabled; }
			set { this.m_gesturesEnabled = value; }
		}

		/// <summary>
		/// Gets or sets the zero-based index of the currently selected tab page in the tab panel.
		/// If no tab is selected this property returns -1.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectedIndex
		{
			get { return this.m_selectedIndex; }
			set { this.Select(value, false, false, true); }
		}

		/// <summary>
		/// Gets or sets the currently selected tab page in the tab panel.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UITabPage SelectedPage 
		{
			get
			{
				if (this.m_selectedIndex >= 0 && this.m_selectedIndex < this.TabPages.Count)
				{
					return this.TabPages[this.m_selectedIndex];
				}
				return null;
			}
			set
			{
				if (value != this.SelectedPage)
				{
					int index = this.TabPages.IndexOf(value);
					if (index >= 0)
					{
						this.Select(index, false, false, true);
					}
				}
			}
		}

		/// <summary>
		/// Instantiate Toolbar.
		/// </summary>
		protected virtual UIToolBar CreateToolbar()
		{
			return new UIToolBar();
		}

		/// <summary>
		/// Selects specified tab page with animation.
		/// </summary>
		/// <param name="index">Index of tab page.</param>
		/// <param name="animate"><b>True</b> if the transition from active tab page to activated tab page should use animation.</param>
		public void Select(int index, bool animate)
		{
			this.Select(index, animate, false, true);
		}

		/// <summary>
		/// Selects specified tab page with animation.
		/// </summary>
		/// <param name="index">Index of tab page.</param>
		/// <param name="animate"><b>True</b> if the transition from active tab page to activated tab page should use animation.</param>
		/// <param name="force"><b>True</b> if the tab page should be selected even if the index is sam as the current index.</param>
		/// <param name="changingEvent"><b>True</b> if the tab page should raise <see cref="SelectedIndexChanging"/> event.</param>
		private void Select(int index, bool animate, bool force, bool changingEvent)
		{
			// An unchanged index returns here before any clamping unless force is set, so an
			// index already clamped to the current one does nothing. With no pages, every request
			// is ignored and the index stays as it was.
			if ((index == this.m_selectedIndex && !force) || this.m_tabPages.Count == 0)
			{
				return;
			}

			// Out-of-range requests are clamped rather than rejected: a swipe from page 0 asks for
			// -1 and lands on 0, a swipe from the last page asks for Count and lands on Count - 1.
			// Both then equal the current index only if caught earlier, so they reach the
			// visibility check and events.
			if (index < 0)
			{
				index = 0;
			}
			else if (index >= this.m_tabPages.Count)
			{
				index = this.m_tabPages.Count - 1;
			}
			// A hidden tab can never become selected; the request is dropped silently and no
			// changing or changed event is raised. This assumes toolbar items and pages share the
			// same indices.
			if (!this.Toolbar.Items[index].Visible)
			{
				return;
			}
			// When the toolbar itself drives the change, this event has already been forwarded
			// from the toolbar's own changing event, so it is skipped to avoid raising it twice.
			if (changingEvent)
			{
				SelectedIndexChangingEventArgs e = new SelectedIndexChangingEventArgs(index, this.m_selectedIndex, ChangeAction.None);
				this.OnSelectedIndexChanging(e);
				if (e.Cancel)
				{
					return;
				}
			}
			UITabPage toPage = index >= 0 ? this.m_tabPages[index] : null;
			if (toPage != null)
			{
				// Layout is reapplied on every selection so the page always fits beside the
				// toolbar's current size and side.
				toPage.Layout = this.GetTabPageLayout();
			}
			// The outgoing page is looked up only while the old index is still in range; after a
			// removal it may already be out of range, and then the new page is just shown without
			// animation.
			UITabPage fromPage = this.m_selectedIndex != index && this.m_selectedIndex >= 0 && this.m_selectedIndex < this.m_tabPages.Count ? this.m_tabPages[this.m_selectedIndex] : null;
			AnimationEffect effect = animate ? this.GetAnimationEffect(this.m_selectedIndex, index) : AnimationEffect.None;
			// Animation needs both pages; the first selection or one after a removal falls back to
			// plain visibility switching.
			if (effect != AnimationEffect.None && toPage != null && fromPage != null)
			{
				UIAnimation.Exchange(fromPage, toPage, effect, this.m_animationMath, this.m_animationDuration);
			}
			else
			{
				if (toPage != null) toPage.Visible = true;
				if (fromPage != null) fromPage.Visible = false;
			}
			if (toPage != null)
			{
				// make sure that the tab page is on top of the other
				toPage.BringToFront();
			}
			// The field is set before the toolbar index so that the toolbar's changed event, which
			// calls back into this method, finds the index unchanged and returns early.
			this.m_selectedIndex = index;
			this.Toolbar.SelectedIndex = index;
			this.OnSelectedIndexChanged(EventArgs.Empty);
		}

		/// <summary>
		/// Moving to a higher or equal index slides content left (or up for side tab strips);
		/// moving to a lower index slides right (or down). With no previous selection oldIndex is
		/// -1, so any move counts as forward.
		/// </summary>
		private AnimationEffect GetAnimationEffect(int oldIndex, int newIndex)
		{
			AnimationEffect effect = AnimationEffect.None;
			switch (this.TabPagesShowMode)
			{
				case UITabPagesShowMode.Show:
					return AnimationEffect.None;
				case UITabPagesShowMode.Push:
					if (this.TabPagesMode == UITabPanelMode.Top || this.TabPagesMode == UITabPanelMode.Bottom)
					{
						if (newIndex >= oldIndex)
						{
							return AnimationEffect.PushLeft;
						}
						return AnimationEffect.PushRight;
					}
					else
					{
						if (newIndex >= oldIndex)
						{
							return AnimationEffect.PushUp;
						}
						return AnimationEffect.PushDown;
					}
				case UITabPagesShowMode.Cover:
					if (this.TabPagesMode == UITabPanelMode.Top || this.TabPagesMode == UITabPanelMode.Bottom)
					{
						if (newIndex >= oldIndex)
						{
							return AnimationEffect.CoverLeft;
						}
						return AnimationEffect.CoverRight;
					}
					else
					{
						if (newIndex >= oldIndex)
						{
							return AnimationEffect.CoverUp;
						}
						return AnimationEffect.CoverDown;
					}
			}
			return effect;
		}

		/// <summary>
		/// Occurs before the index of the currently selected tab page of the tab panel changes.
		/// </summary>
		public event SelectedIndexChangingEventHandler SelectedIndexChanging;

		/// <summary>
		/// Raises the <see cref="SelectedIndexChanging"/> event.
		/// </summary>
		/// <param name="e">A <see cref="SelectedIndexChangingEventArgs"/> that contains data about index changing.</param>
		protected virtual void OnSelectedIndexChanging(SelectedIndexChangingEventArgs e)
		{
			if (this.SelectedIndexChanging != null)
			{
				this.SelectedIndexChanging(this, e);
			}
		}

		/// <summary>
		/// Occurs after the index of the currently selected tab page of the tab panel changes.
		/// </summary>
		public event System.EventHandler SelectedIndexChanged;

		/// <summary>
		/// Raises the <see cref="SelectedIndexChanged"/> event.
		/// </summary>
		/// <param name="e">An empty <see cref="System.EventArgs"/> object</param>
		protected virtual void OnSelectedIndexChanged(EventArgs e)
		{
			if (this.SelectedIndexChanged != null)
			{
				this.SelectedIndexChanged(this, e);
			}
		}

		private void OnToolbarItemPropertyChanged(object sender, BarItemPropertyChangedEventArgs e)
		{
			// Keeps the selection on a visible tab when tab visibility changes.
			if (e.PropertyName == BarItemPropertyName.Visible)
			{
				UIToolBar.UIBarItemCollection items = this.Toolbar.Items;
				int index = items.IndexOf(e.Item);
				if (!e.Item.Visible)
				{
					if (index == this.m_selectedIndex && index >= 0)
					{
						int count = items.Count;
						// The next visible tab to the right is preferred, then the nearest one to
						// the left.
						for (int i = index + 1; i < count; i++)
						{
							if (items[i].Visible)
							{
								this.Select(i, false);
								return;
							}
						}
						for (int i = index - 1; i >= 0; i--)
						{
							if (items[i].Visible)
							{
								this.Select(i, false);
								return;
							}
						}
						// No visible tab remains: the selection is cleared to -1 and the page
						// hidden directly, since the select path refuses hidden tabs.
						if (index == this.m_selectedIndex)
						{
							UITabPage toPage = this.m_tabPages[this.m_selectedIndex];
							this.m_selectedIndex = -1;
							this.Toolbar.SelectedIndex = -1;
							toPage.Visible = false;
							this.OnSelectedIndexChanged(EventArgs.Empty);
							this.Invalidate();
							return;
						}
					}
				}
				else if (this.m_selectedIndex == -1)
				{
					this.Select(index, false);
				}
			}
		}

		private void OnToolbarSelectedIndexChanging(object sender, SelectedIndexChangingEventArgs e)
		{
			// propagate event
			this.OnSelectedIndexChanging(e);
		}

		private void OnToolbarSelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Toolbar clicks animate, and the changing event is not raised again because it was
			// already forwarded from the toolbar.
			this.Select(this.Toolbar.SelectedIndex, true, false, false);
		}

		private void OnTabPageLayoutChanged(object sender, System.EventArgs e)
		{
			UITabPage tab = sender as UITabPage;
			if (tab != null)
			{
				tab.Layout = this.GetTabPageLayout();
			}
		}

		private void OnTabPageDisposed(object sender, System.EventArgs e)
		{
			UITabPage tab = sender as UITabPage;
			// Guards against removing a page that was already taken out of the collection before
			// it was disposed.
			if (tab != null && this.TabPages.Contains(tab))
			{
				this.TabPages.Remove(tab);
			}
		}

		/// <summary>
		/// Determines whether the UITabPanel or one of its descendant elements contains the input focus.
		/// </summary>
		/// <value><b>True</b> if the UITabPanel or one of its descending UIElements has the input focus; otherwise, false.</value>
		/// <remarks>Returns <b>true</b> if UItabPanel has toolbar focused.</remarks>	
		public override bool Focused
		{
			get
			{
				return base.Focused | this.Toolbar.Focused;
			}
		}

		/// <summary>
		/// Handle insert tab of <see cref="UITabPage"/> collection.
		/// </summary>
		/// <param name="index">Index of inserted tab.</param>
		/// <param name="tabPage">Inserted tab.</param>
		protected void OnInsertTabPage(int index, UITabPage tabPage)
		{
			// New pages start hidden; only the select path shows a page, so exactly one page is
			// visible at a time.
			tabPage.Layout = this.GetTabPageLayout();
			tabPage.Visible = false;
			tabPage.LayoutChanged += new System.EventHandler(this.OnTabPageLayoutChanged);
			tabPage.Disposed += new System.EventHandler(this.OnTabPageDisposed);
			this.Children.Add(tabPage);
			// Read before the insert, so the first page added becomes selected automatically.
			bool noTabs = this.Toolbar.Items.Count == 0;
			this.Toolbar.Items.Insert(index, tabPage.ToolbarItem);								
			if (noTabs)
			{
				this.Select(0, false, true, true);
			}
		}

		/// <summary>
		/// Handle remove tab of <see cref="UITabPage"/> collection.
		/// </summary>
		/// <param name="index">Index of removed tab.</param>
		/// <param name="tabPage">Removed tab.</param>
		protected void OnRemoveTabPage(int index, UITabPage tabPage)
		{
			if (tabPage.ToolbarItem != null && this.Toolbar.Items.Contains(tabPage.ToolbarItem))
			{
				this.Toolbar.Items.Remove(tabPage.ToolbarItem);
			}
			tabPage.LayoutChanged -= new System.EventHandler(this.OnTabPageLayoutChanged);
			tabPage.Disposed -= new System.EventHandler(this.OnTabPageDisposed);
			this.Children.Remove(tabPage);
			// During disposal the selection is left alone. Otherwise force is passed, so removing
			// the selected page shows the page that shifted into that slot. A page swapped in
			// through the indexer is still in the list here, and nothing is selected for it.
			if (!this.IsDisposed)
			{
				// Removing the last page while it is selected moves the selection to the new last
				// page; with an empty collection the select call returns at once.
				if (this.SelectedIndex >= this.TabPages.Count)
				{
					this.Select(this.TabPages.Count - 1, false, true, false);
				}
				else if (this.SelectedIndex == index && this.TabPages[index] != tabPage)
				{
					this.Select(index, false, true, false);
				}
			}
		}

		/// <summary>
		/// Pages fill the panel minus a margin on the toolbar's side equal to the toolbar's
		/// thickness.
		/// </summary>
		private ElementLayout GetTabPageLayout()
		{
			switch (this.TabPagesMode)
			{
				case UITabPanelMode.Bottom:
					return new ElementLayout(0, 0, 0, this.Toolbar.Height);
				case UITabPanelMode.Top:
					return new ElementLayout(0, this.Toolbar.Height, 0, 0);
				case UITabPanelMode.Left:
					return new ElementLayout(this.Toolbar.Width, 0, 0, 0);
				case UITabPanelMode.Right:
					return new ElementLayout(0, 0, this.Toolbar.Width, 0);
			}
			return new ElementLayout(0, 0, 0, this.Toolbar.Height);
		}

		private ElementLayout GetToolbarLayout()
		{
			switch (this.TabPagesMode)
			{
				case UITabPanelMode.Bottom:
					return new ElementLayout(HAlignment.Stretch, VAlignment.Bottom, Thickness.Empty, new Size(0, this.TabPagesSize));
				case UITabPanelMode.Top:
					return new ElementLayout(HAlignment.Stretch, VAlignment.Top, Thickness.Empty, new Size(0, this.TabPagesSize));
				case UITabPanelMode.Left:
					return new ElementLayout(HAlignment.Left, VAlignment.Stretch, Thickness.Empty, new Size(this.TabPagesSize, 0));
				case UITabPanelMode.Right:
					return new ElementLayout(HAlignment.Right, VAlignment.Stretch, Thickness.Empty, new Size(this.TabPagesSize, 0));
			}
			return new ElementLayout(HAlignment.Stretch, VAlignment.Bottom, Thickness.Empty, new Size(0, this.TabPagesSize));
		}

		/// <summary>
		/// Reapplies the toolbar's side, thickness and orientation, then shifts every page margin
		/// to match.
		/// </summary>
		private void LayoutTabPanel()
		{
			this.Toolbar.Layout = this.GetToolbarLayout();
			this.Toolbar.Orientation = this.TabPagesMode == UITabPanelMode.Left || this.TabPagesMode == UITabPanelMode.Right ? Orientation.Vertical : Orientation.Horizontal;
			foreach (UITabPage tab in this.TabPages)
			{
				tab.Layout = this.GetTabPageLayout();
			}
			this.Invalidate();
		}

		/// <summary>
		/// Determines whether gesture is allowed for current UIElement.
		/// </summary>
		/// <param name="gesture">Direction of current touchable gesture.</param>
		/// <param name="e">Contains information about mouse behavior.</param>
		internal protected override bool GestureEnabled(UIMouseEventArgs e, GestureDirection gesture)
		{
			// Only swipes along the tab strip's axis change pages: horizontal for top or bottom
			// strips, vertical for side strips.
			if (this.TabPagesGesturesEnabled && this.IsEnabledVisible && gesture == this.GetGestureDirection())
			{
				// The toolbar's strip is cut from the content area so swipes that start on the
				// tabs are left to the toolbar.
				Rectangle content = this.ContentRectangle;
				switch (this.TabPagesMode)
				{
					case UITabPanelMode.Bottom:
						content.Height -= this.TabPagesSize;
						break;
					case UITabPanelMode.Left:
						content.X += this.TabPagesSize;
						content.Width -= this.TabPagesSize;
						break;
					case UITabPanelMode.Right:
						content.Width -= this.TabPagesSize;
						break;
					case UITabPanelMode.Top:
						content.Y += this.TabPagesSize;
						content.Height -= this.TabPagesSize;
						break;
				}
				Point downLoc = e.Convert(e.MouseDownLocation, CoordinateSystem.Container);
				downLoc = this.ElementFromContainer(downLoc);
				return e == null || content.Contains(downLoc);
			}
			return false;
		}
		
		/// <summary>
		/// Raises <see cref="UIElement.MouseGestureStarted"/>.
		/// </summary>
		/// <param name="e">An <see cref="UIMouseEventArgs"/> containing mouse event date.</param>
		///<param name="gesture">Should perform gesture.</param>
		internal protected override void OnMouseGestureStarted(UIMouseEventArgs e, GestureDirection gesture)
		{
			// A gesture is tracked only when it starts inside the content area; otherwise the
			// stored state is cleared so the mouse-up does nothing.
			if (this.ContentRectangle.Contains(e.MouseDownLocation))
			{
				this.Capture = true;
				this.m_currentGestureDirection = gesture;
				this.m_currentGestureLocation = e.MouseDownLocation;
			}
			else
			{
				this.m_currentGestureDirection = GestureDirection.None;
				this.m_currentGestureLocation = Point.Empty;
			}
		}

		/// <summary>
		/// Raises <see cref="UIElement.MouseUp"/> event.
		/// </summary>
		/// <param name="e">An <see cref="UIMouseEventArgs"/> containing mouse event data.</param>
		internal protected override void OnMouseUp(UIMouseEventArgs e)
		{
			// The gesture is consumed and reset on every mouse-up, whether or not it changed the
			// page.
			if (this.m_currentGestureDirection != GestureDirection.None)
			{
				Rectangle content = this.ContentRectangle;
				int gesture = this.m_currentGestureDirection == GestureDirection.HorizontalTouch ?
					GetGesture(content.X, content.Width, this.m_currentGestureLocation.X, e.Location.X) :
					GetGesture(content.Y, content.Height, this.m_currentGestureLocation.Y, e.Location.Y);
				if (gesture != 0)
				{
					this.Select(this.m_selectedIndex + gesture, true, false, true);
				}
			}
			this.m_currentGestureDirection = GestureDirection.None;
			this.m_currentGestureLocation = Point.Empty;
			base.OnMouseUp(e);
		}

		private GestureDirection GetGestureDirection()
		{
			return (this.TabPagesMode == UITabPanelMode.Top || this.TabPagesMode == UITabPanelMode.Bottom) ?
				GestureDirection.HorizontalTouch :
				GestureDirection.VerticalTouch;
		}

		/// <summary>
		/// A swipe counts only if it crosses the midpoint and travels more than a third of the
		/// content size. For example, with position 0 and size 240, half is 120 and a third is 80:
		/// a press at 200 released at 100 moves 100 and crosses 120, giving +1 (next page); a press
		/// at 100 released at 130 moves only 30, giving 0. Dragging toward the higher coordinate
		/// gives -1.
		/// </summary>
		private int GetGesture(int contentPos, int contentSize, int downLoc, int currentLoc)
		{
			int third = contentSize / 3;
			int half = contentPos + contentSize / 2;
			int gesture = 0;
			if (downLoc < half)
			{
				if (currentLoc > half && Math.Abs(downLoc - currentLoc) > third)
				{
					gesture = -1;
				}
			}
			else
			{
				if (currentLoc < half && Math.Abs(downLoc - currentLoc) > third)
				{
					gesture = 1;
				}
			}
			return gesture;
		}

		#region Provisional !!!
		/// <summary>
		/// These inherited scroll and child members are hidden from the designer and from
		/// IntelliSense; the panel turns scrolling off in its constructor.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
EditorBrowsable(EditorBrowsableState.Never)]
		public new bool IsFocusable
		{
			get { return base.IsFocusable; }
			set { base.IsFocusable = value; }
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
EditorBrowsable(EditorBrowsableState.Never)]
		public new UIElement.UIElementCollection Children
		{
			get { return base.Children; }
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new Size DocumentMinSize
		{
			get { return base.DocumentMinSize; }
			set { base.DocumentMinSize = value; }
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new ScrollDirection AllowedScrollDirection
		{
			get { return base.AllowedScrollDirection; }
			set { base.AllowedScrollDirection = value; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
		Obsolete("Use property \"ScrollBarsMode=ScrollBarsMode.AutoHide\" instead of \"AutoHideScrollers\" ", false),
		EditorBrowsable(EditorBrowsableState.Never)]
		public new bool AutoHideScrollers
		{
			get { return base.AutoHideScrollers; }
			set { base.AutoHideScrollers = value; }
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new ScrollBarsMode ScrollBarsMode
		{
			get
			{
				return base.ScrollBarsMode;
			}
			set
			{
				base.ScrollBarsMode = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new BounceMode BounceMode
		{
			get
			{
				return base.BounceMode;
			}
			set
			{
				base.BounceMode = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new bool EnableScroll
		{
			get
			{
				return base.EnableScroll;
			}
			set
			{
				base.EnableScroll = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new int HorizontalScrollBarSize
		{
			get
			{
				return base.HorizontalScrollBarSize;
			}
			set
			{
				base.HorizontalScrollBarSize = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new System.Windows.Forms.ScrollBars ScrollBarsVisibility
		{
			get
			{
				return base.ScrollBarsVisibility;

			}
			set
			{
				base.ScrollBarsVisibility = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new int TouchScrollFriction
		{
			get
			{
				return base.TouchScrollFriction;
			}
			set
			{
				base.TouchScrollFriction = value;
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public new int VerticalScrollBarSize
		{
			get
			{
				return base.VerticalScrollBarSize;
			}
			set
			{
				base.VerticalScrollBarSize = value;
			}
		}
		#endregion

		internal override void SetDefaultAppearance(UIElementAppearance p, Renvaren.UIElements.Themes.UIStyle style)
		{
			UIAppearance.SetBrush(ref p.Normal, SystemColors.Window, Color.Transparent, 0);
		}

		/// <summary>
		/// Represents collection of <see cref="UITabPage"/> controls in the <see cref="UITabPanel"/> control.
		/// </summary>
		public class UITabPageCollection : System.Collections.IList, IUISerializable
		{
			private UITabPanel m_tabOwner;
			private System.Collections.ArrayList m_pages;

			/// <summary>
			/// Initializes a new instance of the collection class.
			/// </summary>
			/// <param name="owner">UITabPanel instance that contains the collection.</param>
			public UITabPageCollection(UITabPanel owner)
			{
				this.m_tabOwner = owner;
				this.m_pages = new System.Collections.ArrayList();
			}

			/// <summary>
			/// Adds an UITab object to the end of the <see cref="UITabPageCollection"/>.
			/// </summary>
			/// <param name="tabPage">The <see cref="UITabPage"/> to be added to the end of the <see cref="UITabPageCollection"/>.</param>
			public void Add(UITabPage tabPage)
			{
				this.Insert(this.Count, tabPage);
			}

			/// <summary>
			/// Removes all the UITab objects from the <see cref="UITabPageCollection"/>. Values are <b>null</b>.
			/// </summary>
			public void Clear()
			{
				while (this.Count > 0)
				{
					this.RemoveAt(0);
				}
			}

			/// <summary>
			/// Indicates whether the <see cref="UITabPage"/> is a member of the collection.
			/// </summary>
			/// <param name="tabPage">The <see cref="UITabPage"/> to check for membership in the <see cref="UITabPageCollection"/>.</param>
			/// <returns><b>True</b> if the tabPage specified is a member of the collection; otherwise, <b>false</b>.</returns>
			public bool Contains(UITabPage tabPage)
			{
				return this.m_pages.Contains(tabPage);
			}

			/// <summary>
			/// Returns an IEnumerator that can iterate through a collection.
			/// </summary>
			/// <returns>An IEnumerator that represents collection of tab pages.</returns>
			public System.Collections.IEnumerator GetEnumerator()
			{
				return this.m_pages.GetEnumerator();
			}

			/// <summary>
			/// Retrieves the index of a specified <see cref="UITabPage"/> object within the <see cref="UITabPageCollection"/>.
			/// </summary>
			/// <param name="tabPage">The <see cref="UITabPage"/> to retrieve the index for.</param>
			/// <returns>The zero-based index of <paramref name="tabPage"/> in the <see cref="UITabPageCollection"/>, or -1 if <paramref name="tabPage"/> is not in the <see cref="UITabPageCollection"/>.</returns>
			public int IndexOf(UITabPage tabPage)
			{
				return this.m_pages.IndexOf(tabPage);
			}

			/// <summary>
			/// Inserts a control into the <see cref="UITabPageCollection"/> at the index specified.
			/// </summary>
			/// <param name="index">An int32 indicating the index at which the <see cref="UITabPage"/> is to be inserted.</param>
			/// <param name="tabPage">The <see cref="UITabPage"/> to insert.</param>
			/// <seealso cref="UITabPageCollection.Insert"/>
			public void Insert(int index, UITabPage tabPage)
			{
				// A page may appear only once, because selection and toolbar items are matched by
				// index.
				if (this.Contains(tabPage))
				{
					throw new System.ArgumentException("UITabPageCollection contains UITabPage already.");
				}

				this.m_pages.Insert(index, tabPage);
				this.m_tabOwner.OnInsertTabPage(index, tabPage);
			}

			/// <summary>
			/// Removes a tab page from the collection.
			/// </summary>
			/// <param name="tabPage">The <see cref="UITabPage"/> to remove.</param>
			/// <exception cref="ArgumentException"><paramref name="tabPage"/> is not in the <see cref="UITabPageCollection"/>.</exception>
			/// <seealso cref="UITabPageCollection.Remove"/>
			public void Remove(UITabPage tabPage)
			{
				// A page that is not in the collection gives an index of -1, and that index makes
				// the indexer throw.
				this.RemoveAt(this.IndexOf(tabPage));
			}

			/// <summary>
			/// Removes the <see cref="UITabPage" /> at the specified index within the <see cref="UITabPageCollection" />.
			/// </summary>
			/// <param name="index">The zero-based index of the <see cref="UITabPage" /> to remove.</param>
			/// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is is less than zero.- or - <paramref name="index"></paramref> is equal to or greater than <see cref="P:UITabPage.Items.Count"></see>.</exception>
			public void RemoveAt(int index)
			{
				UITabPage TabPage = this[index];

				// The page is removed from the list before the owner is told, so the owner's
				// selection checks see the new count.
				this.m_pages.RemoveAt(index);
				this.m_tabOwner.OnRemoveTabPage(index, TabPage);
			}

			/// <summary>
			/// Gets the number of elements contained in the <see cref="UITabPageCollection"/> instance. Read-only.
			/// </summary>
			/// <value>The number of elements contained in the <see cref="UITabPageCollection"/> instance.</value>
			/// <seealso cref="UITabPage"/>.
			/// <seealso cref="UITabPanel.SelectedIndex"/>
			/// <seealso cref="UITabPanel.SelectedPage"/>
			public int Count
			{
				get { return this.m_pages.Count; }
			}

			/// <summary>
			/// Retrieves a value indicating whether the <see cref="UITabPageCollection"/> has a fixed size. Read-only.
			/// </summary>
			/// <value><b>True</b> if the collection is read-only, and <b>false</b> if the collection accepts modifications.</value>
			public bool IsReadOnly
			{
				get { return false; }
			}

			/// <summary>
			/// Gets or sets a specified <see cref="UITabPage"/>.
			/// </summary>
			/// <value>A specified <see cref="UITabPage"/>.</value>
			public UITabPage this[int index]
			{
				get { return (UITabPage)m_pages[index]; }
				set
				{
					// Swapping a page in place runs the full remove-then-insert handling so that
					// event hooks and the toolbar item move to the new page.
					UITabPage tabPage = this[index];
					if (tabPage != value)
					{
						this.m_tabOwner.OnRemoveTabPage(index, tabPage);
						this.m_pages[index] = value;
						this.m_tabOwner.OnInsertTabPage(index, value);
					}
				}
			}

			#region IList Members

			int System.Collections.IList.Add(object value)
			{
				this.Add((UITabPage)value);
				return this.IndexOf((UITabPage)value);
			}

			bool System.Collections.IList.Contains(object value)
			{
				return this.Contains((UITabPage)value);
			}

			int System.Collections.IList.IndexOf(object value)
			{
				return this.IndexOf((UITabPage)value);
			}

			void System.Collections.IList.Insert(int index, object value)
			{
				this.Insert(index, (UITabPage)value);
			}

			void System.Collections.IList.Remove(object value)
			{
				this.Remove((UITabPage)value);
			}

			#endregion

			#region ICollection Members
			void System.Collections.ICollection.CopyTo(System.Array dest, int index)
			{
				this.m_pages.CopyTo(dest, index);
			}

			bool System.Collections.ICollection.IsSynchronized
			{
				get { return false; }
			}

			object System.Collections.ICollection.SyncRoot
			{
				get
				{
					return this;
				}
			}

			#endregion

			#region IList Members


			bool System.Collections.IList.IsFixedSize
			{
				get { return false; }
			}

			object System.Collections.IList.this[int index]
			{
				get
				{
					return this[index];
				}
				set
				{
					this[index] = (UITabPage)value;
				}
			}

			#endregion

			#region IUISerializable Members

			/// <summary>
			/// Reads attributes and child nodes of <see cref="UITabPage"/> element.
			/// </summary>
			/// <param name="reader">The UIReader.</param>
			public void ReadXml(UIReader reader)
			{
				reader.ReadCollection(this, "TabPage", null);
			}

			/// <summary>
			/// Writes attributes and child nodes of <see cref="UITabPage"/> element.
			/// </summary>
			/// <param name="writer">The UIWriter.</param>
			/// <param name="name">The element name.</param>
			public void WriteXml(UIWriter writer, string name)
			{
				writer.WriteCollection(this, name, "TabPage", false);
			}
			#endregion
		}
	}
}
