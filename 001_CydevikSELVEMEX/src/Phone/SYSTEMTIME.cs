/*
 * Holds a date and time as eight 16-bit fields whose declared order is kept when marshalled to
 * native code.
 */
using System.Runtime.InteropServices;

namespace Cydevik.SELVEMEX.Phone
{
	/// <summary>
	/// Sequential layout fixes field order, so reordering or adding fields changes what native
	/// callers read.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public class SYSTEMTIME
	{
		public short wYear;
		public short wMonth;
		public short wDatOfWeek;
		public short wDay;
		public short wHour;
		public short wMinute;
		public short wSecond;
		public short wMilliseconds;

		public SYSTEMTIME()
		{
			wYear = 0;
			wMonth = 0;
			wDatOfWeek = 0;
			wDay = 0;
			wHour = 0;
			wMinute = 0;
			wSecond = 0;
			wMilliseconds = 0;
		}
	}
}
