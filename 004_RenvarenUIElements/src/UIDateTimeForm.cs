/*
 * Hosts a date/time roller as the content of a popup form and keeps the committed value in
 * m_value, separate from what the roller currently shows. Settings such as format, custom format
 * and merged rollers are cached in fields: CreateContentElement builds the roller from them, and
 * the setters forward changes once the roller exists. The value goes into the roller on
 * initialization, on Value assignment and when the form is shown again. It comes back from the
 * roller on selection changes, outside clicks, and presses of the Today/Now or OK buttons. With
 * the OK/Cancel layouts, roller changes stay uncommitted until OK is pressed. The title bar text
 * follows the mode resolved by TitleModeInternal and is refreshed when the selection changes.
 */
using System.Windows.Forms;
using System;

namespace Renvaren.UIElements
{
	[System.ComponentModel.DesignTimeVisible(false)]
	public class UIDateTimeForm: UIBaseForm, IDateTimeElement
	{
		/// <summary>
		/// Date that the Today/Now button jumps to, but only while m_bTodayChanged is set;
		/// otherwise TodayDate reads the clock.
		/// </summary>
		System.DateTime m_today = DateTime.Today;
		/// <summary>
		/// Set by the TodayDate setter whenever the assigned value differs from DateTime.Today.
		/// </summary>
		bool m_bTodayChanged = false;
		private DateTimePickerFormat m_format = DateTimePickerFormat.Long;
		/// <summary>
		/// Set by the None button; cleared by a roller selection change (outside the OK layouts),
		/// by Today/Now and by OK.
		/// </summary>
		bool m_IsNone = false;
		private bool m_enableMergedDayMonthRoller = false;
		private string m_customFormat = string.Empty;
		private string m_noneValueText = "None";
		DateTimeTitleMode m_dateTimeTitleMode = DateTimeTitleMode.Default;
		DateTimeButtons m_btnType = DateTimeButtons.Default;
		/// <summary>
		/// Custom titles are formatted with argument 0 = DateTime.Now and argument 1 = the roller
		/// value, so "{1}" shows only the roller value.
		/// </summary>
		string m_dateTimeTitleFormat = "{1}";
		/// <summary>
		/// Committed value, which can differ from the roller while an OK/Cancel layout waits for
		/// OK.
		/// </summary>
		DateTime m_value = DateTime.Now;
		/// <summary>
		/// Remembers that ShowNone was set to true, so OnInitializeComponent can pick the None
		/// layout again once the initialized roller knows whether it is a time control; the
		/// FormButtons setter clears it so an explicit layout is kept.
		/// </summary>
		bool m_bInitShowNone = false;

		public UIDateTimeForm()
		{
		}

		/// <summary>
		/// Gets or sets the format of the roller to display.
		/// </summary>
		public DateTimePickerFormat Format
		{
			get
			{
				return m_format;
			}

			set
			{
				if (m_format != value)
				{
					m_format = value;
					// Before the content element exists the roller is null; CreateContentElement
					// copies Format into it later.
					if (DateTimeRoller != null)
					{
						DateTimeRoller.Format = m_format;
					}
				}
			}
		}

		/// <summary>
		/// sets the customformat which will be used for the custom format
		/// </summary>
		[System.ComponentModel.DefaultValue("")]
		public string CustomFormat
		{
			get
			{
				return m_customFormat;
			}

			set
			{
				if (value != m_customFormat)
				{
					m_customFormat = value;
					// Clearing the text while the format is Custom falls back to Long; otherwise
					// the assignment switches the format to Custom, e.g. "HH:mm" gives Format ==
					// Custom.
					if (string.IsNullOrEmpty(m_customFormat) && m_format == DateTimePickerFormat.Custom)
					{
						Format = DateTimePickerFormat.Long;
					}
					else
					{
						Format = DateTimePickerFormat.Custom;
					}

					// The roller only receives the text when the resulting format is Custom.
					if (DateTimeRoller != null && Format == DateTimePickerFormat.Custom)
					{
						DateTimeRoller.CustomFormat = m_customFormat;
					}
				}
			}

		}

		/// <summary>
		/// should the day and month be mereged into one roller
		/// </summary>
		public bool EnableMergedDayMonthRoller
		{
			get
			{
				return m_enableMergedDayMonthRoller;
			}

			set
			{
				if (value != m_enableMergedDayMonthRoller)
				{
					m_enableMergedDayMonthRoller = value;
					if (DateTimeRoller != null)
					{
						DateTimeRoller.EnableMergedDayMonthRoller = value;
					}
				}
			}
		}

