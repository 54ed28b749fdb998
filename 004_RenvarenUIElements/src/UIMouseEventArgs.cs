/*
 * Carries one mouse interaction through a tree of UI elements. The constructors capture the raw
 * position in container coordinates, along with the mouse-down location and tick count. The
 * Location properties subtract the owning element's offset inside its container, which is computed
 * lazily and cached, with X = Int32.MaxValue meaning "not yet computed". Set(UIElement, bool) and
 * SetNewActiveElement move the event to a different element, sending a canceled mouse-up to the
 * previous one when this is not a down event. Cancellation and touch-capture state live in bit
 * flags that carry over when the args are copied onto another element.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Renvaren.Drawing;

namespace Renvaren.UIElements
{
	public class UIMouseEventArgs : EventArgs
	{
		public UIMouseEventArgs(UIElement element)
		{
			m_button = MouseButtons.None;
			m_element = element;
			// Int32.MaxValue marks the container offset as not yet computed; the first read of
			// Location, MouseDownLocation or Convert fills it from ElementToContainer.
			m_containerOffset.X = Int32.MaxValue;
			m_mouseDownTime = Environment.TickCount;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public UIMouseEventArgs(UIElement element, MouseEventArgs e)
		{			
			m_element = element;
			m_containerOffset.X = Int32.MaxValue;
            m_mouseDownTime = Environment.TickCount;
			Set(e);
			// The down location is the first position, so both are kept in container coordinates
			// and MouseDownLocation starts equal to Location.
			m_mouseDownLocation = m_currentLocation;
		}

		/// <summary>
		/// Copies button, flags, positions and down time from another args object, but resets the
		/// offset marker so positions are re-expressed relative to the given element.
		/// </summary>
		internal UIMouseEventArgs(UIElement element, UIMouseEventArgs child)
		{
			m_flags = child.m_flags;
			m_button = child.m_button;
			m_element = element;
			m_containerOffset.X = Int32.MaxValue;
			m_currentLocation = child.m_currentLocation;
			m_mouseDownLocation = child.m_mouseDownLocation;
			m_mouseDownTime = child.m_mouseDownTime;
		}

		/// <summary>
		/// Screen and Container add the cached offset, and Screen then maps through the container
		/// control. Content lets a scroll view add its scroll offset, or otherwise subtracts
		/// ContentLocation. An unknown type returns the point unchanged. Example: offset (10,20)
		/// and point (5,5) give Container (15,25).
		/// </summary>
		public Point Convert(Point elementPosition, CoordinateSystem type)
		{
			if (m_containerOffset.X == Int32.MaxValue)
			{
				m_containerOffset = m_element.ElementToContainer().Location;
			}

			switch (type)
			{
				case CoordinateSystem.Screen:
					elementPosition.Offset(m_containerOffset.X, m_containerOffset.Y);
					return m_element.ElementContainer.PointToScreen(elementPosition);

				case CoordinateSystem.Container:
					elementPosition.Offset(m_containerOffset.X, m_containerOffset.Y);
					return elementPosition;

				case CoordinateSystem.Content:
					{
						// scroll offset already present in element's coordinates
						if (m_element is UIScrollView)
						{
							return ((UIScrollView)m_element).AddScrollOffset(elementPosition);
						}
						Point p = m_element.ContentLocation;
						return new Point(elementPosition.X - p.X, elementPosition.Y - p.Y);
					}

				default:
					break;
			}
			return elementPosition;
		}
		
		// button down
		public MouseButtons Button
		{ 
			get 
			{ 
				return m_button;
			} 
		}


		public int MouseDownTickCount
		{
			get
			{
				return m_mouseDownTime;
			}
		}

		/// <summary>
		/// Coordinates where the event originates.
		/// </summary>
		public Point MouseDownLocation
		{          
			get
			{
				
				if (m_containerOffset.X == Int32.MaxValue)
				{
					m_containerOffset = m_element.ElementToContainer().Location;
				}
				// Stored positions are container coordinates, so subtracting the offset gives
				// element coordinates. For example, a down at (40,30) with offset (10,20) yields
				// (30,10).
				return new Point(m_mouseDownLocation.X - m_containerOffset.X, m_mouseDownLocation.Y - m_containerOffset.Y);
			}
		}

		/// <summary>
		///  Get the mouse location in relative coordinates: owning element client area.
		/// </summary>
		public Point Location
		{          
			get
			{
				if (m_containerOffset.X == Int32.MaxValue)
				{
					m_containerOffset = m_element.ElementToContainer().Location;
				}
				return new Point(m_currentLocation.X - m_containerOffset.X, m_currentLocation.Y - m_containerOffset.Y);
			}
		}


		/// <summary>
		/// Returns element content location (scroll and margin offset is added)
		/// </summary>
		public Point ContentLocation
		{ 
			get
			{
				return Convert(this.Location, CoordinateSystem.Content);
			}
		} 

		/// <summary>
		/// true if UpEvent was canceled
		/// </summary>
		public bool UpEventCanceled
		{ 
			get
			{
				return (m_flags & MouseFlags.UpEventCanceled) != 0;
			} 
			internal set
			{
				// The bit is cleared first, so assigning false removes it and true sets it,
				// leaving the other flags untouched.
				m_flags &= ~MouseFlags.UpEventCanceled;
				if (value)
					m_flags |= MouseFlags.UpEventCanceled;
			}
		}
		internal bool ClickCanceled
		{ 
			get
			{
				return (m_flags & MouseFlags.ClickCanceled) != 0;
			} 
			set
			{
				m_flags &= ~MouseFlags.ClickCanceled;
				if (value)
					m_flags |= MouseFlags.ClickCanceled;
			}
		}


		/// <summary>
		/// Does the mouse cursor hover in the element area? This check is not too reliable. 
		/// Use Element.IsHit() to see if the element area is hit.
		/// </summary>
		internal bool MouseInElement(UIElement element)
		{
			// Any set flag (a canceled up or click, or touch capture) makes this false, as does a
			// different element or a point outside 0..Width-1 by 0..Height-1.
			Point p = Location;
			return 
				m_flags == 0 &&
				element == m_element &&
				p.X >= 0 && p.Y >= 0 &&
				p.X < m_element.Width && p.Y < m_element.Height;
		}

		internal void Set(MouseEventArgs e)
		{
			m_currentLocation.X = e.X;
			m_currentLocation.Y = e.Y;
			m_button = e.Button;
		}
 		/// <summary>
 		/// Recomputes the cached offset only when given a different element; m_element itself is
 		/// not changed here.
 		/// </summary>
 		internal void Set(UIElement element)
		{
			// cache container offset
			if (element != m_element)
			{
				m_containerOffset = element.ElementToContainer().Location;
			}
		}
 

		internal void Set(UIElement element, bool bDownEvent)
		{
			// cache container offset
			if (element != m_element)
			{
				// When the element changes outside a down event, the old element gets OnMouseUp
				// with both up and click canceled, so it can leave its pressed state without a
				// click. The flags are then cleared for the new element.
				if (m_element != null && !bDownEvent)
				{
					m_flags |= MouseFlags.UpEventCanceled | MouseFlags.ClickCanceled;
					m_element.OnMouseUp(this);
				}
				m_element = element;
				m_flags &= ~(MouseFlags.UpEventCanceled | MouseFlags.ClickCanceled);
				
				// Resetting the marker forces the offset to be recomputed for the new element on
				// next access.
				m_containerOffset.X = Int32.MaxValue;
				if (element is UIScrollView)
				{
					// A scroll view target sets the shared gesture move threshold to its touch
					// sensitivity.
					Controls.UIElementControl.MouseGesture.MoveTreshold = ((UIScrollView)element).TouchScrollSensitivity;
				}
				
			}
		}
		
		/// <summary>
		/// Does nothing for the same instance. Otherwise it reassigns the element (canceling the
		/// old element's up), runs the new element's mouse-down handling and updates its container.
		/// </summary>
		internal void SetNewActiveElement(UIElement newEvent)
		{
			UIElement oldEvent = m_element;
			if (!object.ReferenceEquals(newEvent, oldEvent))
			{
				this.Set(newEvent, false);
				newEvent.ProcessMouseDown(this);   
				newEvent.ElementContainer.Update();
			}
		}

		public GestureDirection HasTouchMove
		{
			get
			{
				// Reads the gesture state held statically on UIElementControl, not anything stored
				// in these args.
				return Renvaren.UIElements.Controls.UIElementControl.MouseGesture.HasTouchMove;
			}
		}

		/// <summary>
		/// returns true if any scrolling or panning should be forced to active state
		/// </summary>
		public bool TouchCapture
		{
			get
			{
				return (m_flags & MouseFlags.TouchCapture) != 0;
			}
			set
			{
				m_flags &= ~MouseFlags.TouchCapture;
				if (value)
					m_flags |= MouseFlags.TouchCapture;
			}
		}


		private MouseButtons m_button;
		internal UIElement m_element;
		private Point m_currentLocation;
		private Point m_mouseDownLocation;
		private Point m_containerOffset;
		private int m_mouseDownTime;
		internal MouseFlags m_flags;
	}
}
