using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Renvaren.Drawing;

namespace Renvaren.UIElements.Internals
{
	/// <summary>
	/// The resolved look of an element for its current state (fill brush, border, corners, font and
	/// colours), and the painter that fills, clips, draws the border and draws text with it.
	/// </summary>
	internal class DrawObjects
	{
		[Flags]
		internal enum Flags
		{
			Empty = 0,
			Brush = 0x1,
			Text = 0x2,
			BkgndChanged = Brush,
			FontChanged = Text,
			DrawChanged = Brush | Text,
			HasRoundClip = 0x10,
			RoundParamsDirty = 0x20,
			CustomImageOffset = 0x40,
		}

		internal Flags m_flags = Flags.DrawChanged;
		UIBrush m_brush;
		Color m_borderColor;
		int m_border;
		int m_radius;
		RoundedCornerStyles m_corners;
		Font m_font;
		Color m_foreColor;
		Color m_foreShadow;
		SolidBrush m_foreBrush;
		SolidBrush m_backBrush;
		Rectangle m_clipRect;
		short m_cornerIndex;

		public DrawObjects()
		{
		}

		/// <summary>Set when the brush behind this object was replaced; the next InitDraw starts over.</summary>
		internal bool OutdatedStyle { get; set; }

		internal void Initialize(UIElement e)
		{
			Initialize(e, e.State);
		}

		/// <summary>Takes the state's brush and text, falling back to the Normal ones.</summary>
		internal void Initialize(UIElement e, ElementState s)
		{
			UIElementAppearance a = e.m_baseAppearance;
			UIAppearance normal = a.Normal;
			UIAppearance st = a.Appearance(s);
			UIBrush nb = normal != null ? normal.m_brush : null;
			UIBrush sb = st != null ? st.m_brush : null;

			SetBrush(sb != null && sb.HasFill ? sb : nb);
			// A state brush with its own border draws that border over the normal fill.
			UIBrush border = sb != null && sb.BorderThickness > 0 && sb.BorderColor.A != 0 ? sb : nb;
			m_border = border != null ? Math.Max(0, border.BorderThickness) : 0;
			m_borderColor = border != null ? border.BorderColor : Color.Transparent;
			SetCorners(e.RoundedCornerStyles, e.GetCornerRoundRadius);

			UIText nt = normal != null ? normal.m_text : null;
			UIText stt = st != null ? st.m_text : null;
			UIControl c = e as UIControl;
			m_font = stt != null && stt.Font != null ? stt.Font : (c != null ? c.Font : UIControl.DefaultFont);
			if (stt != null && stt.ForeColor.A != 0)
				m_foreColor = stt.ForeColor;
			else if (c != null)
				m_foreColor = c.ForeColor;
			else
				m_foreColor = nt != null ? nt.ForeColor : SystemColors.ControlText;
			if (m_foreColor.A == 0)
				m_foreColor = SystemColors.ControlText;
			m_foreShadow = stt != null && stt.ForeShadow.A != 0 ? stt.ForeShadow : (nt != null ? nt.ForeShadow : Color.Transparent);
			DisposeBrushes();
			m_flags &= ~(Flags.Brush | Flags.Text);
		}

		void SetBrush(UIBrush b)
		{
			m_brush = b;
			if (m_backBrush != null)
			{
				m_backBrush.Dispose();
				m_backBrush = null;
			}
		}

		void SetCorners(RoundedCornerStyles cs, int radius)
		{
			if (cs == RoundedCornerStyles.None)
				radius = 0;
			if (radius != m_radius || (m_flags & Flags.RoundParamsDirty) != 0)
			{
				RoundCornerCache.DelRef(ref m_cornerIndex);
				if (radius > 0)
					m_cornerIndex = RoundCornerCache.RegionAddRef(radius);
			}
			m_radius = radius;
			m_corners = cs;
			m_flags &= ~Flags.RoundParamsDirty;
		}

		/// <summary>Prepares to draw the brush b on its own with the given corners.</summary>
		internal void InitDraw(UIPaintEventArgs e, UIBrush b, RoundedCornerStyles cs, int radius)
		{
			InitDraw(e, b);
			SetCorners(cs, radius);
		}

