using System;
using System.Collections;
using System.Windows.Forms;
using System.Drawing;

using Renvaren.UIElements.Internals;
using Renvaren.UIElements.Controls;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Represent collection of UIElements
	/// </summary>
	public class UIBaseElementCollection : CollectionBase, IUISerializable
	{
		internal UIControl	m_owner;

		/// <summary>
		/// Creates instance of the collection
		/// </summary>
		/// <param name="owner">Parent of the colection</param>
		public UIBaseElementCollection(UIControl owner)
		{
			m_owner = owner;
		}
		/// <summary>
		/// Gets index of the given element
		/// </summary>
		/// <param name="child">Element to get the position of</param>
		/// <returns>Index of the given element</returns>
		public int	GetChildIndex(UIElement	child)
		{
			return List.IndexOf(child);
		}
		/// <summary>
		/// Gets index of the given element
		/// </summary>
		/// <param name="value">Element to get the position of</param>
		/// <returns>Index of the given element</returns>
		public int	IndexOf(UIElement value)
		{
			return List.IndexOf(value);
		}
		/// <summary>
		/// Checks if given element is in the collection
		/// </summary>
		/// <param name="value">Element to search for</param>
		/// <returns>True if the element is in the collection, false otherwise.</returns>
		public bool	Contains(UIElement value)
		{
			return List.Contains(value);
		}
		/// <summary>
		/// Called when an element is inserted into the collection
		/// </summary>
		/// <param name="index">Index where the element was inserted</param>
		/// <param name="value">Element to insert</param>
		protected override void OnInsertComplete(int index, object value)
		{
			// Non-UIElement values are ignored here, so only UIElements get a container and the
			// added notification.
			UIElement	el = value as UIElement;

			if(el != null)
			{
				// set the container for the element and for all its children
				el.SetContainer(m_owner.ElementContainer, m_owner);

				// m_owner is dereferenced just above, so with a null owner SetContainer throws
				// before this check is reached.
				if (m_owner != null)
					OnElementAdded(el);
			}

			base.OnInsertComplete (index, value);
		}
		/// <summary>
		/// Called when an element is removed into the collection
		/// </summary>
		/// <param name="index">Index from which the element was removed</param>
		/// <param name="value">Element removed from the collection</param>
		protected override void OnRemoveComplete(int index, object value)
		{
			UIElement	el = value as UIElement;

			if(el != null)
			{
				// reset the container for the element and for all its children
				el.SetContainer(null, null);

				if (m_owner != null)
					OnElementRemoved(el);
			}

			base.OnRemoveComplete (index, value);
		}
		/// <summary>
		/// Called on remove from the coll. for the element, may be overriden
		/// </summary>
		/// <param name="e">Removed UIElement</param>
		internal virtual void OnElementRemoved(UIElement e)
		{
		}
		/// <summary>
		/// Called on add to the coll. for the element, may be overriden
		/// </summary>
		/// <param name="e">Added UIElement</param>
		internal virtual void OnElementAdded(UIElement e)
		{
		}
		/// <summary>
		/// Called when the whole collection is cleared
		/// </summary>
		protected override void OnClear()
		{
			// Each element is detached through OnRemoveComplete before the base clear, since
			// CollectionBase.Clear does not raise remove notifications per item; after
			// base.OnClear the list is emptied without calling them.
			for(int i = 0; i < this.Count; i++)
			{
				if (this.InnerList[i] != null)
				this.OnRemoveComplete(i, this.InnerList[i]);
			}

			base.OnClear ();
		}
		/// <summary>
		/// Copies given part of the sourceList to the destinationList
		/// </summary>
		/// <param name="sourceList">source list</param>
		/// <param name="sourceIndex">index at source list</param>
		/// <param name="destinationList">destination list</param>
		/// <param name="destinationIndex">index at destination list</param>
		/// <param name="length">count of elements to copy</param>
		internal static void	Copy(UIBaseElementCollection sourceList, int sourceIndex, 
			UIBaseElementCollection destinationList, int destinationIndex, int length)
		{
			if (sourceIndex < destinationIndex) 
			{
				// When the destination starts after the source, copying runs from the end
				// backwards so an overlapping range within the same list is not overwritten before
				// it is read; otherwise it copies forwards.
				sourceIndex += length;
				destinationIndex += length;
				while (length > 0) 
				{
					destinationList.InnerList[--destinationIndex] =sourceList.InnerList[--sourceIndex];
					--length;
				}
			} 
			else 
			{
				while (length > 0) 
				{
					destinationList.InnerList[destinationIndex++] =sourceList.InnerList[sourceIndex++];
					--length;
				}
			}
		}
		/// <summary>
		/// Disposes all containing elements and clears itself
		/// </summary>
		internal void DisposeAndClear()
		{
			// Elements are disposed from last to first, then Clear detaches them; each entry is
			// cast, so a null or non-UIElement entry throws here.
			for(int i = Count - 1; i >= 0; --i)
				((UIElement)InnerList[i]).Dispose();
			Clear();
		}

		/// <summary>
		/// Sets given flags in all elements
		/// </summary>
		/// <param name="flags">Flags to set</param>
		/// <param name="mask">Flags mask</param>
		internal void SetFlags(ElementInternalFlags flags, ElementInternalFlags mask)
		{
			for(int i = 0; i < Count; ++i)
			{
				((UIElement)InnerList[i]).SetFlags(flags, mask);
			}
		}
		
		/// <summary>
		/// Draws all elements of the collection.
		/// </summary>
		/// <param name="e">Paint arguments</param>
		/// <param name="clientArea">Area where the elements are drawn (full drawing area for elements)</param>
		internal void Draw(UIPaintEventArgs e, Rectangle clientArea)
		{
			Rectangle viewClip = e.Clip.Rectangle;
			Point ptOffset = clientArea.Location;
			// Only the part of the paint clip inside the client area is drawn; elements outside it
			// are skipped.
			viewClip.Intersect (clientArea);
			
			if (m_owner is UIScrollView)
			{
				Point ptScroll = ((UIScrollView)m_owner).ScrollPosition;
				Point viewOrigin = ((UIScrollView)m_owner).ViewOrigin;
				// For a scroll view the child bounds are shifted by scroll position plus view
				// origin. With a scroll of (0,40) and an origin of (5,0), a child at (10,50) in a
				// client area at (0,0) draws at (5,10).
				ptScroll.Offset(viewOrigin.X, viewOrigin.Y);
				ptOffset.Offset(-ptScroll.X, -ptScroll.Y);
			}

			// and now draw all particular elements, but only those which are visible
			for(int i = 0; i < Count; ++i)
			{
				UIElement		elem = (UIElement)InnerList[i];

				// do not draw invisible elements
				if (!elem.ElementIsVisible)
					continue;

				Rectangle		rc = elem.Bounds;
				rc.Offset(ptOffset.X, ptOffset.Y);

				// Visibility is checked before the intersection test, and bounds are compared in
				// drawing coordinates after the offset.
				if (rc.IntersectsWith(viewClip))
					elem.DrawElement(e, rc.Location);
			}
		}
		/// <summary>
		/// Method called after LayoutUpdated event.
		/// </summary>
		internal void OnLayoutUpdated()
		{
			// The owner's LayoutUpdated flag is pushed down to every child before it applies its
			// own layout changes; it is only set and never cleared here.
			bool layoutUpdated = m_owner.HasFlags(ElementInternalFlags.LayoutUpdated);
			for(int i = 0; i < Count; ++i)
			{
				UIElement e = (UIElement)InnerList[i];
				if (layoutUpdated)
					e.SetFlags(ElementInternalFlags.LayoutUpdated, true);
				e.ApplyLayoutChanges();
			}
		}
		/// <summary>
		/// Gets element at specified point.
		/// </summary>
		/// <param name="pt">Point to hit test.</param>
		/// <param name="skipValue">UIElements to skip in the hit test</param>
		/// <returns>Element which is at the specified point or null.</returns>
		internal UIElement	GetChildAtPoint(Point pt, GetElementAtPointSkip skipValue) 
		{
			UIPanel panel = null;

			/* 
			 * we are going to crawl through the elements of the collection 
			 * and find the one the point is on.
			 * The element must contain the point and, depending on skipValue,
			 * must not be transparent for the mouse, must be visible, enabled
			 * or have a non-transparent background.
			 */

			// runs in reversed order since the last element is on top
			for(int i = this.Count-1; i >= 0; --i) 
			{
				// elements are treated from the top to the bottom
				UIElement child = (UIElement)InnerList[i];
				Rectangle rcBounds = child.Bounds;

				// elements which do not contain our desired point will be skipped immediately
				if(rcBounds.Contains(pt.X, pt.Y))
				{
					if(skipValue == GetElementAtPointSkip.Invisible)
					{
						// A mouse-transparent element never wins the hit, but if it is a panel,
						// the last such panel found during the backward scan, which is the
						// bottommost, is searched after all siblings miss.
						if(child.HasFlags(ElementInternalFlags.TransparentMouse))
						{
							// the element is transparent for the mouse, it is skipped;
							// if it is a panel, a link to it is stored so its children
							// can be hit-tested afterwards
							if (child is UIPanel)
								panel = (UIPanel)child;
							continue;
						}
						else if (child.ElementIsVisible)
						{
							// the element is visible, it is the one we are looking for
							return child;
						}
						else
						{
							// we cannot do anything with the control since it is invisible, 
							// go on, pick up the next one
							continue;
						}
					}
					else if((skipValue == GetElementAtPointSkip.Disabled && !child.IsEnabledVisible) ||
						(skipValue == GetElementAtPointSkip.Transparent && UIBrush.IsTransparentBrush(UIAppearance.GetBrush(child.m_baseAppearance.Normal))))
						continue;

					return child;
				}
			}

			// full panel (it contains scroll) could not be used returned, but its children should be checked as well
			if(panel != null)
			{
				// The point is moved into the panel's scrolled child coordinates: the scroll
				// offset is added, then the panel location is subtracted, matching how Draw
				// offsets children.
				Point pt2 = panel.AddScrollOffset(pt);
				// take the relative location of the point with respect to the panel
				Point ptLoc = panel.Bounds.Location;
				pt2.Offset(-ptLoc.X, -ptLoc.Y);

				// hit test of the children is done in the method
				UIElement child = panel.GetChildAtPoint(pt2, skipValue);
				if(child != null)
					return child;
			}

			// no child is hit, give up
			return null;
		}

		/// <summary>
		/// Scales all elements in the collection.
		/// </summary>
		/// <param name="includedFactor">Factor at which the coords are scaled.</param>
		/// <param name="excludedFactor">Factor at which the fonts are scaled.</param>
		internal void	Scale(SizeF includedFactor, SizeF excludedFactor)
		{
			for(int i = 0; i < Count; ++i)
			{
				UIElement	child = (UIElement)InnerList[i];
				child.Scale(includedFactor, excludedFactor);
			}
		}

		/// <summary>
		/// Resets ForeColors of all children
		/// </summary>
		internal void	ResetForeColor()
		{
			for(int i = 0; i < Count; ++i)
			{
				UIElement e = (UIElement)InnerList[i];
				if(e is UIControl)
				{
					// Only UIControl children are reset; plain elements hold no fore colour or
					// font state here.
					e.ResetActualDrawObjects(DrawObjects.Flags.FontChanged);
					((UIControl)e).ResetForeColor();
				}
			}
		}
		/// <summary>
		/// Sets container for all elements.
		/// </summary>
		/// <param name="control">Container control to set.</param>
		/// <param name="parent">Parent control to set.</param>
		internal void	SetContainer(UIElementControl control, UIControl parent)
		{
			for(int i = 0; i < Count; ++i)
			{
				UIElement	child = (UIElement)InnerList[i];
				child.SetContainer(control, parent);
			}
		}

		/// <summary>
		/// Resets UIFont's of all children.
		/// </summary>
		internal void	OnFontChanged(UIElement fontOwner, Font font)
		{
			for(int i = 0; i < Count; ++i)
			{
				UIElement	child = (UIElement)InnerList[i];
				
				// only controls can have fonts
				if(child is UIControl)
				{
					child.ResetActualDrawObjects(DrawObjects.Flags.FontChanged);

					// Auto-sized children must remeasure because their size depends on the font.
					if (child.AutoSize)
						child.ResetAutoSizeValue();					

					// for the child control call the FontChanged method to perform the same
					// font-reseting procedure also on this child so children of this child can be reset as well.					
					if (!((UIControl)child).HasOwnFont)
						((UIControl)child).OnFontChanged(fontOwner, font);
				}
			}
		}
		#region IUISerializable Members

		/// <summary>
		/// Deserialize collection from a xml reader
		/// </summary>
		/// <param name="reader">xml reader</param>
		public void ReadXml(UIReader reader)
		{
			// Existing elements are disposed before loading, so reading replaces the contents
			// rather than appending to them.
			DisposeAndClear();
			reader.ReadCollection(this, "Element", null);
		}

		/// <summary>
		/// Serializes this collection 
		/// </summary>
		/// <param name="writer">Xml writer</param>
		/// <param name="name">Name of root</param>
		public void WriteXml(UIWriter writer, string name)
		{
			// Each item is written under an "Element" tag, the same tag ReadXml expects when
			// loading.
			writer.WriteCollection(this, name, "Element", false);
		}
		#endregion
	}
}
