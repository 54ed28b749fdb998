using System;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Where an element sits in its parent area: an alignment per axis, a margin and a size. A
	/// stretched axis fills the area less its margins; Left/Top place the element at the near
	/// margin, and so does Default, except that a Default axis of size 0 fills the area (so Empty
	/// fills it all).
	/// </summary>
	public struct ElementLayout
	{
		HAlignment m_h;
		VAlignment m_v;
		Thickness m_margin;
		Size m_size;

		public static readonly ElementLayout Empty = new ElementLayout();

		public ElementLayout(HAlignment h, VAlignment v, Thickness margin, Size size)
		{
			m_h = h; m_v = v; m_margin = margin; m_size = size;
		}

		public ElementLayout(HAlignment h, VAlignment v, int left, int top, int right, int bottom, int width, int height)
			: this(h, v, new Thickness(left, top, right, bottom), new Size(width, height)) { }

		/// <summary>Fills the parent area less the margins.</summary>
		public ElementLayout(int left, int top, int right, int bottom)
			: this(HAlignment.Stretch, VAlignment.Stretch, new Thickness(left, top, right, bottom), Size.Empty) { }

		/// <summary>Fills the parent area less the same margin on every side.</summary>
		public ElementLayout(int all) : this(all, all, all, all) { }

		/// <summary>Fixed bounds from the parent's top left corner.</summary>
		public ElementLayout(Rectangle bounds)
			: this(HAlignment.Left, VAlignment.Top, new Thickness(bounds.X, bounds.Y, 0, 0), bounds.Size) { }

		public HAlignment HorizontalAlignment { get { return m_h; } set { m_h = value; } }
		public VAlignment VerticalAlignment { get { return m_v; } set { m_v = value; } }
		public Thickness Margin { get { return m_margin; } set { m_margin = value; } }
		public Size Size { get { return m_size; } set { m_size = value; } }
		public int Width { get { return m_size.Width; } set { m_size.Width = value; } }
		public int Height { get { return m_size.Height; } set { m_size.Height = value; } }
		public int LeftMargin { get { return m_margin.Left; } }
		public int TopMargin { get { return m_margin.Top; } }

		/// <summary>The near margins; setting it pins a centred or far-aligned axis to the near side.</summary>
		public Point Location
		{
			get { return new Point(m_margin.Left, m_margin.Top); }
			set
			{
				m_margin.Left = value.X;
				m_margin.Top = value.Y;
				if (m_h == HAlignment.Center || m_h == HAlignment.Right)
					m_h = HAlignment.Left;
				if (m_v == VAlignment.Center || m_v == VAlignment.Bottom)
					m_v = VAlignment.Top;
			}
		}

		/// <summary>Moves the element by the difference of the two points, keeping its alignment.</summary>
		public void Move(Point oldPos, Point newPos)
		{
			int dx = newPos.X - oldPos.X, dy = newPos.Y - oldPos.Y;
			if (m_h == HAlignment.Right)
				m_margin.Right -= dx;
			else
				m_margin.Left += dx;
			if (m_v == VAlignment.Bottom)
				m_margin.Bottom -= dy;
			else
				m_margin.Top += dy;
		}

		public void Scale(float dx, float dy)
		{
			m_margin.Scale(dx, dy);
			m_size = new Size((int)(m_size.Width * dx), (int)(m_size.Height * dy));
		}

		public Rectangle GetBounds(Size parentArea)
		{
			return GetBounds(new Rectangle(Point.Empty, parentArea));
		}

		/// <summary>The element's bounds inside the parent area.</summary>
		public Rectangle GetBounds(Rectangle parentArea)
		{
			int x, w, y, h;
			Place((int)m_h, parentArea.X, parentArea.Width, m_margin.Left, m_margin.Right, m_size.Width, out x, out w);
			Place((int)m_v, parentArea.Y, parentArea.Height, m_margin.Top, m_margin.Bottom, m_size.Height, out y, out h);
			return new Rectangle(x, y, w, h);
		}

		/// <summary>The area an element of the measured size needs from origin: margin plus size.</summary>
		public Rectangle GetBounds(Point origin, Size measured)
		{
			return new Rectangle(origin.X + m_margin.Left, origin.Y + m_margin.Top,
				measured.Width + (m_h == HAlignment.Stretch || m_h == HAlignment.Right ? m_margin.Right : 0),
				measured.Height + (m_v == VAlignment.Stretch || m_v == VAlignment.Bottom ? m_margin.Bottom : 0));
		}

		// Alignment values: Default 0 and Left/Top 1 are near, Center 2, Right/Bottom 3, Stretch 4.
		static void Place(int align, int start, int length, int near, int far, int size, out int pos, out int len)
		{
			switch (align)
			{
				case 2:
					len = size;
					pos = start + near + (length - near - far - size) / 2;
					break;
				case 3:
					len = size;
					pos = start + length - far - size;
					break;
				case 4:
					pos = start + near;
					len = Math.Max(0, length - near - far);
					break;
				default:
					len = align == 0 && size == 0 ? Math.Max(0, length - near - far) : size;
					pos = start + near;
					break;
			}
		}

		public static bool operator ==(ElementLayout a, ElementLayout b)
		{
			return a.m_h == b.m_h && a.m_v == b.m_v && a.m_margin == b.m_margin && a.m_size == b.m_size;
		}

		public static bool operator !=(ElementLayout a, ElementLayout b) { return !(a == b); }

		public override bool Equals(object obj) { return obj is ElementLayout && this == (ElementLayout)obj; }

		public override int GetHashCode() { return m_margin.GetHashCode() ^ m_size.GetHashCode() ^ ((int)m_h << 4) ^ (int)m_v; }

		/// <summary>Reads the Layout attribute of the current element: "H,V,l,t,r,b,w,h".</summary>
		public void ReadXml(UIReader reader)
		{
			string s = reader.GetAttribute("Layout");
			if (string.IsNullOrEmpty(s))
				return;
			string[] p = s.Split(',');
			m_h = (HAlignment)Enum.Parse(typeof(HAlignment), p[0], true);
			m_v = (VAlignment)Enum.Parse(typeof(VAlignment), p[1], true);
			m_margin = new Thickness(Convert.ToInt32(p[2]), Convert.ToInt32(p[3]), Convert.ToInt32(p[4]), Convert.ToInt32(p[5]));
			m_size = new Size(Convert.ToInt32(p[6]), Convert.ToInt32(p[7]));
		}

		/// <summary>Writes the Layout attribute, unscaled to 96 DPI by the writer's factors.</summary>
		public void WriteXml(UIWriter writer, string name)
		{
			float dx = writer.X_DPIUnscale, dy = writer.Y_DPIUnscale;
			writer.WriteAttributeString(name ?? "Layout", string.Format("{0},{1},{2},{3},{4},{5},{6},{7}", m_h, m_v,
				(int)(m_margin.Left * dx), (int)(m_margin.Top * dy), (int)(m_margin.Right * dx), (int)(m_margin.Bottom * dy),
				(int)(m_size.Width * dx), (int)(m_size.Height * dy)));
		}
	}
}