		internal void InitDraw(UIPaintEventArgs e, UIBrush b)
		{
			if (b != m_brush || OutdatedStyle)
			{
				SetBrush(b);
				OutdatedStyle = false;
			}
			m_border = b != null ? Math.Max(0, b.BorderThickness) : 0;
			m_borderColor = b != null ? b.BorderColor : Color.Transparent;
			m_clipRect = e.Clip.Rectangle;
		}

		/// <summary>Fills r with the brush b and draws its border.</summary>
		internal void Draw(UIPaintEventArgs e, UIBrush b, Rectangle r)
		{
			if (b != m_brush)
				InitDraw(e, b);
			if (HasFill)
				FillRectangle(e, r, Point.Empty, true);
			DrawBorder(e, r);
		}

		internal void StartDraw(UIPaintEventArgs e, UIElement el)
		{
			m_clipRect = e.Clip.Rectangle;
			m_flags &= ~Flags.HasRoundClip;
		}

		internal bool HasFill { get { return m_brush != null && m_brush.HasFill; } }
		internal bool HasSolidFill { get { return m_brush != null && m_brush.HasSolidFill && m_radius == 0; } }
		internal bool HasTransparentFill { get { return m_brush == null || m_brush.IsTransparent; } }
		internal bool HasRoundClip { get { return (m_flags & Flags.HasRoundClip) != 0; } }
		/// <summary>A fill that would spill outside rounded corners.</summary>
		internal bool NeedClipRoundedArea { get { return m_radius > 0 && HasFill; } }
		/// <summary>A rounded border, drawn after the content under the rounded clip.</summary>
		internal bool ExternBorderDraw { get { return m_radius > 0 && m_border > 0; } }
		internal UIBrush FillBrush { get { return m_brush; } }
		internal Color BackColor { get { return m_brush != null ? m_brush.BackColor : Color.Transparent; } }
		internal Rectangle ClipRectangle { get { return m_clipRect; } }
		internal Font Font { get { return m_font ?? UIControl.DefaultFont; } }

		internal SolidBrush BackBrush
		{
			get
			{
				if (m_backBrush == null)
					m_backBrush = new SolidBrush(BackColor);
				return m_backBrush;
			}
		}

		internal Color ForeColor
		{
			get { return m_foreColor; }
			set
			{
				m_foreColor = value;
				if (m_foreBrush != null)
					m_foreBrush.Color = value;
			}
		}

		internal SolidBrush ForeBrush
		{
			get
			{
				if (m_foreBrush == null)
					m_foreBrush = new SolidBrush(m_foreColor.A != 0 ? m_foreColor : SystemColors.ControlText);
				return m_foreBrush;
			}
		}

		/// <summary>How far a corner of the given radius, inside a border, reaches into the bounds.</summary>
		internal static int CornerRoundOffset(int corner, int border)
		{
			if (corner <= 0)
				return 0;
			return corner - (int)(corner / Math.Sqrt(2)) + border;
		}

		internal int CornerRoundOffset()
		{
			return CornerRoundOffset(m_radius, m_border);
		}

		/// <summary>True when r reaches into a rounded corner of a box of size s.</summary>
		internal bool RectContainRoundedCorners(Size s, Rectangle r)
		{
			if (m_radius <= 0)
				return false;
			int c = m_radius;
			return ((m_corners & RoundedCornerStyles.TopLeft) != 0 && r.IntersectsWith(new Rectangle(0, 0, c, c)))
				|| ((m_corners & RoundedCornerStyles.TopRight) != 0 && r.IntersectsWith(new Rectangle(s.Width - c, 0, c, c)))
				|| ((m_corners & RoundedCornerStyles.BottomLeft) != 0 && r.IntersectsWith(new Rectangle(0, s.Height - c, c, c)))
				|| ((m_corners & RoundedCornerStyles.BottomRight) != 0 && r.IntersectsWith(new Rectangle(s.Width - c, s.Height - c, c, c)));
		}

		internal UIClip SetClip(UIPaintEventArgs e, Rectangle bounds, bool rounded)
		{
			return SetClip(e, bounds, e.Clip.Rectangle, rounded);
		}

