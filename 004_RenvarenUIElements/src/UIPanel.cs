using System;
using System.Drawing;
using System.ComponentModel;
using System.Xml.Serialization;
using Renvaren.UIElements.Themes;
using Renvaren.UIElements.Controls;
using Renvaren.UIElements.Internals;
using static Renvaren.UIElements.Internals.DrawObjects;

namespace Renvaren.UIElements {
/// <summary>
/// Represents control that contains items and displays scrollbars if the content of the control is larger than the viewing area. The <see cref="UIPanel"/> control
/// is typically used to arrange controls and other panels on a parent element, such as a form, in Windows
/// Forms applications, or as a container to group items, in SmartWindows applications. Users cannot add or
/// remove controls to or from <see cref="UIPanel"/> manually through the user interface.
/// </summary>
/// <remarks>Child items are stored in the <see cref="Children"/> property</remarks>
public class UIPanel : UIScrollView {
	private UIElement.UIElementCollection	m_children;
	private UIElement						m_activeChild;
	private Size							m_clientArea = Size.Empty;

	/// <summary>
	/// Initializes a new instance of the <see cref="UIPanel"/> class.
	/// </summary>
	public UIPanel(): base() {
		m_allowedScrollDirection = ScrollDirection.BothSingle;
		SetFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged | ElementInternalFlags.RearrangePanel, true);
	}

	/// <summary>
	/// Initializes a new instance of the <see cref="UIPanel"/> class.
	/// </summary>
	/// <param name="src">Panel (or derived type) that serves for information about scroll settings for the newly created <see cref="UIPanel"/> instance.</param>
	public UIPanel(UIScrollView src): base(src) {
		m_allowedScrollDirection = ScrollDirection.BothSingle;
		SetFlags(ElementInternalFlags.RearrangeOnChildLayoutChanged | ElementInternalFlags.RearrangePanel, true);
	}

#region General UIElement
	internal override ElementInternalFlags DefaultFlags() {
		return ElementInternalFlags.ClipContent | ElementInternalFlags.IsTabStop;
	}

	/// <summary>
	/// Releases the unmanaged resources used by the <see cref="UIPanel"/> and optionally releases the managed resources.
	/// </summary>
	/// <param name="disposing">Signals whether the managed resources should be disposed, true if called from either <see cref="UIElement.Dispose()"/> or <see cref="UIElement.Dispose(bool)"/>
	/// and false if called from a destructor.</param>
	protected override void Dispose(bool disposing) {
		m_isDisposed = true;
		m_activeChild = null;
		if (m_children != null) {
			m_children.DisposeAndClear();
			m_children = null;
		}
		base.Dispose(disposing);
	}

	/// <summary>
	/// Indicates whether the value of <see cref="AllowedScrollDirection"/> differs from its default value.
	/// </summary>
	/// <returns>True if the <see cref="AllowedScrollDirection" /> property differs from its default value; otherwise, false.</returns>
	protected override bool ShouldSerializeAllowedScrollDirection() {
		// BothSingle is the default that both constructors set, so it is the only value that is
		// not serialized.
		return !(m_allowedScrollDirection == ScrollDirection.BothSingle);
	}

	/// <summary>
	/// Resets the value of the <see cref="AllowedScrollDirection"/> property to its default value.
	/// </summary>
	public override void ResetAllowedScrollDirection() {
		AllowedScrollDirection = ScrollDirection.BothSingle;
	}

	/// <summary>
	/// Sets the reference to the container that hosts this instance.
	/// </summary>
	/// <param name="control">The <see cref="UIElementControl"/> instance to set as a container.</param>
	/// <param name="parent">The <see cref="UIControl"/> instance that serves as a parent of this instance.</param>
	internal override void SetContainer(UIElementControl control, UIControl parent) {
		base.SetContainer(control, parent);
		if(m_children != null) {
			m_children.SetContainer(control, this);
		}
	}

	/// <summary>
	/// Gets a value indicating whether the <see cref="UIPanel"/> scales its child elements.
	/// </summary>
	/// <remarks>The derived controls can override this property to prevent scaling their children</remarks>
	protected virtual bool ScaleChildren {
		get { return true; }
	}

	/// <summary>
	/// Adjusts the size and location of this instance using the specified scaling factors.
	/// </summary>
	/// <param name="includedFactor">The scaling factor to scale bounds, margin, tabstrip size, and any child panels</param>
	/// <param name="excludedFactor">The scaling factor to scale image sizes, font sizes, <see cref="UITextElement"/> padding and border</param>
	/// <remarks>The caller codes should make affected panel refreshed by calling <see cref="UIPanel.Rearrange"/></remarks>
	internal override void Scale(SizeF includedFactor, SizeF excludedFactor) {
		base.Scale(includedFactor, excludedFactor);
		ScaleChildElements(includedFactor, excludedFactor);
	}

	///<summary>
	///Adjusts the size to child elements,  and remark the child elements as scaled
	///</summary>
	///<param name="includedFactor">The scaling factor to scale bounds, margin, tabstrip size, and any child panels</param>
	///<param name="excludedFactor">The scaling factor to scale image sizes, font sizes, <see cref="UITextElement"/> padding and border</param>
	///<remarks>Caller codes are responsible for scaling mapping bitmap</remarks>
	private void ScaleChildElements(SizeF includedFactor, SizeF excludedFactor) {
		if(m_children != null && ScaleChildren) {
			m_children.Scale(includedFactor, excludedFactor);
		}
		// The scaled children make the cached auto size stale. Clearing ValidAutoSize makes it be
		// calculated again.
		SetFlags(ElementInternalFlags.ValidAutoSize, false);
		if(HasFlags(ElementInternalFlags.RearrangePanel)) {
			Rearrange(false);
		}
	}

