// Stand-in for Renvaren.Drawing.GradientColor (outside library): the colours of a gradient fill.
using System;
using System.Drawing;

namespace Renvaren.Drawing
{
	/// <summary>Start, end and two optional middle colours of a gradient, or one "Vista" colour.</summary>
	public class GradientColor
	{
		Color m_start, m_end, m_mid1, m_mid2, m_vista;
		int m_mid1Offset = 50, m_mid2Offset = 50;
		FillDirection m_fillDirection;

		public event EventHandler PropertyChanged;

		public GradientColor(FillDirection fd) { m_fillDirection = fd; }

		public GradientColor(Color c, FillDirection fd) { m_vista = c; m_fillDirection = fd; }

		public GradientColor(Color start, Color end, FillDirection fd)
		{
			m_start = start; m_end = end; m_fillDirection = fd;
		}

		public GradientColor(Color start, Color mid1, Color mid2, Color end, int mid1Offset, int mid2Offset, FillDirection fd)
			: this(start, end, fd)
		{
			m_mid1 = mid1; m_mid2 = mid2; m_mid1Offset = mid1Offset; m_mid2Offset = mid2Offset;
		}

		public GradientColor(GradientColor src)
		{
			m_start = src.m_start; m_end = src.m_end; m_mid1 = src.m_mid1; m_mid2 = src.m_mid2; m_vista = src.m_vista;
			m_mid1Offset = src.m_mid1Offset; m_mid2Offset = src.m_mid2Offset; m_fillDirection = src.m_fillDirection;
		}

		void Set<T>(ref T field, T value)
		{
			if (!Equals(field, value))
			{
				field = value;
				if (PropertyChanged != null)
					PropertyChanged(this, EventArgs.Empty);
			}
		}

		public Color StartColor { get { return m_start; } set { Set(ref m_start, value); } }
		public Color EndColor { get { return m_end; } set { Set(ref m_end, value); } }
		public Color MiddleColor1 { get { return m_mid1; } set { Set(ref m_mid1, value); } }
		public Color MiddleColor2 { get { return m_mid2; } set { Set(ref m_mid2, value); } }
		/// <summary>One colour from which a glossy two-tone gradient is made.</summary>
		public Color VistaColor { get { return m_vista; } set { Set(ref m_vista, value); } }
		public int MiddleColor1Offset { get { return m_mid1Offset; } set { Set(ref m_mid1Offset, value); } }
		public int MiddleColor2Offset { get { return m_mid2Offset; } set { Set(ref m_mid2Offset, value); } }
		public FillDirection FillDirection { get { return m_fillDirection; } set { Set(ref m_fillDirection, value); } }

		/// <summary>True when there is something to paint: a Vista colour, or both end colours.</summary>
		public bool CanDraw
		{
			get { return !m_vista.IsEmpty || (!m_start.IsEmpty && !m_end.IsEmpty); }
		}

		/// <summary>Clears every colour; the gradient can no longer draw.</summary>
		public void Reset()
		{
			m_start = m_end = m_mid1 = m_mid2 = m_vista = Color.Empty;
			m_mid1Offset = m_mid2Offset = 50;
			if (PropertyChanged != null)
				PropertyChanged(this, EventArgs.Empty);
		}

		public override bool Equals(object obj)
		{
			GradientColor g = obj as GradientColor;
			return g != null && g.m_start == m_start && g.m_end == m_end && g.m_mid1 == m_mid1 && g.m_mid2 == m_mid2 &&
				g.m_vista == m_vista && g.m_mid1Offset == m_mid1Offset && g.m_mid2Offset == m_mid2Offset && g.m_fillDirection == m_fillDirection;
		}

		public override int GetHashCode()
		{
			return m_start.GetHashCode() ^ m_end.GetHashCode() ^ m_vista.GetHashCode() ^ (int)m_fillDirection;
		}
	}
}