		/// <summary>
		/// With rounded set and a corner radius, a clip of the rounded bounds inside the current clip
		/// and clip; it raises the paint's rounded-clip count. Otherwise an empty clip.
		/// </summary>
		internal UIClip SetClip(UIPaintEventArgs e, Rectangle bounds, Rectangle clip, bool rounded)
		{
			if (!rounded || m_radius <= 0)
			{
				m_flags &= ~Flags.HasRoundClip;
				return UIClip.Empty;
			}
			Region r = RoundedRegion(bounds);
			Rectangle rect = Rectangle.Intersect(bounds, Rectangle.Intersect(e.Clip.Rectangle, clip));
			r.Intersect(rect);
			if (e.Clip.Region != null)
				r.Intersect(e.Clip.Region);
			m_flags |= Flags.HasRoundClip;
			e.RoundClipCounter++;
			return new UIClip(r, rect);
		}

		/// <summary>The bounds less the cached outside-of-arc piece at each rounded corner.</summary>
		Region RoundedRegion(Rectangle b)
		{
			Region r = new Region(b);
			RoundRegion corner = RoundCornerCache.Get(m_cornerIndex) as RoundRegion;
			if (corner == null)
				return r;
			int c = m_radius;
			ExcludeCorner(r, corner.Region, RoundedCornerStyles.TopLeft, b.X, b.Y, false, false);
			ExcludeCorner(r, corner.Region, RoundedCornerStyles.TopRight, b.Right - c, b.Y, true, false);
			ExcludeCorner(r, corner.Region, RoundedCornerStyles.BottomLeft, b.X, b.Bottom - c, false, true);
			ExcludeCorner(r, corner.Region, RoundedCornerStyles.BottomRight, b.Right - c, b.Bottom - c, true, true);
			return r;
		}

		void ExcludeCorner(Region r, Region topLeftPiece, RoundedCornerStyles which, int x, int y, bool flipX, bool flipY)
		{
			if ((m_corners & which) == 0)
				return;
			using (Region piece = topLeftPiece.Clone())
			using (Matrix m = new Matrix(flipX ? -1 : 1, 0, 0, flipY ? -1 : 1, flipX ? x + m_radius : x, flipY ? y + m_radius : y))
			{
				piece.Transform(m);
				r.Exclude(piece);
			}
		}

		GraphicsPath RoundedPath(Rectangle b, int inset)
		{
			GraphicsPath p = new GraphicsPath();
			float half = inset / 2f;
			RectangleF rf = new RectangleF(b.X + half, b.Y + half, b.Width - inset, b.Height - inset);
			float d = Math.Max(1f, 2 * m_radius - inset);
			if ((m_corners & RoundedCornerStyles.TopLeft) != 0) p.AddArc(rf.X, rf.Y, d, d, 180, 90); else p.AddLine(rf.X, rf.Y, rf.X, rf.Y);
			if ((m_corners & RoundedCornerStyles.TopRight) != 0) p.AddArc(rf.Right - d, rf.Y, d, d, 270, 90); else p.AddLine(rf.Right, rf.Y, rf.Right, rf.Y);
			if ((m_corners & RoundedCornerStyles.BottomRight) != 0) p.AddArc(rf.Right - d, rf.Bottom - d, d, d, 0, 90); else p.AddLine(rf.Right, rf.Bottom, rf.Right, rf.Bottom);
			if ((m_corners & RoundedCornerStyles.BottomLeft) != 0) p.AddArc(rf.X, rf.Bottom - d, d, d, 90, 90); else p.AddLine(rf.X, rf.Bottom, rf.X, rf.Bottom);
			p.CloseFigure();
			return p;
		}

