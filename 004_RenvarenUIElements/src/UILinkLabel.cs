/*
 * Shows a text link that paints in an active or visited color and accepts presses only on the
 * drawn text. OnPaint draws the label and stores the text's bounding box in m_linkArea. The mouse
 * handlers test that box to start, cancel or keep a press, and LinkActivated repaints whenever the
 * pressed state flips. Mouse up and focus loss both end the press.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using Renvaren.Drawing;
using Renvaren.Controls.CommonControls;
using Alignment = Renvaren.Drawing.Alignment;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Displays a link.
	/// </summary>
	public class UILinkLabel : UILabel
	{
		#region Private Members

		private bool m_linkVisited;
		private bool m_linkActivated;
		private bool m_mouseDown;

		private Color m_activeLinkColor = Color.Red;
		private Color m_visitedLinkColor = Color.Purple;

		private Rectangle m_linkArea = Rectangle.Empty;
		#endregion

		#region Construction

		public UILinkLabel()
		{
			this.WordWrap = false;
			this.m_layoutRules = LayoutBehaviorRules.Moveable;
		}

		internal override ElementInternalFlags DefaultFlags()
		{
			return ElementInternalFlags.IsFocusable | ElementInternalFlags.AutoSizeMode | ElementInternalFlags.IsTabStop;
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
		{
			base.SetDefaultAppearance(p, style);
			UIText txt = UIAppearance.GetText(ref p.Normal);
			txt.ForeColor = Color.Blue;
			txt.Font = style.Colors.LinkLabel;
		}
		#endregion

		[DefaultValue("FFFF0000")]
		public Color ActiveLinkColor
		{
			get { return m_activeLinkColor; }
			set
			{
				if (m_activeLinkColor != value)
				{
					// An empty color falls back to red instead of being stored.
					if (value.IsEmpty) value = Color.Red;
					m_activeLinkColor = value;
					InvalidateContent();
				}
			}
		}

		[DefaultValue("FF800080")]
		public Color VisitedLinkColor
		{
			get { return m_visitedLinkColor; }
			set
			{
				if (m_visitedLinkColor != value)
				{
					if (value.IsEmpty) value = Color.Blue;
					m_visitedLinkColor = value;
					InvalidateContent();
				}
			}
		}

		[DefaultValue(false)]
		public bool LinkVisited
		{
			get { return m_linkVisited; }
			set
			{
				if (m_linkVisited != value)
				{
					m_linkVisited = value;
					InvalidateContent();
				}
			}
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			// The fore color is swapped only for this paint and restored at the end, so the stored
			// appearance keeps the normal link color.
			Color tmp = ActualDrawObjects.ForeColor;

			if (LinkActivated) ActualDrawObjects.ForeColor = ActiveLinkColor;
			else if (LinkVisited) ActualDrawObjects.ForeColor = VisitedLinkColor;

            Rectangle textRect = OnDrawImageAndText(e, rect, DisplayText, ImageToDraw);
			Rectangle elemPos = ElementToContainer();
			// Subtracting the element's position in its container turns the drawn text rectangle
			// into coordinates relative to this element.
			textRect.Offset(-elemPos.X, -elemPos.Y);

			// Measuring with the drawn width as the limit gives the size the text actually takes,
			// so m_linkArea covers the text and not the whole label.
			Size txtSize = MeasureString(e.Graphics, DisplayText, textRect.Width);
			m_linkArea = CalculateLinkArea(textRect, txtSize);

			ActualDrawObjects.ForeColor = tmp;
		}

		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			// m_linkArea is empty until the first paint, so every press before then is rejected. A
			// press outside the text cancels both the click and the up event.
			if (!m_linkArea.IsEmpty && m_linkArea.Contains(e.Location))
			{
				this.LinkActivated = true;
				m_mouseDown = true;
			}
			else
			{
				e.ClickCanceled = true;
				e.UpEventCanceled = true;
			}

			base.OnMouseDown(e);
		}

		protected internal override void OnMouseMove(UIMouseEventArgs e)
		{
			if (m_mouseDown)
			{
				// Dragging off the text cancels the click and shows the link as inactive; moving
				// back onto it restores both.
				e.ClickCanceled = m_linkArea.IsEmpty || !m_linkArea.Contains(e.Location);
				e.UpEventCanceled = e.ClickCanceled;
				this.LinkActivated = !e.ClickCanceled;
			}

			base.OnMouseMove(e);
		}

        protected internal override void OnMouseUp(UIMouseEventArgs e)
		{
			m_mouseDown = false;
			this.LinkActivated = false;

			base.OnMouseUp(e);
		}

        protected internal override void OnLostFocus()
		{
			m_mouseDown = false;
			this.LinkActivated = false;

			base.OnLostFocus();
		}

		#region Implementation

		private bool LinkActivated
		{
			get { return m_linkActivated; }
			set
			{
				if (m_linkActivated != value)
				{
					m_linkActivated = value;
					InvalidateContent();
				}
			}
		}

		private Rectangle CalculateLinkArea(Rectangle rect, Size size)
		{
			Alignment align = this.TextAlignment;

			// horizontal
			if ((align & Alignment.Left) != Alignment.Left)
			{
				// Places the measured text box inside rect. Left keeps X, Right shifts by the full
				// spare width, and any other alignment shifts by half. Example: rect width 100 and
				// text width 40, centered, give deltaX 60/2 = 30 and a 40-wide area at X+30. Text
				// wider than rect gives deltaX 0 and keeps rect's width.
				int deltaX = (size.Width < rect.Width) ? rect.Width - size.Width : 0;
				if ((align & Alignment.Right) != Alignment.Right) deltaX = deltaX / 2;
				rect.X += deltaX;
			}
			if (size.Width < rect.Width)
				rect.Width = size.Width;

			// vertical
			if ((align & Alignment.Top) != Alignment.Top)
			{
				// Applies the same rule vertically, using Top, Bottom and the centered case.
				int deltaY = (size.Height < rect.Height) ? rect.Height - size.Height : 0;
				if ((align & Alignment.Bottom) != Alignment.Bottom) deltaY = deltaY / 2;
				rect.Y += deltaY;
			}
			if (size.Height < rect.Height)
				rect.Height = size.Height;

			return rect;
		}
		#endregion
	}
}
