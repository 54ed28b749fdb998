/*
 * Parses strings from the element XML into fonts, rectangles, sizes, points, dates, enums and
 * string arrays, using the invariant culture so numbers and dates read the same under any locale.
 * The integer tuples all go through Ints, which demands an exact number of comma-separated parts.
 */
using System.Drawing;
using System.Globalization;

namespace System.ComponentModel
{
	/// <summary>Turns the strings of the element XML back into values (the forms UIWriter writes).</summary>
	public static class DVConversion
	{
		static int[] Ints(string s, int count)
		{
			string[] p = s.Split(',');
			// "1, 2" with count 2 gives two trimmed parts; any other count throws before parsing.
			if (p.Length != count)
				throw new FormatException("Expected " + count + " values: " + s);
			int[] v = new int[count];
			for (int i = 0; i < count; i++)
				v[i] = int.Parse(p[i].Trim(), CultureInfo.InvariantCulture);
			return v;
		}

		/// <summary>"Name,Size[,Style]", the style as the enum writes it ("Bold, Italic").</summary>
		public static Font FontFromString(string s)
		{
			// At most three parts, so the style's own commas ("Bold, Italic") stay in p[2], which
			// Enum.Parse combines into flags.
			string[] p = s.Split(new char[] { ',' }, 3);
			float size = float.Parse(p[1].Trim(), CultureInfo.InvariantCulture);
			FontStyle style = p.Length > 2 ? (FontStyle)Enum.Parse(typeof(FontStyle), p[2].Trim(), true) : FontStyle.Regular;
			return new Font(p[0].Trim(), size, style);
		}

		public static Rectangle RectangleFromString(string s)
		{
			int[] v = Ints(s, 4);
			return new Rectangle(v[0], v[1], v[2], v[3]);
		}

		public static Size SizeFromString(string s)
		{
			int[] v = Ints(s, 2);
			return new Size(v[0], v[1]);
		}

		public static Point PointFromString(string s)
		{
			int[] v = Ints(s, 2);
			return new Point(v[0], v[1]);
		}

		public static DateTime DateTimeFromString(string s)
		{
			return DateTime.Parse(s, CultureInfo.InvariantCulture);
		}

		public static object EnumFromString(Type t, string s)
		{
			return Enum.Parse(t, s, true);
		}

		/// <summary>A comma-separated list of strings.</summary>
		public static object StringDataFromString(string s)
		{
			// Empty input gives an empty array, not one empty entry; items are not trimmed.
			return s.Length == 0 ? new string[0] : s.Split(',');
		}
	}
}