		/// <summary>
		/// Fills the bounds with the brush: colour, gradient or image (p offsets the image when
		/// CustomImageOffset is set). Rounded corners are cut off unless a rounded clip is in force.
		/// </summary>
		internal void FillRectangle(UIPaintEventArgs e, Rectangle bounds, Point p, bool fillBackground)
		{
			UIBrush b = m_brush;
			if (b == null || bounds.Width <= 0 || bounds.Height <= 0)
				return;
			Graphics g = e.Graphics;
			Point offset = (m_flags & Flags.CustomImageOffset) != 0 ? p : Point.Empty;
			m_flags &= ~Flags.CustomImageOffset;
			bool cut = m_radius > 0 && !HasRoundClip;
			UIClip old = e.Clip;
			UIClip rounded = UIClip.Empty;
			if (cut)
			{
				rounded = new UIClip(RoundedRegion(bounds), Rectangle.Intersect(bounds, old.Rectangle));
				if (old.Region != null)
					rounded.Region.Intersect(old.Region);
				e.SetClip(rounded);
			}
			try
			{
				Image img = b.Image;
				if (img != null)
				{
					Brush back = fillBackground && b.BackColor.A != 0 ? BackBrush : null;
					b.ImageBrushProperties.DrawImage(e, img, b.ImageLayout, bounds, Rectangle.Intersect(bounds, e.Clip.Rectangle),
						bounds.Location, back, null, offset);
				}
				else if (UIBrush.IsGradientBrush(b))
					FillGradient(g, b.Gradient, bounds);
				else if (b.BackColor.A != 0)
					g.FillRectangle(BackBrush, bounds);
			}
			finally
			{
				if (cut)
				{
					e.SetClip(old);
					rounded.Region.Dispose();
				}
			}
		}

		static void FillGradient(Graphics g, GradientColor gc, Rectangle r)
		{
			bool horizontal = gc.FillDirection == FillDirection.Horizontal;
			Color start = gc.StartColor, end = gc.EndColor;
			if (!gc.VistaColor.IsEmpty)
			{
				// One colour: a lighter top half over the colour itself.
				start = Blend(gc.VistaColor, Color.White, 0.5f);
				end = gc.VistaColor;
				horizontal = false;
			}
			Rectangle area = r;
			if (gc.FillDirection == FillDirection.Center)
			{
				// From the end colour at both edges to the start colour in the middle.
				Rectangle top = new Rectangle(r.X, r.Y, r.Width, r.Height / 2 + 1);
				Rectangle bottom = new Rectangle(r.X, r.Y + r.Height / 2, r.Width, r.Height - r.Height / 2);
				using (LinearGradientBrush b1 = new LinearGradientBrush(Inflate(top), end, start, LinearGradientMode.Vertical))
					g.FillRectangle(b1, top);
				using (LinearGradientBrush b2 = new LinearGradientBrush(Inflate(bottom), start, end, LinearGradientMode.Vertical))
					g.FillRectangle(b2, bottom);
				return;
			}
			using (LinearGradientBrush lb = new LinearGradientBrush(Inflate(area), start, end,
				horizontal ? LinearGradientMode.Horizontal : LinearGradientMode.Vertical))
			{
				if (gc.VistaColor.IsEmpty && (!gc.MiddleColor1.IsEmpty || !gc.MiddleColor2.IsEmpty))
				{
					ColorBlend cb = new ColorBlend();
					Color m1 = gc.MiddleColor1.IsEmpty ? gc.MiddleColor2 : gc.MiddleColor1;
					Color m2 = gc.MiddleColor2.IsEmpty ? m1 : gc.MiddleColor2;
					float o1 = Math.Max(0, Math.Min(100, gc.MiddleColor1Offset)) / 100f;
					float o2 = Math.Max(o1, Math.Min(100, gc.MiddleColor2Offset)) / 100f;
					cb.Colors = new Color[] { start, m1, m2, end };
					cb.Positions = new float[] { 0f, o1, o2, 1f };
					lb.InterpolationColors = cb;
				}
				g.FillRectangle(lb, area);
			}
		}

		// A gradient brush one pixel larger than the area, so its edge colour does not wrap.
		static Rectangle Inflate(Rectangle r)
		{
			return new Rectangle(r.X - 1, r.Y - 1, r.Width + 2, r.Height + 2);
		}

		static Color Blend(Color a, Color b, float t)
		{
			return Color.FromArgb(a.A, (int)(a.R + (b.R - a.R) * t), (int)(a.G + (b.G - a.G) * t), (int)(a.B + (b.B - a.B) * t));
		}