	/// <summary>
	/// Triggers the <see cref="UIElement.FontChanged"/> event, and cascades font change notifications to all children elements of this panel.
	/// </summary>
	/// <param name="fontOwner">The element whose font has been changed.</param>
	/// <param name="font">The new value of the font.</param>
	protected internal override void OnFontChanged(UIElement fontOwner, Font font) {
		// Painting is locked while the whole subtree takes the new font, so no frame is drawn with
		// a mix of old and new fonts. The lock is released before the single rearrange and
		// invalidate.
		if(ElementContainer != null)
			ElementContainer.PaintLocked = true;
		base.OnFontChanged(fontOwner, font);
		if(m_children != null) {
			m_children.OnFontChanged(fontOwner, font);
		}
		if(ElementContainer != null) {
			ElementContainer.PaintLocked = false;
			if(!IsLayoutSuspended) {
				if(HasFlags(ElementInternalFlags.RearrangePanel)) {
					Rearrange(false);
				}
				Invalidate();
			}
		}
	}

	/// <summary>
	/// Gets the default size of the panel, which is 200 x 200 pixels in absolute values.
	/// </summary>
	protected internal override Size DefaultSize {
		///<internaldoc/>
		get { return new Size(200, 200); }
	}

	/// <summary>
	/// Gets the desired size of the <see cref="UIPanel"/> control.
	/// </summary>
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
	[XmlIgnore]
	public override Size DesiredSize {
		///<internaldoc/>
		get {
			if(HasFlags(ElementInternalFlags.RearrangePanel)) {
				// DocumentSize is recalculated only while a rearrange is pending. SetDocumnetSize
				// clears RearrangePanel, so a second read reuses the cached value.
				SetDocumnetSize();
			}
			return AddPadding(DocumentSize);
		}
	}

	/// <summary>
	/// Gets a collection that contains the child items.
	/// </summary>
	/// <example>
	/// The following code example demonstrates how to add <see cref="UITextElement"/> and <see cref="UICheckBox"/> instances to the child elements of the <see cref="UIPanel"/> container.
	/// <code>
	/// UITextElement label1 = new UITextElement();
	/// panel.Children.Insert(label1);
	/// label1.Text = "Your name";
	///
	/// UITextBox texbox = new UITextBox();
	/// texbox.Text = "Joe";
	/// panel.Children.Insert(texbox);
	///
	/// UICheckBox check = new UICheckBox();
	/// check.Text = "Yes";
	/// panel.Children.Insert(check);
	///
	/// label1.Top = texbox.Top = check.Top = -1;
	/// label1.Left = texbox.Left = check.Left = -1;
	/// </code>
	/// </example>
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
	public UIElement.UIElementCollection Children {
		get {
			if (m_children == null) {
				m_children = CreateElementCollection();
			}
			return m_children;
		}
	}


