// Stand-in for Renvaren.Drawing.Thickness (outside library): four edge widths.
namespace Renvaren.Drawing
{
	/// <summary>Widths of the left, top, right and bottom edges of a rectangle.</summary>
	public struct Thickness
	{
		public int Left, Top, Right, Bottom;

		public static readonly Thickness Empty = new Thickness();

		public Thickness(int left, int top, int right, int bottom)
		{
			Left = left; Top = top; Right = right; Bottom = bottom;
		}

		public int Horizontal { get { return Left + Right; } }
		public int Vertical { get { return Top + Bottom; } }

		public static bool operator ==(Thickness a, Thickness b)
		{
			return a.Left == b.Left && a.Top == b.Top && a.Right == b.Right && a.Bottom == b.Bottom;
		}

		public static bool operator !=(Thickness a, Thickness b) { return !(a == b); }

		public override bool Equals(object obj) { return obj is Thickness && this == (Thickness)obj; }

		public override int GetHashCode() { return Left ^ (Top << 8) ^ (Right << 16) ^ (Bottom << 24); }

		public override string ToString() { return Left + "," + Top + "," + Right + "," + Bottom; }
	}
}
