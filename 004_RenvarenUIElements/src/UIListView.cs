/*
 * A list view whose rows come from templates made on demand: when the DataTemplate or
 * SelectedDataTemplate slot is read while empty, a default row is built, given the matching named
 * sub-style of the list's style, and stored. UIListView's default row is a label bound to each
 * item's text, with the theme's selection colours for the selected row. UIColorList swaps in
 * colour rows from its ColorInterface. After a click it works out which box of a colour set was
 * tapped and passes that index on. The template namespace holds the colour data (ColorObject, and
 * ColorList with lazily built shared defaults) and the row controls that paint one colour box or a
 * row of boxes.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Renvaren.UIElements.Templates;
using Renvaren.UIElements.Themes;

namespace Renvaren.UIElements
{
	/// <summary>
	/// A list of rows bound to a data source. Rows are drawn with the data templates; without
	/// templates of its own the list shows each item's text, and the selected row highlighted.
	/// </summary>
	public class UIListView : UIBaseListView
	{
		/// <summary>Which default template to make.</summary>
		protected internal enum TemplateType
		{
			Normal,
			Selected,
		}

		public UIListView() : this(null, null)
		{
		}

		internal UIListView(UIStyle style, string name) : base(style, name)
		{
			BindingContext = new BindingContext();
			m_scrollViewFlags |= ScrollViewFlags.AlignCellWidth;
		}

		/// <summary>
		/// Hidden, so the property cache leaves it out of written XML. The getter fills slot 0 of
		/// m_templates with a default row the first time it finds that slot empty, and does nothing
		/// while m_templates is null.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override UIControl DataTemplate
		{
			get
			{
				if (m_templates != null && m_templates[0] == null)
					base.DataTemplate = MakeTemplate(TemplateType.Normal, "DataTemplate");
				return base.DataTemplate;
			}
			set { base.DataTemplate = value; }
		}

		/// <summary>
		/// Same lazy fill as DataTemplate, for the selected row, which sits in slot 2 of
		/// m_templates.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override UIControl SelectedDataTemplate
		{
			get
			{
				if (m_templates != null && m_templates[2] == null)
					base.SelectedDataTemplate = MakeTemplate(TemplateType.Selected, "SelectedDataTemplate");
				return base.SelectedDataTemplate;
			}
			set { base.SelectedDataTemplate = value; }
		}

		UIControl MakeTemplate(TemplateType type, string styleName)
		{
			UIControl t = CreateDefaultDataTemplate(type);
			if (t != null)
			{
				// The sub-style is looked up by the property name, and UIStyle.Empty is searched
				// when no style is set; when Get returns nothing that is a UIStyle, the template
				// stays unstyled.
				UIStyle s = (Style ?? UIStyle.Empty).Get(styleName) as UIStyle;
				if (s != null)
					s.ApplyStyle(t);
			}
			return t;
		}

		/// <summary>A label that shows the item, stretched over its cell.</summary>
		protected virtual UIControl CreateDefaultDataTemplate(TemplateType type)
		{
			UILabel label = new UILabel();
			label.AutoSize = false;
			label.WordWrap = false;
			label.Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Stretch, Thickness.Empty, Size.Empty);
			label.TextAlignment = Renvaren.Drawing.Alignment.MiddleLeft;
			label.Padding = new Thickness(4, 3);
			label.SetFlags(ElementInternalFlags.TransparentMouse, true);
			// Only the selected variant takes its colours from the current theme; the normal row
			// leaves back and fore colours unset.
			if (type == TemplateType.Selected)
			{
				label.BackColor = UIThemeManager.ThemeStyle.SelectedBkgnd;
				label.ForeColor = UIThemeManager.ThemeStyle.SelectedText;
			}
			label.DataBindings.Add("Text", null);
			return label;
		}
	}

	/// <summary>A list of colours or colour sets to pick from.</summary>
	public class UIColorList : UIListView
	{
		ColorInterface m_colorInterface;
		/// <summary>The colour picked inside the selected colour set.</summary>
		internal int m_selectionInSet = -1;

		public UIColorList()
		{
			m_colorInterface = new ColorInterface(this, ColorPickerMode.SimpleList, Constants.DPIScaleSize(ColorInterface.DefaultColorBoxSize.Width, ColorInterface.DefaultColorBoxSize.Height));
		}

		protected override UIControl CreateDefaultDataTemplate(TemplateType type)
		{
			// A template asked for before this constructor's body has run gets null here; the slot
			// then stays empty, and the next read of the property tries again.
			if (m_colorInterface == null)
				return null;
			UIControl t = type == TemplateType.Normal ? m_colorInterface.CreateDataTemplate() : m_colorInterface.CreateSelectedDataTemplate();
			t.SetFlags(ElementInternalFlags.TransparentMouse, true);
			return t;
		}

		protected internal override void OnClick(UIMouseEventArgs e)
		{
			base.OnClick(e);
			// In a row of colour sets, the tapped box picks the colour within the set.
			UIColorSet set = SelectedDataTemplate as UIColorSet;
			if (set != null && SelectedIndex >= 0)
			{
				Rectangle cell = GetCellBounds(SelectedIndex);
				Point p = e.ContentLocation;
				m_selectionInSet = set.BoxAt(new Point(p.X - cell.X, p.Y - cell.Y), cell.Size);
				set.SelectedIndex = m_selectionInSet;
				m_colorInterface.SetSelectionInColorSet(BindingManager, m_selectionInSet);
				Invalidate(SelectedIndex);
			}
		}
	}
}

namespace Renvaren.UIElements.Templates
{
	/// <summary>A colour with its name; a colour set also holds the colours of the set.</summary>
	public class ColorObject
	{
		public static readonly ColorObject Empty = new ColorObject();

		public ColorObject()
		{
		}

		public ColorObject(Color c, string name)
		{
			Color = c;
			ColorName = name;
		}

		public Color Color { get; set; }
		public string ColorName { get; set; }
		public ColorList ColorList { get; set; }

		public bool IsEmpty
		{
			// Only an empty Color with no set counts as empty; the name is not considered.
			get { return Color.IsEmpty && ColorList == null; }
		}

		public override string ToString()
		{
			return ColorName ?? Color.Name;
		}
	}

	/// <summary>A list of colour objects; indexing gives their colours.</summary>
	public class ColorList : CollectionBase
	{
		static ColorList s_colors, s_sets;

		public Color this[int i]
		{
			// Indexing yields the Color of the stored object, not the object itself.
			get { return ((ColorObject)InnerList[i]).Color; }
		}

		public int Add(ColorObject c)
		{
			return List.Add(c);
		}

		/// <summary>Common named colours.</summary>
		public static ColorList DefaultColors
		{
			get
			{
				// Built once on first use and shared by every caller afterwards, so a colour added
				// to it is seen everywhere.
				if (s_colors == null)
				{
					s_colors = new ColorList();
					foreach (Color c in new Color[] { Color.Black, Color.Gray, Color.Silver, Color.White, Color.Maroon, Color.Red, Color.Orange,
						Color.Yellow, Color.Olive, Color.Lime, Color.Green, Color.Teal, Color.Aqua, Color.Navy, Color.Blue, Color.Purple, Color.Fuchsia })
						s_colors.Add(new ColorObject(c, c.Name));
				}
				return s_colors;
			}
		}

		/// <summary>Sets of five shades of the basic colours, from light to dark.</summary>
		public static ColorList DefaultColorSets
		{
			get
			{
				if (s_sets == null)
				{
					s_sets = new ColorList();
					foreach (Color c in new Color[] { Color.Gray, Color.Red, Color.Orange, Color.Yellow, Color.Green, Color.Blue, Color.Purple })
					{
						ColorList shades = new ColorList();
						for (int i = 0; i < 5; i++)
						{
							// k runs 0.4, 0.7, 1.0, 1.3, 1.6. Up to 1 the colour is blended toward
							// white by 255 - (255 - channel) * k; above 1 each channel is divided
							// by k squared. For red (255,0,0), shade 1 is (255,153,153) and shade
							// 5 is (99,0,0), since 255/2.56 is cut down to 99.
							float k = 0.4f + 0.3f * i;
							Color s = k <= 1 ? Color.FromArgb(255 - (int)((255 - c.R) * k), 255 - (int)((255 - c.G) * k), 255 - (int)((255 - c.B) * k))
								: Color.FromArgb((int)(c.R / (k * k)), (int)(c.G / (k * k)), (int)(c.B / (k * k)));
							shades.Add(new ColorObject(s, c.Name + " " + (i + 1)));
						}
						// The set itself carries the base colour and a plural name, with its five
						// shades in ColorList.
						s_sets.Add(new ColorObject(c, c.Name + "s") { ColorList = shades });
					}
				}
				return s_sets;
			}
		}
	}

	/// <summary>A list row showing a colour box and, optionally, the colour's name.</summary>
	public class UIColorItem : UIControl
	{
		Color m_color = Color.Empty;
		/// <summary>
		/// Width 30, scaled for the screen's DPI.
		/// </summary>
		Size m_boxSize = Constants.DPIScaleSize(30, 0);
		bool m_showName = true;

		public UIColorItem()
		{
			Layout = new ElementLayout(HAlignment.Stretch, VAlignment.Stretch, Thickness.Empty, Size.Empty);
		}

		public Color Color
		{
			get { return m_color; }
			set { if (m_color != value) { m_color = value; Invalidate(); } }
		}

		public bool ShowColorName
		{
			get { return m_showName; }
			set { if (m_showName != value) { m_showName = value; ResetAutoSizeValue(); Invalidate(); } }
		}

		/// <summary>Size of a colour box; a height of 0 takes the row height.</summary>
		public Size ColorBoxSize
		{
			get { return m_boxSize; }
			set { OnColorBoxSizeChanged(value); }
		}

		internal void OnColorBoxSizeChanged(Size s)
		{
			if (m_boxSize != s)
			{
				m_boxSize = s;
				ResetAutoSizeValue();
				Invalidate();
			}
		}

		protected internal override Size Measure(Graphics gx, Size availableSize)
		{
			// An empty text is measured as "Q" so a row without a name still gets one line's
			// height. Width is box plus text plus a 4-pixel gap; height is the largest of box
			// height, text height and FontHeight.
			Size t = m_showName ? Renvaren.Drawing.GraphicsEx.MeasureString(gx, Text.Length > 0 ? Text : "Q", Font, false) : Size.Empty;
			return CorrectMeasure(new Size(m_boxSize.Width + t.Width + 4, Math.Max(Math.Max(m_boxSize.Height, t.Height), FontHeight)));
		}

		protected Rectangle BoxRect(Rectangle rect)
		{
			// Example: in a 40-pixel row a box height of 20 gives h = 20, placed 10 down; with
			// height 0 the box fills all 40. Width is cut to the rectangle.
			int h = m_boxSize.Height > 0 ? Math.Min(m_boxSize.Height, rect.Height) : rect.Height;
			return new Rectangle(rect.X, rect.Y + (rect.Height - h) / 2, Math.Min(m_boxSize.Width, rect.Width), h);
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Rectangle box = BoxRect(rect);
			PaintBoxes(e.Graphics, box);
			if (m_showName)
				DrawString(e.Graphics, Text, new Rectangle(box.Right + 4, rect.Y, rect.Right - box.Right - 4, rect.Height));
		}

		internal virtual void PaintBoxes(Graphics g, Rectangle box)
		{
			// A colour with alpha 0, Color.Empty included, is not filled, leaving only the
			// outline.
			if (m_color.A != 0)
				using (SolidBrush b = new SolidBrush(m_color))
					g.FillRectangle(b, box);
			// One pixel is taken off each side because DrawRectangle covers width + 1 pixels.
			g.DrawRectangle(Pens.Gray, box.X, box.Y, box.Width - 1, box.Height - 1);
		}
	}

	/// <summary>A row showing the colours of a set side by side; one of them may be selected.</summary>
	public class UIColorSet : UIColorItem
	{
		ColorList m_list;
		int m_selected = -1;

		public UIColorSet()
		{
			ShowColorName = false;
		}

		public ColorList ColorList
		{
			get { return m_list; }
			set { m_list = value; Invalidate(); }
		}

		public int SelectedIndex
		{
			get { return m_selected; }
			set { if (m_selected != value) { m_selected = value; Invalidate(); } }
		}

		/// <summary>The box under p in a row of size cell, or -1.</summary>
		internal int BoxAt(Point p, Size cell)
		{
			int n = m_list != null ? m_list.Count : 0;
			if (n == 0 || cell.Width <= 0)
				return -1;
			// The boxes split the cell width evenly, so the index is p.X scaled by n over the
			// width.
			int i = p.X * n / cell.Width;
			return i >= 0 && i < n ? i : -1;
		}

		internal override void PaintBoxes(Graphics g, Rectangle box)
		{
			int n = m_list != null ? m_list.Count : 0;
			// With no colours the row falls back to the single box of UIColorItem.
			if (n == 0)
			{
				base.PaintBoxes(g, box);
				return;
			}
			// The boxes span at least the content width, so they fill the row rather than only the
			// box width.
			Rectangle all = new Rectangle(box.X, box.Y, Math.Max(box.Width, ContentSize.Width), box.Height);
			for (int i = 0; i < n; i++)
			{
				// Each box is width / n less a 2-pixel gap: with width 100 and 5 colours they
				// start at 0, 20, 40, 60, 80 and are 18 wide. The selected box gets a black
				// outline.
				Rectangle r = new Rectangle(all.X + i * all.Width / n, all.Y, all.Width / n - 2, all.Height);
				using (SolidBrush b = new SolidBrush(m_list[i]))
					g.FillRectangle(b, r);
				g.DrawRectangle(i == m_selected ? Pens.Black : Pens.Gray, r.X, r.Y, r.Width - 1, r.Height - 1);
			}
		}
	}
}
