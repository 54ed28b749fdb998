/*
 * Builds GDI drawing resources for rounded corners and arrow glyphs on demand. Each item keeps the
 * parameters that describe it, so two items can be compared by value with Equal. Each property
 * getter creates its Region or Bitmap on first access and keeps it. Free disposes that object and
 * clears the field, so the next access builds it again from the same parameters.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Renvaren.UIElements.Internals
{
	/// <summary>A shared, reference-counted drawing resource held by <see cref="RoundCornerCache"/>.</summary>
	internal class BaseCaheItem
	{
		internal CacheItemType m_type;
		internal int m_refCount;

		public BaseCaheItem()
		{
		}

		/// <summary>
		/// The base item never matches anything; each subclass overrides this with a comparison of
		/// its own parameters.
		/// </summary>
		internal virtual bool Equal(BaseCaheItem other)
		{
			return false;
		}

		/// <summary>Releases the GDI object.</summary>
		internal virtual void Free()
		{
		}
	}

	/// <summary>The piece of a radius-sized square outside a top-left quarter circle.</summary>
	internal class RoundRegion : BaseCaheItem
	{
		int m_radius;
		Region m_region;

		public RoundRegion(int r)
		{
			m_type = CacheItemType.CornerRegion;
			m_radius = r;
		}

		public int RoundRadius { get { return m_radius; } }

		public Region Region
		{
			get
			{
				if (m_region == null)
				{
					// Start from the radius-sized square, then cut away the circle of diameter 2r
					// centred on the square's far corner. For r = 8 the circle's centre is (8,8),
					// which leaves only the piece outside the quarter arc.
					m_region = new Region(new Rectangle(0, 0, m_radius, m_radius));
					using (GraphicsPath p = new GraphicsPath())
					{
						p.AddEllipse(0, 0, 2 * m_radius, 2 * m_radius);
						m_region.Exclude(p);
					}
				}
				return m_region;
			}
		}

		internal override bool Equal(BaseCaheItem other)
		{
			// The cast requires other to be a RoundRegion; an item of another class throws
			// InvalidCastException.
			return ((RoundRegion)other).m_radius == m_radius;
		}

		internal override void Free()
		{
			if (m_region != null)
				m_region.Dispose();
			// Clearing the field lets a later Region access rebuild the region after it has been
			// freed.
			m_region = null;
		}
	}

	/// <summary>A square bitmap holding a filled triangle (an arrow) pointing the way its type says.</summary>
	internal class BitmapItem : BaseCaheItem
	{
		int m_width;
		Color m_color;
		Bitmap m_bitmap;

		public BitmapItem(int w, Color c, CacheItemType t)
		{
			m_width = w;
			m_color = c;
			m_type = t;
		}

		public bool Equal(int w, Color c)
		{
			return m_width == w && m_color == c;
		}

		internal override bool Equal(BaseCaheItem other)
		{
			BitmapItem b = (BitmapItem)other;
			return Equal(b.m_width, b.m_color);
		}

		public Bitmap Bitmap
		{
			get
			{
				if (m_bitmap == null)
				{
					// A width below 1 is raised to 1, because a Bitmap cannot have zero size.
					int w = Math.Max(1, m_width);
					m_bitmap = new Bitmap(w, w);
					PointF[] pts;
					switch (m_type)
					{
						// For w = 10, TriangleLeft uses (10,0), (10,10) and (0,5), so the tip sits
						// at the middle of the left edge.
						case CacheItemType.TriangleLeft: pts = new PointF[] { new PointF(w, 0), new PointF(w, w), new PointF(0, w / 2f) }; break;
						case CacheItemType.TriangleRight: pts = new PointF[] { new PointF(0, 0), new PointF(0, w), new PointF(w, w / 2f) }; break;
						case CacheItemType.TriangleUp: pts = new PointF[] { new PointF(0, w), new PointF(w, w), new PointF(w / 2f, 0) }; break;
						// Down and any other type fall here, with the tip at the bottom centre.
						default: pts = new PointF[] { new PointF(0, 0), new PointF(w, 0), new PointF(w / 2f, w) }; break;
					}
					using (Graphics g = Graphics.FromImage(m_bitmap))
					using (SolidBrush b = new SolidBrush(m_color.IsEmpty ? SystemColors.ControlText : m_color))
					{
						g.SmoothingMode = SmoothingMode.AntiAlias;
						g.FillPolygon(b, pts);
					}
				}
				return m_bitmap;
			}
		}

		internal override void Free()
		{
			if (m_bitmap != null)
				m_bitmap.Dispose();
			m_bitmap = null;
		}
	}

	/// <summary>A top-left corner of the given radius: the border arc over the back colour.</summary>
	internal class CornerBitmapItem : BaseCaheItem
	{
		int m_radius, m_thickness;
		Color m_border, m_back;
		Bitmap m_bitmap;

		public CornerBitmapItem(int r, int t, Color b, Color c)
		{
			m_type = CacheItemType.CornerBitmap;
			m_radius = r;
			m_thickness = t;
			m_border = b;
			m_back = c;
		}

		public bool Equal(int r, int t, Color b, Color c)
		{
			return m_radius == r && m_thickness == t && m_border == b && m_back == c;
		}

		internal override bool Equal(BaseCaheItem other)
		{
			CornerBitmapItem o = (CornerBitmapItem)other;
			return Equal(o.m_radius, o.m_thickness, o.m_border, o.m_back);
		}

		public Bitmap Bitmap
		{
			get
			{
				if (m_bitmap == null)
				{
					int r = Math.Max(1, m_radius);
					m_bitmap = new Bitmap(r, r);
					using (Graphics g = Graphics.FromImage(m_bitmap))
					{
						g.SmoothingMode = SmoothingMode.AntiAlias;
						// The pie covers the top-left quarter of a 2r circle (180° to 270°); an
						// empty back colour leaves the bitmap transparent.
						if (!m_back.IsEmpty)
							using (SolidBrush b = new SolidBrush(m_back))
								g.FillPie(b, 0, 0, 2 * r, 2 * r, 180, 90);
						if (m_thickness > 0)
							using (Pen p = new Pen(m_border, m_thickness))
								g.DrawArc(p, m_thickness / 2f, m_thickness / 2f, 2 * r - m_thickness, 2 * r - m_thickness, 180, 90);
					}
				}
				return m_bitmap;
			}
		}

		internal override void Free()
		{
			if (m_bitmap != null)
				m_bitmap.Dispose();
			m_bitmap = null;
		}
	}
}
