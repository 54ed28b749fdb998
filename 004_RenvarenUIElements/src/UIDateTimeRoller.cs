/*
 * Builds one roller per date or time part found in a format pattern and keeps the rollers in step
 * with a DateTime value held between MinDate and MaxDate. InitializeComponent reduces the pattern
 * to the parts d, M, y, H and m, fills each roller from Items, and ShowValue turns each roller to
 * the index IndexOf gives; m_updating keeps OnSelectionChanged quiet meanwhile. When the user
 * turns a roller, OnSelectionChanged rebuilds the value from every roller's index. The day roller
 * can swap in coloured label templates for weekends and today. UIDateTimeLabel draws a picker's
 * text, highlighted while editing or coloured by weekday.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Renvaren.UIElements
{
	/// <summary>Implemented by the elements that edit a date and time.</summary>
	public interface IDateTimeElement
	{
	}

	/// <summary>
	/// Rollers that pick a date (day, month, year) or a time (hour, minute), as the format says.
	/// Scrolling a roller changes <see cref="Value"/>.
	/// </summary>
	public class UIDateTimeRoller : UIRollerPanel
	{
		/// <summary>
		/// Flags so that a pattern with both date and time parts sets both bits.
		/// </summary>
		[Flags]
		internal enum RollerType
		{
			DateRoller = 1,
			TimeRoller = 2,
		}

		internal RollerType m_rollerType = RollerType.DateRoller;
		DateTime m_value = DateTime.Today;
		DateTime m_min = new DateTime(1900, 1, 1), m_max = new DateTime(2050, 12, 31);
		DateTimePickerFormat m_format = DateTimePickerFormat.Long;
		string m_customFormat = string.Empty;
		DateTimeFormatInfo m_info = DateTimeFormatInfo.CurrentInfo;
		/// <summary>
		/// Kept between 1 and 30 by the setter; it is the step of the minute roller.
		/// </summary>
		int m_minuteInterval = 1;
		bool m_merged;
		/// <summary>
		/// True while rollers are turned from code, so their selection events are not taken as user
		/// input.
		/// </summary>
		bool m_updating;
		/// <summary>
		/// One letter per roller, in the pattern's order, without duplicates.
		/// </summary>
		readonly List<char> m_parts = new List<char>();

		public UIDateTimeRoller()
		{
		}

		public DateTimePickerFormat Format
		{
			get { return m_format; }
			set { if (m_format != value) { m_format = value; InitializeComponent(); } }
		}

		public string CustomFormat
		{
			get { return m_customFormat; }
			set { m_customFormat = value ?? string.Empty; if (m_format == DateTimePickerFormat.Custom) InitializeComponent(); }
		}

		public DateTimeFormatInfo DateTimeFormatInfo
		{
			get { return m_info; }
			set { m_info = value ?? DateTimeFormatInfo.CurrentInfo; InitializeComponent(); }
		}

		/// <summary>Day and month on one roller.</summary>
		public bool EnableMergedDayMonthRoller
		{
			get { return m_merged; }
			set { if (m_merged != value) { m_merged = value; InitializeComponent(); } }
		}

		public int MinuteInterval
		{
			get { return m_minuteInterval; }
			set { m_minuteInterval = Math.Max(1, Math.Min(30, value)); InitializeComponent(); }
		}

		public DateTime MinDate { get { return m_min; } set { m_min = value; InitializeComponent(); } }
		public DateTime MaxDate { get { return m_max; } set { m_max = value; InitializeComponent(); } }
		Color m_saturday, m_sunday, m_default;
		/// <summary>
		/// One label template per colour, shared by all days of that colour; disposed and cleared
		/// whenever the rollers are rebuilt.
		/// </summary>
		readonly Dictionary<Color, UIControl> m_dayTemplates = new Dictionary<Color, UIControl>();

		/// <summary>Colour of Saturdays on the day roller (transparent: none).</summary>
		public Color SaturdayColor { get { return m_saturday; } set { m_saturday = value; Invalidate(); } }
		public Color SundayColor { get { return m_sunday; } set { m_sunday = value; Invalidate(); } }
		/// <summary>Colour of today on the day roller (transparent: none).</summary>
		public Color DefaultValueColor { get { return m_default; } set { m_default = value; Invalidate(); } }

		/// <summary>
		/// The selected item and indexes outside the month keep the roller's own template. Today's
		/// colour, when not transparent, wins over the weekday colour. Example: with a red Saturday
		/// colour, index 5 gets the red label when the 6th of the current month is a Saturday.
		/// </summary>
		void OnSelectDayTemplate(object sender, SelectTemplateEventArgs e)
		{
			UIRoller r = e.Container as UIRoller;
			int days = DateTime.DaysInMonth(m_value.Year, m_value.Month);
			if (r == null || e.ItemIndex == r.SelectedIndex || e.ItemIndex < 0 || e.ItemIndex >= days)
				return;
			DateTime d = new DateTime(m_value.Year, m_value.Month, e.ItemIndex + 1);
			Color c = d == DateTime.Today && m_default.A != 0 ? m_default
				: d.DayOfWeek == DayOfWeek.Saturday ? m_saturday : d.DayOfWeek == DayOfWeek.Sunday ? m_sunday : Color.Empty;
			if (c.A == 0)
				return;
			UIControl t;
			if (!m_dayTemplates.TryGetValue(c, out t))
			{
				UIControl n = r.DataTemplate;
				// Copies font, alignment, padding and layout from the roller's own template, so
				// only the colour differs.
				UILabel l = new UILabel { AutoSize = false, WordWrap = false, Font = n.Font, ForeColor = c, TextAlignment = n.TextAlignment, Padding = n.Padding };
				l.Layout = n.Layout;
				l.SetFlags(ElementInternalFlags.TransparentMouse, true);
				// Binds Text so each item's string is shown through this template.
				l.DataBindings.Add("Text", null);
				l.RegisterAsTemplate(r);
				m_dayTemplates[c] = t = l;
			}
			e.UIControl = t;
		}

		/// <summary>True when the rollers pick a time only.</summary>
		public bool IsTimeControl
		{
			get { return m_rollerType == RollerType.TimeRoller; }
		}

		public DateTime Value
		{
			get { return m_value; }
			set { Set(value, 0); }
		}

		/// <summary>Sets the value, kept between MinDate and MaxDate, and turns the rollers to it.</summary>
		public void Set(DateTime value, int flags)
		{
			if (value < m_min) value = m_min;
			if (value > m_max) value = m_max;
			bool changed = m_value != value;
			m_value = value;
			// Turns the rollers even when the value did not change, so they always match it.
			ShowValue();
			// Listeners such as the drop-down title follow a value set from code too.
			if (changed && !m_updating)
				base.OnSelectionChanged(EventArgs.Empty);
		}

		string Pattern
		{
			get
			{
				switch (m_format)
				{
					case DateTimePickerFormat.Time: return m_info.ShortTimePattern;
					case DateTimePickerFormat.Short: return m_info.ShortDatePattern;
					// An empty custom format falls back to the long date pattern.
					case DateTimePickerFormat.Custom: return m_customFormat.Length > 0 ? m_customFormat : m_info.LongDatePattern;
					default: return m_info.LongDatePattern;
				}
			}
		}

		/// <summary>Builds one roller per part of the format, in the format's order.</summary>
		public void InitializeComponent()
		{
			m_parts.Clear();
			foreach (char c in Pattern)
			{
				char p = c == 'd' ? 'd' : c == 'M' ? 'M' : c == 'y' ? 'y' : (c == 'H' || c == 'h') ? 'H' : c == 'm' ? 'm' : '\0';
				if (p == 'd' && Pattern.Contains("dddd") && !Pattern.Replace("dddd", "").Contains("d"))
					continue;
				if (p != '\0' && !m_parts.Contains(p))
					m_parts.Add(p);
			}
			if (m_merged && m_parts.Contains('d') && m_parts.Contains('M'))
				m_parts.Remove('M');
			m_rollerType = (m_parts.Contains('H') || m_parts.Contains('m')) && !m_parts.Contains('d') && !m_parts.Contains('y') ? RollerType.TimeRoller
				: (m_parts.Contains('H') || m_parts.Contains('m')) ? RollerType.DateRoller | RollerType.TimeRoller : RollerType.DateRoller;
			m_updating = true;
			try
			{
				while (Rollers.Count > Math.Max(0, m_parts.Count))
					Rollers.Remove(Rollers[Rollers.Count - 1]);
				while (Rollers.Count < m_parts.Count)
					Rollers.Add(new UIRoller());
				foreach (UIControl t in m_dayTemplates.Values)
					t.Dispose();
				m_dayTemplates.Clear();
				for (int i = 0; i < m_parts.Count; i++)
				{
					Rollers[i].DataSource = Items(m_parts[i]);
					Rollers[i].DataTemplateSelector = null;
					if (m_parts[i] == 'd')
					{
						DataTemplateSelector s = new DataTemplateSelector();
						s.SelectTamplate += OnSelectDayTemplate;
						Rollers[i].DataTemplateSelector = s;
					}
				}
			}
			finally
			{
				m_updating = false;
			}
			ShowValue();
		}

		List<string> Items(char part)
		{
			List<string> l = new List<string>();
			switch (part)
			{
				case 'd':
					// The number of day items follows the current month; ShowValue refills the
					// list when the month's length changes.
					int days = DateTime.DaysInMonth(m_value.Year, m_value.Month);
					for (int d = 1; d <= days; d++)
						l.Add(m_merged ? new DateTime(m_value.Year, m_value.Month, d).ToString("ddd d MMM", m_info) : d.ToString());
					break;
				case 'M':
					for (int m = 0; m < 12; m++)
						l.Add(m_info.AbbreviatedMonthNames[m]);
					break;
				case 'y':
					// Index 0 is MinDate's year; IndexOf and OnSelectionChanged use the same
					// offset, so a year 50 after MinDate's is at index 50.
					for (int y = m_min.Year; y <= m_max.Year; y++)
						l.Add(y.ToString());
					break;
				case 'H':
					for (int h = 0; h < 24; h++)
						l.Add(h.ToString("00"));
					break;
				case 'm':
					// Example: interval 15 gives 00, 15, 30 and 45, and IndexOf maps minute 37 to
					// 37/15 = 2, showing 30.
					for (int m = 0; m < 60; m += m_minuteInterval)
						l.Add(m.ToString("00"));
					break;
			}
			return l;
		}

		int IndexOf(char part)
		{
			switch (part)
			{
				case 'd': return m_value.Day - 1;
				case 'M': return m_value.Month - 1;
				case 'y': return m_value.Year - m_min.Year;
				case 'H': return m_value.Hour;
				// Only 'm' reaches here, since the other letters have their own cases.
				default: return m_value.Minute / m_minuteInterval;
			}
		}

		void ShowValue()
		{
			m_updating = true;
			try
			{
				for (int i = 0; i < m_parts.Count && i < Rollers.Count; i++)
				{
					// Refilled when the day count no longer matches, so a new month shows the
					// right number of days before the index is selected.
					if (m_parts[i] == 'd' && Rollers[i].DataObjectCount != DateTime.DaysInMonth(m_value.Year, m_value.Month))
						Rollers[i].DataSource = Items('d');
					Rollers[i].Select(IndexOf(m_parts[i]), true, 0);
				}
			}
			finally
			{
				m_updating = false;
			}
			Invalidate();
		}

		/// <summary>Takes the value the rollers now show; turning them from code raises nothing.</summary>
		protected override void OnSelectionChanged(EventArgs e)
		{
			// Turning from code keeps m_value unchanged and raises nothing here.
			if (m_updating)
				return;
			int year = m_value.Year, month = m_value.Month, day = m_value.Day, hour = m_value.Hour, minute = m_value.Minute;
			for (int i = 0; i < m_parts.Count && i < Rollers.Count; i++)
			{
				// An index below 0 is taken as the first item.
				int s = Math.Max(0, Rollers[i].SelectedIndex);
				switch (m_parts[i])
				{
					case 'd': day = s + 1; break;
					case 'M': month = s + 1; break;
					case 'y': year = m_min.Year + s; break;
					case 'H': hour = s; break;
					case 'm': minute = s * m_minuteInterval; break;
				}
			}
			// Example: day 31 with the month turned to April becomes 30, so the constructor does
			// not throw.
			day = Math.Min(day, DateTime.DaysInMonth(year, month));
			// Seconds are dropped.
			m_value = new DateTime(year, month, day, hour, minute, 0);
			// A value outside the range is passed to Set, which clamps it and turns the rollers
			// back.
			if (m_value < m_min || m_value > m_max)
				Set(m_value, 0);
			base.OnSelectionChanged(e);
		}
	}

	/// <summary>
	/// The always visible part of a date-time picker: the picker's value as text, shown selected while it
	/// is being edited, with Saturdays and Sundays in their own colours.
	/// </summary>
	public class UIDateTimeLabel : UILabel
	{
		readonly UIDateTimePicker m_owner;
		/// <summary>
		/// True between GoToEditMode and CancelSelection.
		/// </summary>
		bool m_selected;

		public UIDateTimeLabel(UIDateTimePicker owner)
		{
			m_owner = owner;
			SelectedBackColor = SystemColors.Highlight;
			SelectedForeColor = SystemColors.HighlightText;
			TextAlignment = Renvaren.Drawing.Alignment.MiddleLeft;
		}

		public Color SelectedBackColor { get; set; }
		public Color SelectedForeColor { get; set; }
		public Color SaturdayColor { get; set; }
		public Color SundayColor { get; set; }

		internal void GoToEditMode()
		{
			m_selected = true;
			Invalidate();
		}

		internal void CancelSelection()
		{
			if (m_selected)
			{
				m_selected = false;
				Invalidate();
			}
		}

		protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
		{
			Color fore = Color.Empty;
			// The selection colour wins; weekday colours apply only when the owner has a value and
			// the colour is not transparent.
			if (m_selected)
			{
				using (SolidBrush b = new SolidBrush(SelectedBackColor))
					e.Graphics.FillRectangle(b, rect);
				fore = SelectedForeColor;
			}
			else if (!m_owner.IsNone && m_owner.Value.DayOfWeek == DayOfWeek.Saturday && SaturdayColor.A != 0)
				fore = SaturdayColor;
			else if (!m_owner.IsNone && m_owner.Value.DayOfWeek == DayOfWeek.Sunday && SundayColor.A != 0)
				fore = SundayColor;
			string text = m_owner.ToString();
			// With no colour chosen the label's normal drawing is used.
			if (fore.IsEmpty)
				DrawString(e.Graphics, text, rect);
			else
				using (SolidBrush b = new SolidBrush(fore))
					DrawString(e.Graphics, text, rect, b);
		}
	}
}