	/// <summary>
	/// Gets a value indicating whether this <see cref="UIPanel"/> contains one or more child elements.
	/// </summary>
	[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
	public bool HasChildren {
		get {
			return m_children != null && m_children.Count > 0;
		}
	}

	/// <summary>
	/// Sets the <see cref="UIElement.Enabled"/> (i.e. <see cref="UIElement.ParentDisabled">ParentDisabled</see>) property to the child
	/// elements of this instance.
	/// </summary>
	/// <remarks>If the parent is disabled, then all its children are to be disabled, and vice versa</remarks>
	protected internal override void OnEnabledChanged() {
		if(m_children != null) {
			// The variable holds Enabled, so it is true when the panel is enabled. A child gets
			// ParentDisabled only when this panel is not enabled.
			bool disabled = Enabled;
			foreach(UIElement child in m_children) {
				child.SetFlags(ElementInternalFlags.ParentDisabled, !disabled);
				child.OnEnabledChanged();
			}
		}
	}

	/// <summary>
	/// Sets the <see cref="UIElement.Visible"/> (i.e. <see cref="UIElement.ParentHidden">ParentHidden</see>) property to the child
	/// elements of this instance.
	/// </summary>
	/// <remarks>If the parent is hidden, then all its children are to be hidden, and vice versa</remarks>
	protected internal override void OnVisibleChanged(EventArgs e) {
		if(m_children != null) {
			bool show = Visible;
			foreach(UIElement child in m_children) {
				child.SetFlags(ElementInternalFlags.ParentHidden, !show);
				child.OnVisibleChanged(e);
			}
		}
		// The children are updated before the base call, so ParentHidden is already correct on
		// every child when the panel's own visibility change runs.
		base.OnVisibleChanged(e);
	}

	/// <summary>
	/// This sets ParentHidden on the direct children without calling OnVisibleChanged on them, so
	/// their own handlers and deeper descendants are not notified.
	/// </summary>
	internal void ShowChildren(bool bShow) {
		if(m_children != null) {
			foreach(UIElement child in m_children) {
				child.SetFlags(ElementInternalFlags.ParentHidden, !bShow);
			}
		}
	}


	/// <summary>
	/// Moves all elements from the specified panel to this instance.
	/// </summary>
	/// <param name="src">Source of the <see cref="UIControl"/> instances.</param>
	/// <remarks>This method should be used by SmartWindows applications in general. The parents of all moved elements are
	/// set to this panel.</remarks>
	public void MoveElements(UIPanel src) {
		if(src.HasChildren) {
			// Only panels other than stack, uniform-grid and grid panels take over each moved
			// child's old bounds as a fixed layout, so the element keeps its position. Those three
			// panels place children by their own rules, so the copied layout is left out for them.
			bool reorder = !(this is UIStackPanel) && !(this is UIUniformGrid) && !(this is UIGridPanel);
			ElementContainer.SuspendElementLayout();
			SilentScrollPositionChange(Point.Empty);
			// Adding an element to this panel takes it out of src.Children, so the loop always
			// reads index 0 and ends when the source is empty. If Add did not remove the element
			// from its old parent, the loop would never end.
			while(src.Children.Count > 0) {
				UIElement el = src.Children[0];
				// The bounds are read before Add, because adding the element may lay it out again
				// and change them.
				Rectangle bounds = el.Bounds;
				Children.Add(el);
				if(reorder) {
					el.Layout = new ElementLayout(bounds);
				}
			}
			// Passing false resumes layout without restoring the scroll position. The scroll
			// position was already reset to the origin above.
			ElementContainer.ResumeElementLayout(false); // do not update scroll pos.
			Rearrange(false);
		}
	}

	/// <summary>
	/// Returns this panel or the child element (searched recursively) that has the specified name.
	/// </summary>
	/// <param name="name">The name to search for.</param>
	public UIElement ElementByName(string name) {
		// The direct children are checked before any nested panel is searched. A match one level
		// down is found before a deeper match with the same name.
		if (Name == name) return this;
		if (m_children != null) {
			foreach(UIElement child in m_children) {
				if (child.Name == name) {
					return child;
				}
			}
			foreach(UIElement child in m_children) {
				if (child is UIPanel) {
					UIElement found = ((UIPanel)child).ElementByName(name);
					if (found != null) return found;
				}
			}
		}
		return null;
	}

	/// <summary>
	/// Saves the visual appearance of the specified <see cref="UIElement"/> instance into the specified theme.
	/// </summary>
	/// <param name="style">The target theme</param>
	/// <returns>True if the saving was successfull; otherwise, false</returns>
	/// <remarks>The default theme is used when <paramref>style</paramref> is <B>null</B>.</remarks>
	/// <seealso cref="UIElement.SaveAppearanceToTheme(UIStyle)">SaveAppearanceToTheme()</seealso>
	/// <example>This example demonstrates how to save appearance of a form and all its children elements into the custom theme:
	/// <code>
	/// // open the target theme using the filename "MyTheme.xml"
	/// UITheme customTheme = new UITheme("MyTheme.xml");
	///
	/// // get a reference to the Default style
	/// UIStyle theStyle = customTheme.Styles[0];
	///
	/// // save appearance of the form named "MainForm" using "LightBlue" tag name in the specified theme
	/// MainForm.SaveAppearanceToTheme(theStyle, "LightBlue");
	///
	/// // save the theme
	/// customTheme.Save(null);
	/// </code>
	/// </example>
	internal override bool OnSaveAppearanceToTheme(UIStyle style) {
		if(m_children != null) {
			foreach(UIElement ctrl in m_children) {
				ctrl.SaveAppearanceToTheme((string)null);
			}
		}
		return base.OnSaveAppearanceToTheme(style);
	}
	#endregion General UIElement

	#region Scrolling
	/// <summary>
	/// Stops any scroll in progress.
	/// </summary>
	public override void StopScroll() {
		// This returns early when no scroller anywhere is active. The loop below also stops as
		// soon as that becomes true, so the rest of the children are not visited.
		if(TouchScrollHelper.NoActiveScrollers)
			return;

		base.StopScroll();
		if(m_children != null) {
			for(int i = 0; i < m_children.Count && !TouchScrollHelper.NoActiveScrollers; ++i) {
				UIElement child = m_children[i];
				if(child is UIRollerPanel) {
					(child as UIRollerPanel).StopScroll();
				} else if(child is UIScrollView) {
					(child as UIScrollView).StopScroll();
				}
			}
		}
	}
	#endregion Scrolling

	#region Rearrange
	/// <summary>
	/// Rearranges the child elements.
	/// </summary>
	/// <returns>True if children fit the client area and there is no need for scrolling; otherwise, false</returns>
	/// <remarks>Panel rearranging is prevented in nested rearranging by checking the
	/// <see cref="UIElementBase.IsRearranging"/> flag.</remarks>
	internal bool RearrangeElements() {
		bool fitsClientArea = false;
		// IsRearranging blocks re-entry while a rearrange causes nested layout changes. The flag
		// is cleared after the try/catch, so an exception cannot leave it set.
		if(!HasFlags(ElementInternalFlags.IsRearranging) && !IsLayoutSuspended) {
			SetFlags(ElementInternalFlags.IsRearranging, true);
			try {
				StopScroll();
				SetDocumnetSize();
				if(HasFlags(ElementInternalFlags.AutoSizeMode)) {
					ResizeToDesiredSize();
				} else {
					// The method returns true only when the panel is not in auto-size mode. If it
					// is, or if the method was blocked or threw an exception, it returns false, so
					// Rearrange(true) does not invalidate.
					fitsClientArea = true;
				}
			} catch(Exception) {
			}
			SetFlags(ElementInternalFlags.IsRearranging, false);
		}
		return fitsClientArea;
	}

	/// <summary>
	/// Creates the collection that holds the child elements of the panel.
	/// </summary>
	protected virtual UIElement.UIElementCollection CreateElementCollection() {
		return new UIElement.UIElementCollection(this);
	}
	
	/// <summary>
	/// Rearranges the child elements and invalidates this <see cref="UIPanel"/> object.
	/// </summary>
	public void Rearrange() {
		Rearrange(true);
	}

	internal void Rearrange(bool invalidate) {
		if(RearrangeElements() && invalidate) {
			Invalidate();
		}
	}
	#endregion Rearrange

	#region Layout
	internal Size ChildrenArea {
		get {
			// A width of zero marks the cache as empty. Resize, layout change and minimum-size
			// change reset it to Size.Empty. The result is the content size raised to
			// DocumentMinSize; for example, content 150x300 with a minimum of 200x100 gives
			// 200x300.
			if(m_clientArea.Width == 0) {
				Size min = DocumentMinSize;
				m_clientArea = ContentSize;
				if(m_clientArea.Width < min.Width) {
					m_clientArea.Width = min.Width;
				}
				if(m_clientArea.Height < min.Height) {
					m_clientArea.Height = min.Height;
				}
			}
			return m_clientArea;
		}
	}

	private void SetDocumnetSize() {
		Size newDocSize = Size.Empty;
		ScrollDirection scrollDirection = ScrollDirection.None;
		if(AutoSize) {
			Size desired = CalculateDesiredSize();
			newDocSize = OnRearrange(desired);
		} else {
			Size cntSize = ContentSize;
			Size chldArea = ChildrenArea;
			newDocSize = OnRearrange(chldArea);
			// In a fixed-size panel the document is never smaller than the children area, so the
			// scroll direction below depends only on whether the content overflows.
			if(newDocSize.Width < chldArea.Width) {
				newDocSize.Width = chldArea.Width;
			}
			if(newDocSize.Height < chldArea.Height) {
				newDocSize.Height = chldArea.Height;
			}
			// The scroll direction is set from the overflow. For example, a document of 300x500 in
			// content of 240x320 gives Both, and 240x500 gives Vertical. An auto-sized panel keeps
			// None because it grows to fit instead of scrolling.
			if(newDocSize.Width > cntSize.Width && newDocSize.Height > cntSize.Height) {
				scrollDirection = ScrollDirection.Both;
			} else if(newDocSize.Width > cntSize.Width) {
				scrollDirection = ScrollDirection.Horizontal;
			} else if(newDocSize.Height > cntSize.Height) {
				scrollDirection = ScrollDirection.Vertical;
			}
		}
		// LockLayoutUpdate makes DoLayoutUpdate do nothing while the document size is applied, so
		// SetDocument cannot start another rearrange from inside this one.
		m_scrollViewFlags |= ScrollViewFlags.LockLayoutUpdate;
		TouchScrollDirection = scrollDirection;
		SetDocument(newDocSize);
		m_scrollViewFlags &= ~ScrollViewFlags.LockLayoutUpdate;
		SetFlags(ElementInternalFlags.RearrangePanel, false);
	}

	/// <summary>
	/// Resets the size of the children area and invalidates the panel.
	/// </summary>
	protected override void OnDocumentMinSizeChanged() {
		m_clientArea = Size.Empty;
		Rearrange();
	}

	/// <summary>
	/// Triggers the <see cref="UIElement.LayoutChanged"/> event and resets the children area size.
	/// </summary>
	/// <param name="e">Event arguments.</param>
	protected override void OnLayoutChanged(EventArgs e) {
		base.OnLayoutChanged(e);
		m_clientArea = Size.Empty;
	}

	/// <summary>
	/// Resizes the panel so that it can exactly resize to its child elements
	/// </summary>
	/// <seealso cref="UIPanel.AutoSize"/>
	public void ResizeToDesiredSize() {
		Size desired = DesiredSize;
		if(SetSize(desired, true)) {
			Invalidate();
		}
	}

	/// <summary>
	/// Tries to scroll the panel to display the specified child element.
	/// </summary>
	/// <param name="children">The child element to make visible.</param>
	/// <returns>True if the panel scrolled, otherwise false (i.e. the element is already visible).</returns>
	public bool EnsureVisible(UIElement children) {
		if(children == null) {
			return false;
		}
		UIElement parent = children.Parent;
		// options are not part of scrollView tree
		if(parent is UIOptionView) {
			return ((UIOptionView)parent).EnsureVisible(children);
		}
		Rectangle chldRect = children.Bounds;
		bool scrolled = false;
		while(parent is UIPanel) {
			if(((UIPanel)parent).EnsureVisible(chldRect)) {
				scrolled = true;
			}
			((UIPanel)parent).TransformToParent(ref chldRect);
			children = parent;
			parent = children.Parent;
		}
		return scrolled;
	}

	/// <summary>
	/// Determine whether the panel contains a child element at the specified location.
	/// </summary>
	/// <param name="pt">The location to search at (in the panel's coordinates)</param>
	/// <returns>A reference to the child element that contain the location or <B>null</B> if the 
	/// location is out beyond any of its child elements.</returns>
	/// <seealso cref="UIElement.GetElementAtPointSkip">GetElementAtPointSkip</seealso>
	/// <remarks>Panels containing only scroller elements such as scrollbars etc. are skipped</remarks>
	public UIElement GetChildAtPoint(Point pt) {
		return GetChildAtPoint(pt, GetElementAtPointSkip.Invisible);
	}

	/// <summary>
	/// Determine whether the panel contains a child element at the specified location.
	/// </summary>
	/// <param name="pt">The location to search at (in the panel's coordinates)</param>
	/// <returns>A reference to the child element that contain the location or <B>null</B> if the 
	/// location is out beyond any of its child elements.</returns>
	/// <example>
	/// This example uses the <see cref="GetChildAtPoint(Point)"/> method to determine which child is displayed
	/// at the specified location.
	/// <code>
	/// UITextElement label1 = new UITextElement();
	/// panel.Children.Insert(0, label1);
	/// label1.Text = "Your name";
	///
	/// UITextBox texbox = new UITextBox();
	/// texbox.Text = "Joe";
	/// panel.Children.Insert(1, texbox);
	///
	/// UICheckBox check = new UICheckBox();
	/// check.Text = "Yes";
	/// panel.Children.Insert(2, check);
	///
	/// label1.Top   = texbox.Top   = check.Top   = -1;
	/// label1.Left  = texbox.Left  = check.Left  = -1;
	/// label1.Right = texbox.Right = check.Right = 100;
	///
	/// // get a child that is displayed at the location (0, 0) in panel's virtual coordinates
	/// UIElement child = panel.GetChildAtPoint(new Point(0, 0));
	///
	/// // as expected, this child should be the label1 control
	/// System.Diagnostics.Debug.Assert(child == label1);
	///
	/// // again, lets now ask for the children that contains some point to the bottom,
	/// // therefore already out of bounds of the label1 control
	/// child = panel.GetChildAtPoint(new Point(40, 30));
	///
	/// // now child should be the texbox
	/// System.Diagnostics.Debug.Assert(child == texbox);
	/// </code>
	/// </example>
	/// <remarks>Panels containing only scroller elements such as scrollbars etc. are skipped</remarks>
	public UIElement GetChildAtPoint(Point pt, GetElementAtPointSkip skipValue) {
		Size docSize = DocumentSize;
		
		// The point is in document coordinates. Any point outside the document gives null, not
		// this panel.
		if(pt.X < 0 || pt.Y < 0 || pt.X >= docSize.Width || pt.Y >= docSize.Height) {
			return (null);
		}

		UIElement retVal = this;

		// Look for child. If no child contains tested point, return this panel.
		//
		if (HasChildren) {
			UIElement fndCtrl = m_children.GetChildAtPoint(pt, skipValue);
			// if the point is inside this panel, search for child at point MUST return
			// something != this (i.e. null or a control child)

			if (fndCtrl != this) { // if found child control and it is another control
				if (fndCtrl is UIPanel) {
					// move to panel coordinates!
					Point retPoint = ((UIPanel)fndCtrl).AddScrollOffset(pt);
					// now translate into childs content coordinatess
					Point childLoc = fndCtrl.Bounds.Location;
					//
					// handle special case for scrollers -- problem is that scroller (scrollbar or
					// panel, which is acting as control) might be what is returned. In this case,
					// return the scroller's parent (panel) as final item (else scrollbar wont be found)
					// without searching it for further childs...
					UIBaseScroller fndScroller = ((UIPanel)fndCtrl).GetScrollerAtPoint(pt);
					// When the point lands on a scroller of the nested panel, that panel is
					// returned directly, so the scroller is not searched for children.
					if (fndScroller != null) {
						return fndCtrl;
					}
					// Adding the nested panel's scroll offset and subtracting its location gives
					// the point in the nested panel's document coordinates. For example, a nested
					// panel at (10,20) scrolled by (0,50), with a hit at (30,40), gives (20,70).
					retPoint.Offset(-childLoc.X, -childLoc.Y);
					UIElement retCtrl = ((UIPanel)fndCtrl).GetChildAtPoint(retPoint, skipValue);
					// If the nested search returns null, retVal stays this panel, not the nested
					// panel, and is then checked by the filters below.
					if (retCtrl != null)
						return retCtrl;
				}
				else if (fndCtrl != null)
				{
					retVal = fndCtrl;
				}
			}
		}

		// An element with TransparentMouse passes the hit to its nearest ancestor that does not
		// have the flag. If no such ancestor exists, the result is null.
		if (retVal.HasFlags(ElementInternalFlags.TransparentMouse)){
			retVal = retVal.Parent;
			for (; retVal != null && retVal.HasFlags(ElementInternalFlags.TransparentMouse); retVal = retVal.Parent);
			if (retVal == null) {
				return retVal; //transparent mouse is set for all parents
			}
		}

		if(skipValue == GetElementAtPointSkip.Invisible && !retVal.ElementIsVisible) {
			return null;
		}
		if(skipValue == GetElementAtPointSkip.Disabled && !retVal.IsEnabledVisible) {
			return null;
		}
		if(skipValue == GetElementAtPointSkip.Transparent && UIBrush.IsTransparentBrush(UIAppearance.GetBrush(retVal.m_baseAppearance.Normal))) {
			return null;
		}
		return (retVal);
	}

	internal bool ContainsChildren(UIElement children, bool bRecursive) {
		return GetChildrenParent(children, bRecursive) != null;
	}

	internal UIPanel GetChildrenParent(UIElement children, bool bRecursive) {
		if (m_children != null) {
			foreach (UIElement el in m_children) {
				if (el == children) {
					return this;
				}
			}
			if (bRecursive) {
				foreach (UIElement el in m_children) {
					UIPanel childRet;
					if (el is UIPanel 
						&& null != (childRet = ((UIPanel)el).GetChildrenParent(children, true))
						) {
						return childRet;
					}
				}					
			}
		}
		return null; // not found
	}
	#endregion Layout

	#region Painting
	private Color GetParentsFill(UIBrush thisBkgnd) {
		for (UIElement p = Parent; p != null; p = p.Parent) {
			UIBrush bkgnd = UIAppearance.GetBrush(p.m_baseAppearance.Normal);
			if (bkgnd != null) {
				if (bkgnd.BackColor.IsEmpty == false) {
					return bkgnd.BackColor;
				}
			}
		}
		// The first ancestor with a non-empty back color is used. If none has one, this panel's
		// own back color is used.
		return thisBkgnd.BackColor;
	}

	/// <summary>
	/// Called when the panel should be painted.
	/// </summary>
	/// <param name="e">Event arguments that contain the <see cref="Graphics"/> object for painting.</param>
	/// <param name="rect">Inval rectangle relative to panel's origin.</param>
	protected override void OnPaint(UIPaintEventArgs e, Rectangle rect) {
		if (m_children != null && m_children.Count > 0) {
			m_children.Draw(e, rect);  //rect lefttop is the content location,
		}
	}
	#endregion Painting

	#region Theme
	internal override void OnRegisterAsTemplate(UIControl owner, bool bRegister) {
		base.OnRegisterAsTemplate(owner, bRegister);
		if(m_children != null) {
			foreach(UIElement child in m_children) {
				child.OnRegisterAsTemplate(this, bRegister);
			}
		}
	}

	internal virtual bool ChildPositionChanged(UIElement ctrl) { return false; }

	internal override void ResetChildrenDrawObject(Flags flags) {
		foreach(UIElement child in Children) {
			child.ResetActualDrawObjects(flags);
		}
		ResetActualDrawObjects(flags);
	}
	#endregion Theme

#region Layout

	/// <SDKInternal/>
	protected internal override Rectangle GetElementArea(UIElement element) {
		if(IsScroller(element)) {
			return base.GetElementArea(element);
		}
		Rectangle result = Rectangle.Empty;
		// Child elements are placed within the children area, starting at the origin. Scroller
		// elements keep the base area.
		result.Size = ChildrenArea;
		return result;
	}

	internal virtual Size CalculateDesiredSize() {
		Size minSize = Size.Empty;
		if (m_children != null) {
			foreach (UIElement child in m_children) {
				ElementLayout layout = child.Layout;
				// A stretched child sets no minimum on that axis. For the others, the size plus
				// one margin on the aligned side counts; for example, a width of 80 with a left
				// margin of 10 needs 90.
				if (layout.HorizontalAlignment != HAlignment.Stretch) {
					int x = layout.Width;
					if (layout.HorizontalAlignment == HAlignment.Left) {
						x += layout.Margin.Left;
					} else if (layout.HorizontalAlignment == HAlignment.Right) {
						x += layout.Margin.Right;
					}
					if (minSize.Width < x) {
						minSize.Width = x;
					}
				}

				if (layout.VerticalAlignment != VAlignment.Stretch) {
					int y = layout.Height;
					if (layout.VerticalAlignment == VAlignment.Top) {
						y += layout.Margin.Top;
					} else if (layout.VerticalAlignment == VAlignment.Bottom) {
						y += layout.Margin.Bottom;
					} 
					if (minSize.Height < y) {
						minSize.Height = y;
					}
				}
			}
		}
		// An axis that no child constrains falls back to 200, the same as DefaultSize.
		if (minSize.Width == 0) {
			minSize.Width = 200;
		}
		if(minSize.Height == 0) {
			minSize.Height = 200;
		}
		return minSize;
	}

	/// <summary>
	/// Called when the panel needs to rearrange the child elements.
	/// </summary>
	/// <param name="contentSize">The size of the panel's inner space.</param>
	protected virtual Size OnRearrange(Size contentSize) {
		if (Children == null || Children.Count == 0) {
			return Size.Empty;
		}
		Rectangle avSize = new Rectangle(0, 0, contentSize.Width, contentSize.Height);
		Size docSize = Size.Empty;

		// 1st step - arrange all children and find minimal dimensions
		int autoAligneChild = 0;
		foreach (UIElement child in m_children) {
			child.RecalculateBounds(avSize);
			Rectangle childPos = child.Bounds;
			if (docSize.Height < childPos.Bottom) {
				docSize.Height = childPos.Bottom;
			}
			if (docSize.Width < childPos.Right) {
				docSize.Width = childPos.Right;
			}
			if (child.HorizontalAlignment != HAlignment.Default || child.VerticalAlignment != VAlignment.Default) {
				autoAligneChild++;
			}
		}
		// 2nd step - if there are any auto aligned, check the room and rearrange if needed
		if (autoAligneChild > 0) {
			bool needRearrange = false;
			// Auto-aligned children are placed a second time only when the first pass overflowed
			// the content. They are then aligned against the larger document, so right- or
			// bottom-aligned children go to the real far edge. Otherwise the document fills the
			// content size.
			if (docSize.Height > contentSize.Height) {
				needRearrange = true;
			} else {
				docSize.Height = contentSize.Height;
			}
			if (docSize.Width > contentSize.Width) {
				needRearrange = true;
			} else {
				docSize.Width = contentSize.Width;
			}
			if (needRearrange) {
				avSize = new Rectangle(0, 0, docSize.Width, docSize.Height);

				foreach (UIElement child in m_children) {
					if (child.HorizontalAlignment != HAlignment.Default || child.VerticalAlignment != VAlignment.Default) {
						child.RecalculateBounds(avSize);
					}
				}
			}
		}
		return docSize;
	}

	/// <summary>
	/// Calculates the desired size of the panel in relation to its child elements.
	/// </summary>
	/// <param name="gx">The <see cref="Graphics"/> object for measurements.</param>
	/// <param name="availableSize">The desired size of the screen or parent panel space.</param>
	/// <returns>The minimal size of the panel to fit all child elements, but not the desired size.</returns>
	/// <seealso cref="UIElement.DesiredSize">DesiredSize Property</seealso>
	protected internal override Size Measure(System.Drawing.Graphics gx, Size availableSize) {
		// A panel that is not stretched on either axis reports its current size. Its children are
		// measured only when it stretches on at least one axis.
		if(HorizontalAlignment != HAlignment.Stretch && VerticalAlignment != VAlignment.Stretch) {
			return Size;
		}
		Size minSize = Size.Empty;
		if (m_children != null) {
			foreach (UIElement child in m_children) {
				Size cMinSize = child.Measure(gx, availableSize);
				Rectangle avSize = child.Layout.GetBounds(Point.Empty, cMinSize);
				if (minSize.Height < avSize.Bottom) {
					minSize.Height = avSize.Bottom;
				}
				if (minSize.Width < avSize.Right) {
					minSize.Width = avSize.Right;
				}
			}
		}
		return minSize;
	}

	internal override void DoLayoutUpdate() {
		if((m_scrollViewFlags & ScrollViewFlags.LockLayoutUpdate) == 0) {
			if(IsLayoutSuspended) {
				// While layout is suspended, the update is only recorded by flags, so it can run
				// when layout resumes.
				SetFlags(ElementInternalFlags.LayoutUpdated | ElementInternalFlags.RearrangePanel, true); // try next time...
				return;
			}
			m_scrollViewFlags |= ScrollViewFlags.LockLayoutUpdate;
			SetFlags(ElementInternalFlags.RearrangePanel, true);
			OnLayoutUpdated();	// LayoutUpdated is using m_scrollViewFlags
			UpdateScrollIndicators();
			m_scrollViewFlags &= ~ScrollViewFlags.LockLayoutUpdate;
		}
	}

	/// <summary>
	/// Called after children layout update</summary>
	/// <remarks>This method is called after with active UIControl freezed to avoid endless widths and heights growing</remarks>
	protected internal override void OnLayoutUpdated() {
		if(m_children != null) {
			m_children.OnLayoutUpdated();
		}
		if(HasFlags(ElementInternalFlags.RearrangePanel)) {
			Rearrange(false);
		}
	}
	#endregion Layout

	/// <summary>
	/// Resets the children area size and calls the <see cref="UIElement.Resize">Resize()</see> method of the base class.
	/// </summary>
	/// <param name="newCtrlSize"></param>
	protected override void OnResize(Size newCtrlSize) {
		m_clientArea = Size.Empty;
		base.OnResize(newCtrlSize);
		if(newCtrlSize.Width > 0 && newCtrlSize.Height > 0)
			Rearrange();
	}

	internal UIElement MouseTargetedElement {
		get { return m_activeChild; }
	}
	
	internal override bool ProcessMouseDown(UIMouseEventArgs e) {
		// This clears any target left from an earlier gesture, so a mouse down that finds nothing
		// does not reuse a stale child.
		m_activeChild = null;
		
		// first try to find the target for task gesture (will be skipped if GestureDirection.None)
		GestureDirection hasTouchMove = e.HasTouchMove;
		UIElement target = (hasTouchMove != GestureDirection.None) ? Renvaren.UIElements.Controls.UIElementControl.GetScrollableParent(this, e, hasTouchMove, 0) : null;
		if (target == null) {
			// no task handler found  - look for scroller or child
			UIBaseScroller scroller = GetScrollerAtPoint(e.Location);
			if (scroller != null) {
				// When the press lands on one of this panel's scrollers, this panel becomes the
				// target so that mouse up or click reaches it. The target is then cleared below,
				// so the event falls through to the base handler.
				m_activeChild = this;	// to call OnMouseUp or OnClick on panel
			} else {
				m_activeChild = GetChildAtPoint(e.ContentLocation);
			}
		} else {
			// task gesture handler found
			m_activeChild = target;
		}
		
		// A disabled hit passes the input up to its nearest enabled ancestor.
		while(m_activeChild != null && !m_activeChild.Enabled) {
			m_activeChild = m_activeChild.Parent;
		}
		
		// Input is not sent back to this panel as a child. Only another enabled and visible
		// element gets the routed events.
		if (m_activeChild != null && (m_activeChild == this || !m_activeChild.IsEnabledVisible)) {
			m_activeChild = null;
		}
		
		if(m_activeChild != null) {
			e.Set(m_activeChild, true);
			if(m_activeChild != null)
				return m_activeChild.ProcessMouseDown(e);
		}
		return base.ProcessMouseDown(e);
	}

	/// <summary>
	/// Attempts to pass the mouse movement message to the child element currently located under the mouse cursor. If 
	/// there is no child element to pass the message to, delegates another mouse movement message to its parent.
	/// </summary>
	/// <param name="e">Mouse event arguments passed over from the <see cref="OnMouseMove"/> method.</param>
	protected internal override void OnMouseMove(UIMouseEventArgs e) {
		if (m_activeChild != null) {
			m_activeChild.OnMouseMove(e);
		} else {
			base.OnMouseMove(e);
		}
	}

	/// <summary>
	/// Attempts to pass the mouse click message to the child element currently located under the mouse cursor. If 
	/// there is no child element to pass the message to, delegates another mouse click message to its parent.
	/// </summary>
	/// <param name="e">Mouse event arguments passed over from the <see cref="OnClick"/> method.</param>
	protected internal override void OnClick(UIMouseEventArgs e) {
		if (m_activeChild != null) {
			m_activeChild.OnClick(e);
		} else {
			base.OnClick(e);
		}
	}

	/// <summary>
	/// Attempts to pass the mouse up message to the child element currently located under the mouse cursor. If 
	/// there is no child element to pass the message to, delegates another mouse up message to its parent.
	/// </summary>
	/// <param name="e">Mouse event arguments passed over from the <see cref="OnMouseUp"/> method.</param>
	protected internal override void OnMouseUp(UIMouseEventArgs e) {
		if (m_activeChild != null) {
			m_activeChild.OnMouseUp(e);
		} else {
			base.OnMouseUp(e);
		}
		// The target lasts only from mouse down to mouse up.
		m_activeChild = null;
	}

	internal override void OnSetTheme(UITheme theme) {
		base.OnSetTheme (theme);
		if(m_children != null) {
			foreach(UIElement child in m_children) {
				child.OnSetTheme(theme);
			}
		}
	}

	private UIElement FullBkgndElement(ref Rectangle clip, ref Point location) {
		if(m_children != null) {
			// Scroll offset
			Point child_offset = ScrollPosition; 
			Point child_loc = ContentLocation;
			Point origin = ViewOrigin;
			// ViewOrigin is added to the scroll position, and the sum is taken off the location.
			// This turns it into the children's screen origin.
			child_offset.Offset(origin.X, ViewOrigin.Y);
			child_loc.Offset(location.X - child_offset.X, location.Y - child_offset.Y);
			
			foreach (UIElement child in m_children) {
				if(child.ContainClip(ref clip, ref child_loc)) {
					if(child is UIPanel) {
						Point childLoc = child_loc;
						UIElement childRet = ((UIPanel)child).FullBkgndElement(ref clip, ref childLoc);
						if(childRet != null && childRet.ActualDrawObjects.HasSolidFill) {
							location = childLoc;
							return childRet;
						}
					}
					if(child.ActualDrawObjects.HasSolidFill) {
						location = child_loc;
						return child;
					}
					// The first child that contains the clip decides the result. If neither it nor
					// a nested element has a solid fill, the search stops without trying later
					// children.
					return null;
				}
			}
		}
		return null;
	}
	#region Layout methods required by derived panels
	internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style) {}

