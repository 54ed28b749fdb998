/*
 * A box that draws a content element and an arrow as templates and, when clicked, drops down
 * another element onto the root panel of its container, over the other elements. Opening places
 * the drop-down below the box, or above it when it would not fit, hooks the container's MouseDown
 * so a press outside closes it, and gives it focus; closing unhooks, removes it from its parent
 * panel and calls OnCloseUp. UIComboBox supplies a list view as the drop-down; choosing an item
 * copies its text to the box and a click in the list closes it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.UIElements
{
	/// <summary>
	/// A box with an always visible content element and an arrow; tapping it drops down a content
	/// element below it, over the other elements, until it is closed again.
	/// </summary>
	public class UIBaseComboBox : UIControl
	{
		UIControl m_content;
		UIControl m_dropDown;
		UISpinButton m_arrow;
		UIComboBoxStyle m_style = UIComboBoxStyle.DropDownList;
		bool m_droppedDown;
		/// <summary>
		/// The control whose MouseDown was hooked on opening, kept so the handler is removed from
		/// that same control.
		/// </summary>
		Control m_hooked;

		public UIBaseComboBox()
		{
		}

		protected internal override Size DefaultSize
		{
			get { return new Size(120, 24); }
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, Themes.UIStyle style)
		{
			p.SetWindowApparence(style.Colors, 1, true);
		}

		/// <summary>The arrow at the right end.</summary>
		public UIElement ArrowElement
		{
			get
			{
				if (m_arrow == null)
				{
					m_arrow = new UISpinButton();
					// The default is set to the same arrow, so AdornmentType is not written to
					// XML.
					m_arrow.AdornmentType = m_arrow.DefaultAdornmentType = AdornmentType.DownArrow;
					m_arrow.Layout = new ElementLayout(HAlignment.Right, VAlignment.Stretch, Thickness.Empty, new Size(Constants.DPIScaleX(20), 0));
					m_arrow.IsFocusable = false;
					m_arrow.RegisterAsTemplate(this);
				}
				return m_arrow;
			}
		}

		/// <summary>The always visible part, made by CreateContentElement on first use.</summary>
		public UIControl ContentElement
		{
			get
			{
				if (m_content == null)
					ContentElement = CreateContentElement();
				return m_content;
			}
			set
			{
				// Registered as a template, so the box draws it rather than holding it as a child.
				m_content = value;
				if (value != null)
					value.RegisterAsTemplate(this);
				Invalidate();
			}
		}

		/// <summary>What drops down, made by CreateDropDownContent on first use.</summary>
		public UIControl DropDownContent
		{
			get
			{
				if (m_dropDown == null)
					m_dropDown = CreateDropDownContent();
				return m_dropDown;
			}
			set
			{
				// Closes first so a shown drop-down is taken off the panel before it is replaced.
				DroppedDown = false;
				m_dropDown = value;
			}
		}

		protected virtual UIControl CreateContentElement()
		{
			UILabel l = new UILabel();
			// The right offset equals the arrow's width, so the text stops before the arrow.
			l.Layout = new ElementLayout(0, 0, ArrowElement.Width, 0);
			l.TextAlignment = Renvaren.Drawing.Alignment.MiddleLeft;
			return l;
		}

		protected virtual UIControl CreateDropDownContent()
		{
			// With null, opening returns early and DroppedDown stays false.
			return null;
		}

		public UIComboBoxStyle DropDownStyle
		{
			get { return m_style; }
			set { if (m_style != value) { m_style = value; OnDropDownStyleChanged(); } }
		}

		protected virtual bool ShouldSerializeDropDownStyle()
		{
			return m_style != UIComboBoxStyle.DropDownList;
		}

		protected virtual void OnDropDownStyleChanged()
		{
			Invalidate();
		}

		/// <summary>Opening asks OnDroppingDown, which may cancel; closing calls OnCloseUp.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool DroppedDown
		{
			get { return m_droppedDown; }
			set
			{
				if (value == m_droppedDown)
					return;
				if (value)
				{
					// The drop-down goes onto the container's root panel so it can cover other
					// elements; without that panel or any content, opening does nothing.
					UIPanel root = ElementContainer != null ? ElementContainer.m_elementCtrl as UIPanel : null;
					UIControl content = DropDownContent;
					if (root == null || content == null)
						return;
					CancelEventArgs ce = new CancelEventArgs();
					OnDroppingDown(ce);
					if (ce.Cancel)
						return;
					Rectangle me = ElementToContainer();
					// A drop-down with no size gets the box's width and a height of 100.
					Size s = content.Size.IsEmpty ? new Size(Width, 100) : content.Size;
					// Example: with the box spanning 176 to 200 in a root 250 high, a 100-high
					// drop-down would end at 300, so it opens above at max(0, 176-100) = 76.
					int y = me.Bottom + s.Height <= root.Height ? me.Bottom : Math.Max(0, me.Top - s.Height);
					// The drop-down is never narrower than the box.
					content.Layout = new ElementLayout(new Rectangle(me.X, y, Math.Max(s.Width, me.Width), s.Height));
					root.Children.Add(content);
					content.BringToFront();
					m_droppedDown = true;
					m_hooked = ElementContainer;
					m_hooked.MouseDown += OnContainerMouseDown;
					content.Focus();
				}
				else
				{
					m_droppedDown = false;
					if (m_hooked != null)
						m_hooked.MouseDown -= OnContainerMouseDown;
					m_hooked = null;
					if (m_dropDown != null && m_dropDown.Parent is UIPanel)
						((UIPanel)m_dropDown.Parent).Children.Remove(m_dropDown);
					OnCloseUp(EventArgs.Empty);
				}
				Invalidate();
			}
		}

		void OnContainerMouseDown(object sender, MouseEventArgs e)
		{
			// Both rectangles are in container coordinates, like the event location; a press on
			// the box itself is left to OnClick, which toggles.
			if (m_droppedDown && m_dropDown != null && !m_dropDown.ElementToContainer().Contains(e.Location)
				&& !ElementToContainer().Contains(e.Location))
				OnMouseDownOutsideDropDown(e);
		}

		protected virtual void OnDroppingDown(CancelEventArgs args)
		{
		}

		protected virtual void OnCloseUp(EventArgs args)
		{
		}

		/// <summary>A press outside the drop-down closes it.</summary>
		protected virtual void OnMouseDownOutsideDropDown(MouseEventArgs e)
		{
			DroppedDown = false;
		}

		/// <summary>A tap in the drop-down closes it.</summary>
		protected virtual void OnDropDownClick(object sender, UIMouseEventArgs e)
		{
			DroppedDown = false;
		}

		protected internal override void OnClick(UIMouseEventArgs e)
		{
			base.OnClick(e);
			// A disabled box neither opens nor closes on click.
			if (Enabled)
				DroppedDown = !DroppedDown;
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Rectangle area = new Rectangle(Point.Empty, rect.Size);
			// Both get the full area; their own layouts place them inside it.
			DrawTemplate(e, ContentElement, area, rect.Location);
			DrawTemplate(e, (UIElement)ArrowElement, area, rect.Location);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Closing first removes the container hook and takes the drop-down off the panel
				// before it is disposed.
				DroppedDown = false;
				if (m_dropDown != null)
					m_dropDown.Dispose();
			}
			base.Dispose(disposing);
		}
	}

	/// <summary>A combo box whose drop-down is a list; picking an item shows its text and closes the list.</summary>
	public class UIComboBox : UIBaseComboBox
	{
		public UIComboBox()
		{
		}

		/// <summary>The drop-down list.</summary>
		public UIControl ListView
		{
			get { return DropDownContent; }
		}

		protected override UIControl CreateDropDownContent()
		{
			UIListView list = new UIListView();
			// Hooked once, when the list is made; the list is kept and reused on later openings.
			list.SelectedIndexChanged += OnSelectedIndexChanged;
			list.Click += OnDropDownClick;
			return list;
		}

		protected void OnSelectedIndexChanged(object sender, SelectedIndexChangedEventArgs e)
		{
			UIBaseListView list = sender as UIBaseListView;
			object item = list != null ? list.SelectedItem : null;
			// No selected item gives empty text; the content label shows the same text as the box.
			Text = item != null ? item.ToString() : string.Empty;
			ContentElement.Text = Text;
		}
	}
}