		/// <summary>
		/// Gets or sets the DateTimeFormatInfo to use as the basis.
		/// </summary>
		public System.Globalization.DateTimeFormatInfo DateTimeFormatInfo
		{
			get
			{
				// Reads and writes go straight to the roller with no cached copy, so they need the
				// content element to exist.
				return DateTimeRoller.DateTimeFormatInfo;
			}
			set
			{
				DateTimeRoller.DateTimeFormatInfo = value;
			}
		}

		/// <summary>
		/// Gets or (sets) the text on the None button.
		/// </summary>
		public string NoneValueText
		{
			get
			{
				return m_noneValueText;
			}
			set
			{
				// The text is only read when the button bar is built, so a change after
				// initialization shows once the buttons are rebuilt through FormButtons or
				// ShowNone.
				m_noneValueText = value;
			}
		}

		/// <summary>
		/// Gets or sets the mode of the title tooltip.
		/// </summary>
		public DateTimeTitleMode TitleMode
		{
			get
			{
				return m_dateTimeTitleMode;
			}
			set
			{
				if (m_dateTimeTitleMode != value)
				{
					m_dateTimeTitleMode = value;
					// Before initialization the mode is only stored; OnInitializeComponent applies
					// it.
					if (IsInitialized)
					{
						if (TitleModeInternal != DateTimeTitleMode.None)
						{
							Title.Text = TitleText;
							ShowTitleBar(true);
						}
						else
						{
							ShowTitleBar(false);
						}
					}
					Invalidate();
				}
			}
		}

		public DateTimeButtons FormButtons
		{
			get
			{
				return m_btnType;
			}
			set
			{
				if (m_btnType != value)
				{
					// Clearing the flag keeps OnInitializeComponent from replacing this explicit
					// layout with a None layout.
					m_bInitShowNone = false;
					m_btnType = value;
					if (IsInitialized)
					{
						// The bar is emptied and rebuilt from m_btnType, then Rearrange lays the
						// form out again for the new button set.
						ButtonBar.RemoveButtons();
						OnInitializeButtonBar(ButtonBar);
						Rearrange();
					}
				}
			}
		}

		private DateTimeTitleMode TitleModeInternal
		{
			get
			{
				// Default resolves to DayName for date rollers and to None for time rollers, so a
				// time-only picker shows no title bar by default.
				if (m_dateTimeTitleMode == DateTimeTitleMode.Default)
				{
					if (!this.DateTimeRoller.IsTimeControl)
						return DateTimeTitleMode.DayName;
					else
						return DateTimeTitleMode.None;
				}
				return m_dateTimeTitleMode;
			}
		}

		/// <summary>
		/// Gets or sets how the title is to be composed and displayed. 
		/// {0} represents the configurable parameter, {1} represents the non-configurable parameter
		/// </summary>
		public string TitleFormat
		{
			get
			{
				return m_dateTimeTitleFormat;
			}
			set
			{
				if (m_dateTimeTitleFormat != value)
				{
					m_dateTimeTitleFormat = value;
					// Title.Text is not reassigned here, so the new format shows when the title is
					// next set, on a selection change, a title mode change or initialization.
					Invalidate();
				}
			}
		}

		public string TitleText
		{
			get
			{
				switch (TitleModeInternal)
				{
					case DateTimeTitleMode.CurrentDate:
						// CurrentDate and CurrentTime read the clock when the text is built, so
						// the title does not update on its own as time passes.
						return System.DateTime.Now.ToLocalTime().ToLongDateString(); ;
					case DateTimeTitleMode.CurrentTime:
						return System.DateTime.Now.ToLocalTime().ToShortTimeString();
					case DateTimeTitleMode.DayName:
						// The "dddd" pattern gives the full day name of the roller value in the
						// current culture, e.g. Monday for a Monday date.
						return DateTimeRoller.Value.ToString("dddd");
					case DateTimeTitleMode.Custom:
						return string.Format(m_dateTimeTitleFormat, System.DateTime.Now, DateTimeRoller.Value);
				}
				// TitleMode None and any unlisted mode give an empty title.
				return string.Empty;
			}
		}

		/// <summary>
		/// The roller is initialized first, because the None layout choice and TitleModeInternal
		/// both read IsTimeControl; the committed value is pushed into the roller last.
		/// </summary>
		protected override void OnInitializeComponent()
		{
			this.DateTimeRoller.InitializeComponent();
			if (m_bInitShowNone)
				m_btnType = DateTimeRoller.IsTimeControl ? DateTimeButtons.Button_None : DateTimeButtons.Buttons_NoneToday;
			if (TitleModeInternal != DateTimeTitleMode.None)
			{
				Title.Text = TitleText;
				ShowTitleBar(true);
			}
			else
			{
				ShowTitleBar(false);
			}
			this.DateTimeRoller.Value = m_value;
		}