		/// <summary>Draws the border inside the bounds, following the rounded corners.</summary>
		internal void DrawBorder(UIPaintEventArgs e, Rectangle bounds)
		{
			int t = m_border;
			if (t <= 0 || m_borderColor.A == 0 || bounds.Width <= 0 || bounds.Height <= 0)
				return;
			Graphics g = e.Graphics;
			if (m_radius > 0)
			{
				SmoothingMode sm = g.SmoothingMode;
				g.SmoothingMode = SmoothingMode.AntiAlias;
				using (GraphicsPath path = RoundedPath(bounds, t))
				using (Pen pen = new Pen(m_borderColor, t))
					g.DrawPath(pen, path);
				g.SmoothingMode = sm;
				return;
			}
			using (SolidBrush b = new SolidBrush(m_borderColor))
			{
				g.FillRectangle(b, bounds.X, bounds.Y, bounds.Width, Math.Min(t, bounds.Height));
				g.FillRectangle(b, bounds.X, bounds.Bottom - t, bounds.Width, Math.Min(t, bounds.Height));
				g.FillRectangle(b, bounds.X, bounds.Y, Math.Min(t, bounds.Width), bounds.Height);
				g.FillRectangle(b, bounds.Right - t, bounds.Y, Math.Min(t, bounds.Width), bounds.Height);
			}
		}

		internal void DrawString(UIControl c, Graphics g, string s, Rectangle r, Brush b, Alignment a)
		{
			DrawText(g, s, r, b, a, DrawStringOptions.VAlignSensitive);
		}

		internal void DrawString(UIControl c, Graphics g, string s, Rectangle r, Alignment a, DrawStringOptions o)
		{
			if (m_foreShadow.A != 0)
			{
				Rectangle sr = r;
				sr.Offset(1, 1);
				using (SolidBrush sb = new SolidBrush(m_foreShadow))
					DrawText(g, s, sr, sb, a, o);
			}
			DrawText(g, s, r, ForeBrush, a, o);
		}

		/// <summary>
		/// Draws the text aligned in r. Without VAlignSensitive, text taller than r starts at its
		/// top whatever the vertical alignment.
		/// </summary>
		void DrawText(Graphics g, string s, Rectangle r, Brush b, Alignment a, DrawStringOptions o)
		{
			if (string.IsNullOrEmpty(s) || r.Width <= 0 || r.Height <= 0)
				return;
			Font font = Font;
			using (StringFormat f = (StringFormat)StringFormat.GenericTypographic.Clone())
			{
				f.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
				if ((o & DrawStringOptions.NoWrap) != 0)
					f.FormatFlags |= StringFormatFlags.NoWrap;
				f.Trimming = (o & DrawStringOptions.AutoEllipsis) != 0 ? StringTrimming.EllipsisCharacter : StringTrimming.None;
				f.Alignment = (a & Alignment.Right) != 0 ? StringAlignment.Far : (a & Alignment.HCenter) != 0 ? StringAlignment.Center : StringAlignment.Near;
				f.LineAlignment = (a & Alignment.Bottom) != 0 ? StringAlignment.Far : (a & Alignment.VCenter) != 0 ? StringAlignment.Center : StringAlignment.Near;
				if ((o & DrawStringOptions.VAlignSensitive) == 0 && f.LineAlignment != StringAlignment.Near
					&& g.MeasureString(s, font, r.Width, f).Height > r.Height)
					f.LineAlignment = StringAlignment.Near;
				g.DrawString(s, font, b, r, f);
			}
		}

		void DisposeBrushes()
		{
			if (m_foreBrush != null)
				m_foreBrush.Dispose();
			if (m_backBrush != null)
				m_backBrush.Dispose();
			m_foreBrush = m_backBrush = null;
		}

		/// <summary>Drops everything; the next use resolves the look again.</summary>
		internal void Empty()
		{
			DisposeBrushes();
			RoundCornerCache.DelRef(ref m_cornerIndex);
			m_brush = null;
			m_font = null;
			m_radius = 0;
			m_border = 0;
			m_flags = Flags.DrawChanged;
		}
	}
}