	internal virtual void SetDefaultChildBehavior(UIElement element) {
		element.SetLayoutBehavior(element.AutoSize ? LayoutBehaviorRules.MoveableAndSizeAndEditSize : LayoutBehaviorRules.MoveableAndSizeable);
	}

	/// <summary>
	/// Changes the layout of the child items so that it will not break any internal rules.
	/// </summary>
	/// <param name="element">The child item inserted or relocated.</param>
	/// <remarks>This method notifies all derived panels that one of the child items has been either inserted or relocated.
	/// The derived class can change the layout of the child element to fit its own layout rules.</remarks>
	internal virtual void InitChildLayout(UIElement element) { }
	#endregion

	#region ControlAdded
	/// <summary>
	/// Occurs when child element is added to the panel.
	/// </summary>
	public event UIElementEventHandler ControlAdded;

	/// <summary>
	/// Called to inform the panel that the UIElement object has been added to its collection.
	/// </summary>
	/// <param name="e"></param>
	protected internal virtual void OnControlAdded(UIElementEventArgs e) {
		UIElementControl container = ElementContainer;
		UIElement el = e.Element;
		ElementInternalFlags parentFlags = GetFlags(
			ElementInternalFlags.Hidden | ElementInternalFlags.Disabled 
			| ElementInternalFlags.IsScaled | ElementInternalFlags.HideInPanel
			| ElementInternalFlags.ParentDisabled | ElementInternalFlags.ParentHidden);
		ElementInternalFlags init =
			ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds;

		StopScroll();
		SetDefaultChildBehavior(el);
		// A child added to a hidden or disabled panel inherits that state as ParentHidden or
		// ParentDisabled. Any stale inherited flags are cleared by the mask in the call below.
		if((parentFlags & ElementInternalFlags.HiddenMask) != 0) {
			init |= ElementInternalFlags.ParentHidden;
		}
		if((parentFlags & ElementInternalFlags.DisabledMask) != 0) {
			init |= ElementInternalFlags.ParentDisabled;
		}
		el.SetFlags(init, 
			ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds 
			| ElementInternalFlags.ValidAutoSize | ElementInternalFlags.ParentDisabled | ElementInternalFlags.ParentHidden
		);
		// A child added to a panel that is already scaled is scaled once, so it matches its
		// siblings. Elements that are already scaled are skipped to avoid scaling them twice.
		if((parentFlags & ElementInternalFlags.IsScaled) != 0 && !el.HasFlags(ElementInternalFlags.IsScaled)) {
			el.Scale(Constants.ScaleFactor);
		}
		if(el.IsTemplate || IsTemplate) {
			el.RegisterAsTemplate(this);
		} else if(container != null) {
			container.ElementAdded(el);
			if(!container.IsLayoutSuspended) {
				Rearrange();
			}
		}
		if(ControlAdded != null)
			ControlAdded(this, e);
	}
	#endregion