		/// <summary>
		/// Gets or sets None button visibility
		/// </summary>
		public bool ShowNone
		{
			get
			{
				// Visibility is derived from the button layout, with no separate flag.
				return (m_btnType == DateTimeButtons.Button_None || m_btnType == DateTimeButtons.Buttons_NoneToday);
			}
			set
			{
				if (ShowNone != value)
				{
					// True gives time rollers only a None button and date rollers None plus Today;
					// false returns to the Default layout.
					m_bInitShowNone = value;
					if (value)
						m_btnType = DateTimeRoller.IsTimeControl ? DateTimeButtons.Button_None : DateTimeButtons.Buttons_NoneToday;
					else
						m_btnType = DateTimeButtons.Default;
					if (IsInitialized)
					{
						this.ButtonBar.RemoveButtons();
						OnInitializeButtonBar(ButtonBar);
						Rearrange();
					}
				}
			}
		}

		protected override void OnInitializeButtonBar(UIBaseForm.UIFormButtons buttonBar)
		{
			bool timeControl = DateTimeRoller.IsTimeControl;
			// Custom1 is the Today/Now button and Custom2 the None button; OnButtonPressed
			// dispatches on these types.
			if (m_btnType == DateTimeButtons.Default)
			{
				// In the Default layout a date roller gets a Today button and a time roller gets
				// no button.
				if (!timeControl)
					buttonBar.AddButton(FormButtonsType.ButtonCustom1, timeControl ? "Now" : "Today", HAlignment.Center);
			}
			else
			{
				if (m_btnType == DateTimeButtons.Button_None)
					buttonBar.AddButton(FormButtonsType.ButtonCustom2, m_noneValueText, HAlignment.Center);
				else if (m_btnType == DateTimeButtons.Buttons_OKCancel)
				{
					buttonBar.AddButton(FormButtonsType.ButtonOK, "OK", HAlignment.Center);
					buttonBar.AddButton(FormButtonsType.ButtonCancel, "Cancel", HAlignment.Center);
				}
				else if (m_btnType == DateTimeButtons.Buttons_OKTodayCancel)
				{
					buttonBar.AddButton(FormButtonsType.ButtonOK, "OK", HAlignment.Left);
					buttonBar.AddButton(FormButtonsType.ButtonCustom1, timeControl ? "Now" : "Today", HAlignment.Center);
					buttonBar.AddButton(FormButtonsType.ButtonCancel, "Cancel", HAlignment.Right);
				}
				else if (m_btnType == DateTimeButtons.Buttons_NoneToday)
				{
					buttonBar.AddButton(FormButtonsType.ButtonCustom2, m_noneValueText, HAlignment.Center);
					buttonBar.AddButton(FormButtonsType.ButtonCustom1, timeControl ? "Now" : "Today", HAlignment.Center);
				}
			}
		}

		/// <summary>
		/// Cast of ContentElement, which CreateContentElement creates as a UIDateTimeRoller.
		/// </summary>
		public UIDateTimeRoller DateTimeRoller { get { return (UIDateTimeRoller)this.ContentElement; } }

		protected override UIControl CreateContentElement()
		{
			UIDateTimeRoller contentElement = new UIDateTimeRoller();
			contentElement.EnableMergedDayMonthRoller = m_enableMergedDayMonthRoller;
			contentElement.Name = "DateTimeContainer";
			contentElement.Format = Format;
			// Selection changes on the roller drive title refreshes, value commits and
			// ValueChanged.
			contentElement.SelectionChanged += new EventHandler(OnSelectionChanged);
			if (m_customFormat != null)
			{
				contentElement.CustomFormat = m_customFormat;
			}
			return contentElement;
		}


		public DateTime Value
		{
			get
			{
				return m_value;
			}
			set
			{
				m_value = value;
				// A child is used as the sign that the roller exists; before that the value is
				// only stored, and OnInitializeComponent applies it.
				if (Children.Count > 0)
				{
					DateTimeRoller.Value = m_value;
				}
			}
		}

