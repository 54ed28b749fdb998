using System;
using System.Drawing;

namespace Renvaren.UIElements
{
	/// <summary>Widths of the left, top, right and bottom edges (margins, padding).</summary>
	public struct Thickness
	{
		public int Left;
		public int Top;
		public int Right;
		public int Bottom;

		public static readonly Thickness Empty = new Thickness();

		public Thickness(int all) : this(all, all, all, all) { }

		public Thickness(int horizontal, int vertical) : this(horizontal, vertical, horizontal, vertical) { }

		public Thickness(int left, int top, int right, int bottom)
		{
			Left = left; Top = top; Right = right; Bottom = bottom;
		}

		/// <summary>Parses the short form written by <see cref="ToShortString()"/>.</summary>
		public Thickness(string s) : this(0)
		{
			FromShortString(s);
		}

		/// <summary>The common width of all edges, or -1 when they differ.</summary>
		public int All
		{
			get { return (Left == Top && Left == Right && Left == Bottom) ? Left : -1; }
			set { Left = Top = Right = Bottom = value; }
		}

		public int Horizontal { get { return Left + Right; } }
		public int Vertical { get { return Top + Bottom; } }
		public Size Size { get { return new Size(Horizontal, Vertical); } }

		public void Scale(float dx, float dy)
		{
			Left = (int)(Left * dx); Right = (int)(Right * dx);
			Top = (int)(Top * dy); Bottom = (int)(Bottom * dy);
		}

		/// <summary>"a" when all edges match, "h,v" when opposite edges match, else "l,t,r,b".</summary>
		public string ToShortString()
		{
			return ToShortString(1f, 1f);
		}

		/// <summary>The short form of this thickness multiplied by the given factors.</summary>
		public string ToShortString(float dx, float dy)
		{
			Thickness t = this;
			t.Scale(dx, dy);
			if (t.Left == t.Top && t.Left == t.Right && t.Left == t.Bottom)
				return t.Left.ToString();
			if (t.Left == t.Right && t.Top == t.Bottom)
				return t.Left + "," + t.Top;
			return t.Left + "," + t.Top + "," + t.Right + "," + t.Bottom;
		}

		/// <summary>Reads one, two or four comma-separated values.</summary>
		public void FromShortString(string s)
		{
			string[] p = s.Split(',');
			int[] v = new int[p.Length];
			for (int i = 0; i < p.Length; i++)
				v[i] = Convert.ToInt32(p[i].Trim());
			if (v.Length == 1)
				this = new Thickness(v[0]);
			else if (v.Length == 2)
				this = new Thickness(v[0], v[1]);
			else if (v.Length == 4)
				this = new Thickness(v[0], v[1], v[2], v[3]);
			else
				throw new FormatException("Thickness needs 1, 2 or 4 values: " + s);
		}

		public static bool operator ==(Thickness a, Thickness b)
		{
			return a.Left == b.Left && a.Top == b.Top && a.Right == b.Right && a.Bottom == b.Bottom;
		}

		public static bool operator !=(Thickness a, Thickness b) { return !(a == b); }

		/// <summary>The same widths as the drawing library's thickness.</summary>
		public static implicit operator Renvaren.Drawing.Thickness(Thickness t)
		{
			return new Renvaren.Drawing.Thickness(t.Left, t.Top, t.Right, t.Bottom);
		}

		public override bool Equals(object obj) { return obj is Thickness && this == (Thickness)obj; }

		public override int GetHashCode() { return Left ^ (Top << 8) ^ (Right << 16) ^ (Bottom << 24); }

		public override string ToString() { return ToShortString(); }
	}
}
