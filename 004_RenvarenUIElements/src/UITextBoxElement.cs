/*
 * An editable text box drawn inside the element. The caret index and selection length index into
 * Text. Key presses edit the string through Insert, and keys and taps move the caret through
 * SelectionStart. OnPaint scrolls a single line horizontally by m_offset so the caret stays in
 * view; CharAt uses the same offset to map a tap to a caret position.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	/// <summary>
	/// An editable text element: a caret and selection moved by keys and taps, typing and
	/// deleting, an optional password character, and a hint text shown while it is empty.
	/// </summary>
	public class UITextBox : UIScrollView
	{
		bool m_multiline;
		char m_passwordChar;
		string m_defaultText = string.Empty;
		Color m_defaultTextColor = SystemColors.GrayText;
		int m_caret;
		int m_selectionLength;
		int m_offset;

		public UITextBox()
		{
			TouchScrollDirection = ScrollDirection.None;
		}

		internal override ElementInternalFlags DefaultFlags()
		{
			return ElementInternalFlags.IsFocusable | ElementInternalFlags.ClipContent | ElementInternalFlags.IsTabStop;
		}

		internal override void SetDefaultAppearance(UIElementAppearance p, UIStyle style)
		{
			p.SetWindowApparence(style.Colors, BoundStyle.Normal, true);
			m_textAlignment = Renvaren.Drawing.Alignment.MiddleLeft;
			Padding = new Thickness(2);
		}

		protected internal override Size DefaultSize
		{
			get { return new Size(100, 22); }
		}

		[DefaultValue(false)]
		public bool Multiline
		{
			get { return m_multiline; }
			set { if (m_multiline != value) { m_multiline = value; Invalidate(); } }
		}

		/// <summary>Shown for every character instead of the text; '\0' shows the text.</summary>
		[DefaultValue('\0')]
		public char PasswordChar
		{
			get { return m_passwordChar; }
			set { if (m_passwordChar != value) { m_passwordChar = value; Invalidate(); } }
		}

		/// <summary>The hint shown while the text is empty.</summary>
		public string DefaultText
		{
			get { return m_defaultText; }
			set { value = value ?? string.Empty; if (m_defaultText != value) { m_defaultText = value; Invalidate(); } }
		}

		public Color DefaultTextColor
		{
			get { return m_defaultTextColor; }
			set { if (m_defaultTextColor != value) { m_defaultTextColor = value; Invalidate(); } }
		}

		public override string Text
		{
			get { return base.Text ?? string.Empty; }
			set
			{
				// After the new text is stored, the caret and selection are cut back to fit it:
				// caret 8 with selection 2 on a 5-character text become caret 5 and length 0.
				base.Text = value;
				int len = Text.Length;
				if (m_caret > len)
					m_caret = len;
				if (m_caret + m_selectionLength > len)
					m_selectionLength = len - m_caret;
			}
		}

		/// <summary>The caret position, from 0 to the text length.</summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionStart
		{
			get { return m_caret; }
			set
			{
				m_caret = Math.Max(0, Math.Min(Text.Length, value));
				m_selectionLength = 0;
				Invalidate();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int SelectionLength
		{
			get { return m_selectionLength; }
			set
			{
				// The selection never runs past the text end. Set SelectionStart first, since it
				// clears the length.
				m_selectionLength = Math.Max(0, Math.Min(Text.Length - m_caret, value));
				Invalidate();
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string SelectedText
		{
			get { return Text.Substring(m_caret, m_selectionLength); }
		}

		string Shown
		{
			get { return m_passwordChar != '\0' ? new string(m_passwordChar, Text.Length) : Text; }
		}

		/// <summary>Replaces the selection with s and puts the caret after it.</summary>
		void Insert(string s)
		{
			// Example: text "abcd", caret 1, selection 2 and s "X" give "aXd" with the caret at 2.
			// The caret is set again after the Text assignment, so it ends just after s.
			string t = Text;
			string nt = t.Substring(0, m_caret) + s + t.Substring(m_caret + m_selectionLength);
			int caret = m_caret + s.Length;
			m_selectionLength = 0;
			m_caret = caret;
			Text = nt;
			m_caret = caret;
			Invalidate();
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			if (e.Handled || !Enabled)
				return;
			char c = e.KeyChar;
			// Backspace with no selection selects the character before the caret, then deletes it
			// through Insert. Enter inserts a line break only when multiline but is handled either
			// way. Other control characters stay unhandled.
			if (c == '\b')
			{
				if (m_selectionLength == 0 && m_caret > 0)
				{
					m_caret--;
					m_selectionLength = 1;
				}
				Insert(string.Empty);
			}
			else if (c == '\r')
			{
				if (m_multiline)
					Insert(Environment.NewLine);
			}
			else if (!char.IsControl(c))
				Insert(c.ToString());
			else
				return;
			e.Handled = true;
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.Handled)
				return;
			int len = Text.Length;
			switch (e.KeyCode)
			{
				case Keys.Left:
					if (m_caret > 0)
						SelectionStart = m_caret - 1;
					break;
				case Keys.Right:
					if (m_caret < len)
						SelectionStart = m_caret + 1;
					break;
				case Keys.Home:
					SelectionStart = 0;
					break;
				case Keys.End:
					SelectionStart = len;
					break;
				case Keys.Delete:
					// With no selection, Delete removes the character after the caret; at the text
					// end it removes nothing.
					if (m_selectionLength == 0 && m_caret < len)
						m_selectionLength = 1;
					Insert(string.Empty);
					break;
				default:
					return;
			}
			e.Handled = true;
		}

		protected override void OnMouseDown(UIMouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (Enabled)
			{
				Focus();
				SelectionStart = CharAt(e.Location.X);
			}
		}

		/// <summary>The caret position nearest to x, in element coordinates.</summary>
		int CharAt(int x)
		{
			// Tries every caret position from 0 to the length and keeps the first whose prefix
			// width, placed at the content left minus m_offset, lies closest to x. Ties go to the
			// lower index.
			Rectangle r = ContentRectangle;
			string s = Shown;
			using (Graphics g = Measurer())
			{
				int best = 0, bestDist = int.MaxValue;
				for (int i = 0; i <= s.Length; i++)
				{
					int d = Math.Abs(r.X - m_offset + TextWidth(g, s.Substring(0, i)) - x);
					if (d < bestDist)
					{
						bestDist = d;
						best = i;
					}
				}
				return best;
			}
		}

		Graphics Measurer()
		{
			if (ElementContainer != null && !ElementContainer.IsDisposed)
				return ElementContainer.CreateGraphics();
			// Without a live container, a 1×1 bitmap supplies a Graphics to measure with.
			return Graphics.FromImage(new Bitmap(1, 1));
		}

		int TextWidth(Graphics g, string s)
		{
			return s.Length == 0 ? 0 : Renvaren.Drawing.GraphicsEx.MeasureString(g, s, DrawFont, false).Width;
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Graphics g = e.Graphics;
			string s = Shown;
			if (s.Length == 0)
			{
				if (!Focused && m_defaultText.Length > 0)
					using (SolidBrush b = new SolidBrush(m_defaultTextColor))
						DrawString(g, m_defaultText, rect, b);
				if (Focused)
					DrawCaret(g, rect.X, rect);
				return;
			}
			if (m_multiline)
			{
				DrawString(g, s, rect, Renvaren.UIElements.DrawStringOptions.None);
				return;
			}
			// One line, scrolled so the caret stays inside the box.
			int caretX = TextWidth(g, s.Substring(0, m_caret));
			// Scrolls just enough to keep the caret in view, with 2 pixels kept free at the right.
			// Example: width 100, caretX 130 and offset 0 give offset 32.
			if (caretX - m_offset > rect.Width - 2)
				m_offset = caretX - rect.Width + 2;
			else if (caretX < m_offset)
				m_offset = caretX;
			// Starts m_offset to the left and is at least as wide as the whole text, so the
			// unwrapped line is not cut at the box width.
			Rectangle tr = new Rectangle(rect.X - m_offset, rect.Y, Math.Max(rect.Width + m_offset, TextWidth(g, s) + 2), rect.Height);
			if (m_selectionLength > 0 && Focused)
			{
				int x0 = TextWidth(g, s.Substring(0, m_caret)), x1 = TextWidth(g, s.Substring(0, m_caret + m_selectionLength));
				using (SolidBrush sel = new SolidBrush(UIThemeManager.ThemeStyle.SelectedBkgnd))
					g.FillRectangle(sel, tr.X + x0, rect.Y, x1 - x0, rect.Height);
			}
			ActualDrawObjects.DrawString(this, g, s, tr, Renvaren.Drawing.Alignment.MiddleLeft, Renvaren.UIElements.DrawStringOptions.NoWrap);
			if (Focused)
				DrawCaret(g, rect.X - m_offset + caretX, rect);
		}

		void DrawCaret(Graphics g, int x, Rectangle rect)
		{
			// The caret is the font height plus 2, no taller than the rectangle, and centred
			// vertically.
			int h = Math.Min(rect.Height, FontHeight + 2);
			using (Pen p = new Pen(DrawForeColor))
				g.DrawLine(p, x, rect.Y + (rect.Height - h) / 2, x, rect.Y + (rect.Height + h) / 2);
		}
	}
}