		[System.ComponentModel.DesignerSerializationVisibility(
				System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		public bool IsNone
		{
			get
			{
				return m_IsNone;
			}
			set
			{
				m_IsNone = value;
			}
		}

		public DateTime TodayDate
		{
			get
			{
				if (m_bTodayChanged)
					return m_today;
				// A time roller jumps to the current date and time, a date roller to midnight
				// today.
				return ((this.DateTimeRoller.m_rollerType & UIDateTimeRoller.RollerType.TimeRoller) == UIDateTimeRoller.RollerType.TimeRoller) ? System.DateTime.Now : System.DateTime.Today;
			}
			set
			{
				// Assigning today's date clears the override, so TodayDate follows the clock
				// again.
				if (value != System.DateTime.Today)
					m_bTodayChanged = true;
				else
					m_bTodayChanged = false;
				if (value != m_today)
				{
					m_today = value;
					Invalidate();
				}
			}
		}

		internal void CloseUp()
		{
			if (DateTimeRoller != null)
				DateTimeRoller.StopScroll();
		}

		protected internal override void OnVisibleChanged(EventArgs e)
		{
			if (Visible && IsInitialized)
			{
				// Showing the form again restores the committed value, which discards roller
				// positions never confirmed with OK.
				this.DateTimeRoller.Value = m_value;
			}
			base.OnVisibleChanged(e);
		}


		public event EventHandler ValueChanged;

		void OnSelectionChanged(object sender, EventArgs e)
		{
			DateTimeTitleMode tm = TitleModeInternal;
			// Only DayName and Custom titles depend on the roller value, so only they are rebuilt.
			if (tm == DateTimeTitleMode.DayName || tm == DateTimeTitleMode.Custom)
				Title.Text = TitleText;
			// The OK layouts defer the commit until OK; every other layout commits each roller
			// change at once.
			if (m_btnType != DateTimeButtons.Buttons_OKCancel && m_btnType != DateTimeButtons.Buttons_OKTodayCancel)
			{
				m_IsNone = false;
				m_value = DateTimeRoller.Value;
			}
			// ValueChanged fires on every roller change, including uncommitted ones in the OK
			// layouts.
			if (ValueChanged != null)
			{
				ValueChanged.Invoke(this, e);
			}
		}

		private DateTime ValidateValue(DateTime val)
		{
			// Minutes are rounded down to a multiple of MinuteInterval, and seconds are left
			// alone; e.g. interval 15 at 10:37 gives 37 / 15 = 2, then 2 * 15 = 30, and
			// AddMinutes(-7) gives 10:30.
			if (DateTimeRoller.MinuteInterval > 1)
			{
				int minutes = val.Minute / DateTimeRoller.MinuteInterval;
				minutes *= DateTimeRoller.MinuteInterval;
				return val.AddMinutes(minutes - val.Minute);
			}
			return val;
		}

		protected override void OnButtonPressed(FormButtonPressedEventArgs e)
		{
			if (e.ButtonsType == FormButtonsType.ButtonCustom2)
			{
				// None only sets the flag and leaves m_value unchanged.
				m_IsNone = true;
			}
			else if (e.ButtonsType == FormButtonsType.ButtonCustom1)
			{
				m_IsNone = false;
				DateTimeRoller.Set(ValidateValue(TodayDate), 0);
				// The value is read back from the roller, so m_value matches what the roller ended
				// up showing.
				m_value = DateTimeRoller.Value;
			}
			else if (e.ButtonsType == FormButtonsType.ButtonOK)
			{
				m_IsNone = false;
				m_value = ValidateValue(DateTimeRoller.Value);
			}
			// Base handling runs after the state is updated, so its handlers see the new IsNone
			// and Value.
			base.OnButtonPressed(e);
		}

		public event EventHandler ClickOuside;
		protected internal override void OnClick(UIMouseEventArgs e)
		{
			// Outside the OK layouts, a click on a non-focusable element counts as a click outside
			// the roller and commits its value.
			if (m_btnType != DateTimeButtons.Buttons_OKTodayCancel && m_btnType != DateTimeButtons.Buttons_OKCancel)
			{
				UIElement e2 = e.m_element;
				if (!e2.IsFocusable)
				{
					OnClickOuside(EventArgs.Empty);
				}
			}
			base.OnClick(e);
		}

		internal void OnClickOuside(EventArgs e)
		{
			if (m_btnType != DateTimeButtons.Buttons_OKTodayCancel && m_btnType != DateTimeButtons.Buttons_OKCancel)
			{
				// Scrolling is stopped before the roller value is read, so the committed value is
				// the one the roller settles on.
				DateTimeRoller.StopScroll();
				m_value = DateTimeRoller.Value;
			}
			if (ClickOuside != null)
			{
				ClickOuside(this, e);
			}
		}
	}
}
