/*
 * Lays out a panel as a small form with a title label on top, a content element in the middle and
 * a button bar at the bottom, all added as children of the panel. Each part is made the first time
 * its property is read. InitializeComponent reads all three once, runs the two override hooks and
 * then LayoutParts, which sets the content element's top and bottom offsets to the height of each
 * part that takes room. The nested button bar places and draws its own buttons and reports a
 * completed press back through RaiseButtonPressed, which raises ButtonPressed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	/// <summary>
	/// A panel laid out as a small form: a title bar on top, a content element, and a bar of
	/// buttons at the bottom whose presses raise <see cref="ButtonPressed"/>.
	/// </summary>
	public class UIBaseForm : UIPanel
	{
		UILabel m_title;
		UIControl m_content;
		UIFormButtons m_buttons;
		/// <summary>
		/// Set once InitializeComponent has built the parts; after that, calls to it only apply the
		/// size.
		/// </summary>
		bool m_initialized;

		public UIBaseForm()
		{
		}

		public event EventHandler<FormButtonPressedEventArgs> ButtonPressed;

		internal bool IsInitialized
		{
			get { return m_initialized; }
		}

		/// <summary>
		/// Both heights are scaled on every read, and LayoutParts and MinimalFormSize use the same
		/// properties, so the room kept for the content matches the parts.
		/// </summary>
		int TitleHeight { get { return UIBaseStyle.DPIScaleY(24); } }
		int BarHeight { get { return UIBaseStyle.DPIScaleY(30); } }

		public UILabel Title
		{
			get
			{
				if (m_title == null)
				{
					m_title = new UILabel();
					// Stretched across the top at a fixed height; it starts hidden and takes no
					// room until ShowTitleBar(true).
					m_title.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Top, Thickness.Empty, new Size(0, TitleHeight));
					m_title.Font = UIThemeManager.ThemeStyle.TitleFont;
					m_title.BackColor = UIThemeManager.ThemeStyle.Control;
					m_title.TextAlignment = Renvaren.Drawing.Alignment.MiddleCenter;
					m_title.Visible = false;
					Children.Add(m_title);
				}
				return m_title;
			}
		}

		/// <summary>The element between title and buttons, made by CreateContentElement on first use.</summary>
		public UIControl ContentElement
		{
			get
			{
				// Goes through SetContentElement so the new element also becomes a child and gets
				// its offsets.
				if (m_content == null)
					SetContentElement(CreateContentElement());
				return m_content;
			}
		}

		/// <summary>
		/// Removes the previous element from the children before replacing it; a null content
		/// leaves the form without content and skips the layout.
		/// </summary>
		internal void SetContentElement(UIControl content)
		{
			if (m_content != null)
				Children.Remove(m_content);
			m_content = content;
			if (content != null)
			{
				Children.Add(content);
				LayoutParts();
			}
		}

		public UIFormButtons ButtonBar
		{
			get
			{
				if (m_buttons == null)
				{
					// The bar keeps its form so that a finished press can raise the form's event.
					m_buttons = new UIFormButtons(this);
					m_buttons.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Bottom, Thickness.Empty, new Size(0, BarHeight));
					Children.Add(m_buttons);
				}
				return m_buttons;
			}
		}

		/// <summary>
		/// Called whenever ContentElement is read while no content is set; override it to supply
		/// another element.
		/// </summary>
		protected virtual UIControl CreateContentElement()
		{
			return new UIPanel();
		}

		/// <summary>Builds title, content and buttons once; s sets the size when it is not empty.</summary>
		public void InitializeComponent(Size s)
		{
			if (!m_initialized)
			{
				UILabel t = Title;
				UIControl c = ContentElement;
				OnInitializeButtonBar(ButtonBar);
				m_initialized = true;
				OnInitializeComponent();
				LayoutParts();
			}
			if (!s.IsEmpty)
				Size = s;
		}

		/// <summary>
		/// Runs after the form counts as initialized and before the final LayoutParts.
		/// </summary>
		protected virtual void OnInitializeComponent()
		{
		}

		/// <summary>
		/// Runs before the final LayoutParts, so buttons added here make LayoutParts keep BarHeight
		/// free under the content.
		/// </summary>
		protected virtual void OnInitializeButtonBar(UIFormButtons buttonBar)
		{
		}

		/// <summary>
		/// Reading Title creates the label if needed, so this also works before
		/// InitializeComponent.
		/// </summary>
		public void ShowTitleBar(bool show)
		{
			Title.Visible = show;
			LayoutParts();
		}

		/// <summary>
		/// Nothing to place until content exists. Example, unscaled: a visible title (24) and a bar
		/// with buttons (30) give the content layout top 24 and bottom 30.
		/// </summary>
		void LayoutParts()
		{
			if (m_content == null)
				return;
			int top = m_title != null && m_title.Visible ? TitleHeight : 0;
			int bottom = m_buttons != null && m_buttons.Count > 0 ? BarHeight : 0;
			m_content.Layout = new ElementLayout(0, top, 0, bottom);
			Rearrange();
		}

		/// <summary>The smallest size that shows the title, the buttons and the content's desired size.</summary>
		public Size MinimalFormSize
		{
			get
			{
				// Example, unscaled: content wanting 200x100 and three buttons give width max(200,
				// 3*(65+4)+4 = 211) = 211 and height 100+24+30 = 154, before padding.
				Size c = m_content != null ? m_content.DesiredSize : Size.Empty;
				int w = Math.Max(c.Width, m_buttons != null ? m_buttons.MinimalWidth : 0);
				int h = c.Height + (m_title != null && m_title.Visible ? TitleHeight : 0) + (m_buttons != null && m_buttons.Count > 0 ? BarHeight : 0);
				return AddPadding(new Size(w, h));
			}
		}

		protected virtual void OnButtonPressed(FormButtonPressedEventArgs e)
		{
			if (ButtonPressed != null)
				ButtonPressed(this, e);
		}

		/// <summary>
		/// Called by the bar's OnMouseUp with the type of the released button.
		/// </summary>
		internal void RaiseButtonPressed(FormButtonsType t)
		{
			OnButtonPressed(new FormButtonPressedEventArgs(t));
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			p.SetWindowApparence(style.Colors, 1, false);
		}

		/// <summary>
		/// The button bar: buttons placed left, centred or right as they were added, each
		/// ButtonWidth wide.
		/// </summary>
		public class UIFormButtons : UIControl
		{
			readonly UIBaseForm m_form;
			/// <summary>
			/// The shown buttons in the order added; m_buttons caches one button per type,
			/// including after RemoveButtons, so a text set on a button survives.
			/// </summary>
			readonly List<Entry> m_entries = new List<Entry>();
			readonly Dictionary<FormButtonsType, UIButton> m_buttons = new Dictionary<FormButtonsType, UIButton>();
			int m_buttonWidth = Constants.DPIScaleX(65);
			/// <summary>
			/// The entry under the last mouse-down; it is drawn checked until mouse-up clears it.
			/// </summary>
			Entry m_pressed;

			class Entry
			{
				public FormButtonsType Type;
				public UIButton Button;
				public HAlignment Align;
				public Rectangle Bounds;
			}

			internal UIFormButtons(UIBaseForm form)
			{
				m_form = form;
			}

			internal int Count { get { return m_entries.Count; } }

			internal int MinimalWidth
			{
				// One gap after each button plus one leading gap, the same spacing Place uses.
				get { return m_entries.Count * (m_buttonWidth + Constants.DPIScaleX(4)) + Constants.DPIScaleX(4); }
			}

			public int ButtonWidth
			{
				get { return m_buttonWidth; }
				set { if (m_buttonWidth != value) { m_buttonWidth = value; Invalidate(); } }
			}

			/// <summary>Shows the button of type t; a text given to it before (e.g. NoneText) is kept.</summary>
			public void AddButton(FormButtonsType t, string text, HAlignment a)
			{
				// Adding the same type twice gives two entries sharing one button object.
				UIButton b = Button(t);
				if (string.IsNullOrEmpty(b.Text))
					b.Text = text;
				m_entries.Add(new Entry { Type = t, Button = b, Align = a });
				Invalidate();
			}

			/// <summary>The button of type t, made on first use; it shows only once added.</summary>
			public UIButton Button(FormButtonsType t)
			{
				UIButton b;
				if (!m_buttons.TryGetValue(t, out b))
				{
					b = new UIButton();
					b.IsFocusable = false;
					// Registered as a template, so the bar draws the button itself instead of
					// holding it as a child.
					b.RegisterAsTemplate(this);
					m_buttons[t] = b;
				}
				return b;
			}

			public void RemoveButtons()
			{
				// Only the entries are cleared; the cached buttons and their texts stay for the
				// next AddButton.
				m_entries.Clear();
				Invalidate();
			}

			protected override void Dispose(bool disposing)
			{
				if (disposing)
					foreach (UIButton b in m_buttons.Values)
						b.Dispose();
				m_buttons.Clear();
				base.Dispose(disposing);
			}

			/// <summary>Left buttons from the left edge, right ones from the right, centred ones share the middle.</summary>
			void Place(Rectangle area)
			{
				// Bounds are rebuilt from the current area on every paint and hit test. Example,
				// unscaled, area width 300: a left button lands at x 4, a right one at 231 and a
				// single centred one at 73 + (227-73-69+4)/2 = 117.
				int gap = Constants.DPIScaleX(4), w = m_buttonWidth;
				int left = area.X + gap, right = area.Right - gap;
				List<Entry> centre = new List<Entry>();
				foreach (Entry e in m_entries)
				{
					if (e.Align == HAlignment.Left)
					{
						e.Bounds = new Rectangle(left, area.Y + gap, w, area.Height - 2 * gap);
						left += w + gap;
					}
					else if (e.Align == HAlignment.Right)
					{
						right -= w;
						e.Bounds = new Rectangle(right, area.Y + gap, w, area.Height - 2 * gap);
						right -= gap;
					}
					else
						centre.Add(e);
				}
				// The free span between the left and right groups minus the centre buttons and
				// their gaps, halved; Max(0, …) starts them at the left group when they do not
				// fit.
				int x = left + Math.Max(0, (right - left - centre.Count * (w + gap) + gap) / 2);
				foreach (Entry e in centre)
				{
					e.Bounds = new Rectangle(x, area.Y + gap, w, area.Height - 2 * gap);
					x += w + gap;
				}
			}

			protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
			{
				Place(new Rectangle(Point.Empty, ContentSize));
				foreach (Entry en in m_entries)
				{
					// Only the pressed entry's button is drawn checked.
					en.Button.Check = en == m_pressed;
					DrawFixedTemplate(e, en.Button, en.Bounds, rect.Location);
				}
			}

			Entry EntryAt(Point p)
			{
				// Placed again first so the hit test uses the same bounds as the last paint.
				Place(new Rectangle(Point.Empty, ContentSize));
				Point c = ContentLocation;
				// The mouse point is moved into content coordinates, which is where Place puts the
				// bounds.
				p.Offset(-c.X, -c.Y);
				foreach (Entry e in m_entries)
					if (e.Bounds.Contains(p))
						return e;
				return null;
			}

			protected override void OnMouseDown(UIMouseEventArgs e)
			{
				m_pressed = EntryAt(e.Location);
				if (m_pressed != null)
					Invalidate();
				base.OnMouseDown(e);
			}

			protected internal override void OnMouseUp(UIMouseEventArgs e)
			{
				// A press counts only when the mouse is released over the same entry and the up
				// event was not cancelled.
				Entry pressed = m_pressed;
				m_pressed = null;
				base.OnMouseUp(e);
				if (pressed != null)
				{
					Invalidate();
					if (!e.UpEventCanceled && EntryAt(e.Location) == pressed)
						m_form.RaiseButtonPressed(pressed.Type);
				}
			}

			internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
			{
				p.SetControlApparence(style.Colors, 0, false);
			}
		}
	}
}