	#region ControlRemoved
	/// <summary>
	/// Occurs when child element is removed from the panel.
	/// </summary>
	public event UIElementEventHandler ControlRemoved;

	/// <summary>
	/// Called after the UIElement object has been removed from the panel's collection.
	/// </summary>
	/// <param name="e"></param>
	protected internal virtual void OnControlRemoved(UIElementEventArgs e) {
		UIElementControl container = ElementContainer;
		// During disposal, only the container and listeners are told about the removal. The
		// removed element's flags are not reset and no rearrange runs on a panel that is being
		// torn down.
		if(m_isDisposed) {		// called from Children.DisposeAndClear()
			if(container != null)
				container.ElementRemoved(this, e.Element);
			if(ControlRemoved != null)
				ControlRemoved(this, e);
			return;
		}

		UIElement el = e.Element;
		StopScroll();

		if(el != null && !el.IsDisposed) {
			el.SetLayoutBehavior(LayoutBehaviorRules.MoveableAndSizeable);
			// A child that has been removed loses its template and inherited hidden and disabled
			// state, so it does not carry them into another parent.
			el.SetFlags(ElementInternalFlags.Template | ElementInternalFlags.ParentDisabled | ElementInternalFlags.ParentHidden, false);
		}
		if(container != null)
			container.ElementRemoved(this, e.Element);
		SetFlags(ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds, ElementInternalFlags.RearrangePanel | ElementInternalFlags.RecalculateBounds);

		if(ControlRemoved != null)
			ControlRemoved(this, e);
		if(container != null && !container.IsLayoutSuspended) {
			Rearrange();
		}
	}
	#endregion
}
}
