using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Renvaren.UIElements.Themes
{
	/// <summary>Gives every element the current theme.</summary>
	public class UIThemeManager
	{
		static UITheme s_current;

		public static UITheme CurrentTheme
		{
			get
			{
				if (s_current == null)
					s_current = new UITheme();
				return s_current;
			}
		}

		internal static UIThemeStyle ThemeStyle
		{
			get { return CurrentTheme.m_themeStyle; }
		}
	}

	/// <summary>
	/// A set of element styles, keyed by element type or by style name, with the theme colours and
	/// the built-in images (check boxes, switches, arrows, the roller background).
	/// </summary>
	public class UITheme
	{
		internal UIThemeStyle m_themeStyle = new UIThemeStyle();
		readonly Dictionary<string, UIStyle> m_styles = new Dictionary<string, UIStyle>();
		readonly Hashtable m_styledProperties = new Hashtable();
		readonly Bitmap[] m_images = new Bitmap[(int)ResourceImagesName.Count];
		CheckBoxBitmaps m_checkBoxes;
		CheckBoxBitmaps m_switches;
		RollerBkgnd m_roller;

		public static readonly UIStyledProperty DefaultStyledProperty = new UISDefaultStyledProperty();

		/// <summary>Handlers for style values that are not plain properties, by name.</summary>
		public Hashtable StyledProperties
		{
			get { return m_styledProperties; }
		}

		/// <summary>The style for the element's type or one of its base types, or null.</summary>
		public UIStyle GetExistingStyle(UIElement e)
		{
			for (Type t = e.GetType(); t != null && t != typeof(object); t = t.BaseType)
			{
				UIStyle s;
				if (m_styles.TryGetValue(t.FullName, out s))
					return s;
			}
			return null;
		}

		/// <summary>The style with this name, or for the element's own type when name is null; made when missing.</summary>
		public UIStyle GetOrCreateStyle(UIElement e, string name)
		{
			string key = name ?? e.GetType().FullName;
			UIStyle s;
			if (!m_styles.TryGetValue(key, out s))
				m_styles[key] = s = new UIStyle(this);
			return s;
		}

		/// <summary>Applies the style of the element's type; the first element of a type makes that style.</summary>
		public void ApplyStyle(object o)
		{
			UIElement e = o as UIElement;
			if (e != null)
				GetOrCreateStyle(e, null).ApplyStyle(e);
		}

		/// <summary>Applies the named style, or the type's style when the theme has no style of that name.</summary>
		public void ApplyStyle(UIElement e, string styleName)
		{
			UIStyle s;
			if (styleName != null && m_styles.TryGetValue(styleName, out s))
				s.ApplyStyle(e);
			else
				ApplyStyle(e);
		}

		/// <summary>Lets borders be scaled again, after a layout made at another DPI was read.</summary>
		public void ResetScaleFlags()
		{
			foreach (UIStyle s in m_styles.Values)
				s.ResetScaleFlags();
		}

		internal CheckBoxBitmaps CheckBoxBitmaps
		{
			get
			{
				if (m_checkBoxes == null)
					m_checkBoxes = new CheckBoxBitmaps(this, ResourceImagesName.CheckBoxOn, ResourceImagesName.CheckBoxOff,
						ResourceImagesName.CheckBoxDisabled, ResourceImagesName.CheckBoxIndeterminated);
				return m_checkBoxes;
			}
		}

		/// <summary>The on, off and disabled images of switch buttons.</summary>
		internal CheckBoxBitmaps SwitchBitmaps
		{
			get
			{
				if (m_switches == null)
					m_switches = new CheckBoxBitmaps(this, ResourceImagesName.SwitchOn, ResourceImagesName.SwitchOff,
						ResourceImagesName.SwitchOff, ResourceImagesName.SwitchOn);
				return m_switches;
			}
		}

		CheckBoxBitmaps SourceOf(Bitmap[] icons)
		{
			if (m_checkBoxes != null && icons == m_checkBoxes.StateIcons)
				return m_checkBoxes;
			if (m_switches != null && icons == m_switches.StateIcons)
				return m_switches;
			return null;
		}

		CheckBoxBitmaps KindOf(UICheckBox c)
		{
			return c is UISwitchButton ? SwitchBitmaps : CheckBoxBitmaps;
		}

		/// <summary>Fills slot t of icons when icons is one of the theme's own arrays.</summary>
		internal void LoadStateIconIfThemeSource(Bitmap[] icons, UICheckBox c, CheckBoxType t)
		{
			CheckBoxBitmaps src = SourceOf(icons);
			if (src != null)
				src.StateIcon(t);
		}

		/// <summary>True when b is the theme's own image for slot t of this kind of check box.</summary>
		internal bool StateIconsEqual(Bitmap b, UICheckBox c, CheckBoxType t)
		{
			return b != null && b == KindOf(c).StateIcon(t);
		}

		/// <summary>A private copy of the check box's images, which it may then change.</summary>
		internal Bitmap[] CloneStateIcons(UICheckBox c)
		{
			Bitmap[] src = c.m_bitmap ?? KindOf(c).StateIcons;
			return (Bitmap[])src.Clone();
		}

		public RollerBkgnd RollerBkgnd
		{
			get
			{
				if (m_roller == null)
					m_roller = new RollerBkgnd(m_themeStyle.Roller);
				return m_roller;
			}
		}

		/// <summary>One of the theme's built-in images, drawn once at the screen's DPI.</summary>
		internal Bitmap LoadImage(ResourceImagesName n)
		{
			int i = (int)n;
			if (m_images[i] == null)
				m_images[i] = DrawImage(n, UIBaseStyle.DPIScaleX(16));
			return m_images[i];
		}

		Bitmap DrawImage(ResourceImagesName n, int s)
		{
			bool wide = n == ResourceImagesName.SwitchOn || n == ResourceImagesName.SwitchOff;
			Bitmap b = new Bitmap(wide ? 2 * s + s / 2 : s, s);
			UIThemeStyle c = m_themeStyle;
			using (Graphics g = Graphics.FromImage(b))
			using (Pen border = new Pen(c.Border))
			using (SolidBrush mark = new SolidBrush(c.WindowText))
			using (SolidBrush window = new SolidBrush(c.Window))
			{
				g.SmoothingMode = SmoothingMode.AntiAlias;
				Rectangle r = new Rectangle(0, 0, b.Width - 1, b.Height - 1);
				int m = s / 4;
				switch (n)
				{
					case ResourceImagesName.CheckBoxOn:
					case ResourceImagesName.CheckBoxOff:
					case ResourceImagesName.CheckBoxDisabled:
					case ResourceImagesName.CheckBoxIndeterminated:
						using (SolidBrush back = new SolidBrush(n == ResourceImagesName.CheckBoxDisabled ? c.DisabledBkgnd.A != 0 ? c.DisabledBkgnd : SystemColors.Control : c.Window))
							g.FillRectangle(back, r);
						g.DrawRectangle(border, r);
						if (n == ResourceImagesName.CheckBoxIndeterminated)
							g.FillRectangle(mark, m, m, s - 2 * m, s - 2 * m);
						else if (n != ResourceImagesName.CheckBoxOff)
							using (Pen tick = new Pen(n == ResourceImagesName.CheckBoxDisabled ? c.DisabledText : c.WindowText, Math.Max(2, s / 8)))
								g.DrawLines(tick, new Point[] { new Point(m, s / 2), new Point(s * 2 / 5, s - m - 1), new Point(s - m, m) });
						break;
					case ResourceImagesName.RadioBoxOn:
					case ResourceImagesName.RadioBoxOff:
					case ResourceImagesName.RadioBoxDisabled:
						g.FillEllipse(window, r);
						g.DrawEllipse(border, r);
						if (n != ResourceImagesName.RadioBoxOff)
							g.FillEllipse(n == ResourceImagesName.RadioBoxOn ? mark : Brushes.Gray, m, m, s - 2 * m - 1, s - 2 * m - 1);
						break;
					case ResourceImagesName.SwitchOn:
					case ResourceImagesName.SwitchOff:
						bool on = n == ResourceImagesName.SwitchOn;
						using (GraphicsPath p = Pill(r))
						using (SolidBrush track = new SolidBrush(on ? c.SelectedBkgnd : c.Control))
						{
							g.FillPath(track, p);
							g.DrawPath(border, p);
						}
						int knob = s - 4;
						g.FillEllipse(window, on ? b.Width - knob - 2 : 2, 2, knob, knob);
						g.DrawEllipse(border, on ? b.Width - knob - 2 : 2, 2, knob, knob);
						break;
					case ResourceImagesName.ArrowRight:
						using (Pen arrow = new Pen(c.Border, Math.Max(2, s / 8)))
							g.DrawLines(arrow, new Point[] { new Point(s / 3, m), new Point(s * 2 / 3, s / 2), new Point(s / 3, s - m) });
						break;
					case ResourceImagesName.Delete:
						using (Pen cross = new Pen(c.Border, Math.Max(2, s / 8)))
						{
							g.DrawLine(cross, m, m, s - m, s - m);
							g.DrawLine(cross, m, s - m, s - m, m);
						}
						break;
					case ResourceImagesName.RollerGlass:
						using (SolidBrush glass = new SolidBrush(Color.FromArgb(60, Color.White)))
							g.FillRectangle(glass, 0, 0, b.Width, b.Height / 2);
						break;
					case ResourceImagesName.RollerBkgnd:
						return RollerBkgnd.Draw(m_themeStyle.Roller, s, m_themeStyle.Roller.DefaultHeight);
				}
			}
			return b;
		}

		static GraphicsPath Pill(Rectangle r)
		{
			GraphicsPath p = new GraphicsPath();
			int d = r.Height;
			p.AddArc(r.X, r.Y, d, d, 90, 180);
			p.AddArc(r.Right - d, r.Y, d, d, 270, 180);
			p.CloseFigure();
			return p;
		}
	}

	/// <summary>The images of the four check box states, indexed by <see cref="CheckBoxType"/>.</summary>
	internal class CheckBoxBitmaps
	{
		readonly UITheme m_theme;
		readonly ResourceImagesName[] m_names;
		readonly Bitmap[] m_icons = new Bitmap[(int)CheckBoxType.Count];

		internal CheckBoxBitmaps(UITheme theme, params ResourceImagesName[] names)
		{
			m_theme = theme;
			m_names = names;
		}

		/// <summary>The shared array; a slot stays empty until its image is first asked for.</summary>
		public Bitmap[] StateIcons
		{
			get { return m_icons; }
		}

		public Bitmap StateIcon(CheckBoxType t)
		{
			int i = (int)t;
			if (m_icons[i] == null)
				m_icons[i] = m_theme.LoadImage(m_names[i]);
			return m_icons[i];
		}
	}

	/// <summary>The roller background: a grey band, dark at the edges and light in the middle.</summary>
	public class RollerBkgnd : IDisposable
	{
		Bitmap m_image;

		internal RollerBkgnd(UIRollerStyle style)
		{
			m_image = Draw(style, 60, style.DefaultHeight);
		}

		internal static Bitmap Draw(UIRollerStyle style, int width, int height)
		{
			Bitmap b = new Bitmap(Math.Max(1, width), Math.Max(2, height));
			Color edge = Color.FromArgb(style.StartGradientGray, style.StartGradientGray, style.StartGradientGray);
			Color middle = Color.FromArgb(style.EndGradientGray, style.EndGradientGray, style.EndGradientGray);
			using (Graphics g = Graphics.FromImage(b))
			using (LinearGradientBrush lb = new LinearGradientBrush(new Rectangle(0, -1, b.Width, b.Height + 2), edge, edge, LinearGradientMode.Vertical))
			{
				ColorBlend cb = new ColorBlend();
				cb.Colors = new Color[] { edge, middle, middle, edge };
				cb.Positions = new float[] { 0f, 0.3f, 0.7f, 1f };
				lb.InterpolationColors = cb;
				g.FillRectangle(lb, 0, 0, b.Width, b.Height);
			}
			return b;
		}

		public Size Size
		{
			get { return m_image.Size; }
		}

		/// <summary>Makes the background the brush's image, stretched (scale: at the screen's DPI); returns it.</summary>
		public Image SetBrushImage(UIBrush b, bool scale)
		{
			Image img = m_image;
			if (scale && !Constants.IsQVGA)
				img = new Bitmap(m_image, new Size(m_image.Width, UIBaseStyle.DPIScaleY(m_image.Height)));
			b.Image = img;
			b.ImageLayout = ImageLayout.Stretch;
			b.SharedImage = img == m_image;
			return img;
		}

		public void Dispose()
		{
			if (m_image != null)
				m_image.Dispose();
			m_image = null;
		}
	}

	/// <summary>A named text look in a style.</summary>
	public class UITextStyle : UIBaseStyle
	{
		readonly UIText m_text = new UIText();

		public UITextStyle()
		{
		}

		public UIText Text
		{
			get { return m_text; }
		}

		public override void WriteXml(UIWriter writer, string name)
		{
			if (!m_text.IsEmpty)
				m_text.WriteXml(writer, name);
		}

		public override void ReadXml(UIReader reader)
		{
			m_text.ReadXml(reader);
		}
	}
}
