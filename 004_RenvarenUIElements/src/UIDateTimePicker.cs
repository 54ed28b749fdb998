/*
 * A drop-down date/time picker that keeps its own value, none flag, display format and custom
 * format string. It shows them through a content label and edits them in a UIDateTimeForm
 * drop-down. Most DropDown and Roller properties forward to that form, its roller or its button
 * bar, so they need the drop-down content to be a UIDateTimeForm. Before dropping down, the value
 * and none flag are copied into the form. Pressing OK, Today or None, or closing up, copies them
 * back through the Value and IsNone setters, which raise ValueChanged, and ToString builds the
 * shown text from Format.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Drawing;
using System.Globalization;
using System.Runtime.CompilerServices;

namespace Renvaren.UIElements
{
	public class UIDateTimePicker : UIBaseComboBox, IDateTimeElement
	{
		#region IDateTimeElement Members

		/// <summary>
		/// Does nothing unless the content element is a UIDateTimeLabel.
		/// </summary>
		public void GoToEditMode()
		{
			if (this.ContentElement is UIDateTimeLabel)
				((UIDateTimeLabel)this.ContentElement).GoToEditMode();
		}
		#endregion

		#region Events
		/// <summary>
		/// Backing delegate for ValueChanged. The add and remove accessors are marked Synchronized,
		/// so they lock the instance while changing it.
		/// </summary>
		private EventHandler m_valueChanged;
		public event EventHandler ValueChanged
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				this.m_valueChanged += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				this.m_valueChanged -= value;
			}
		}
		#endregion

		public UIDateTimePicker():base()
		{
			this.DropDownStyle = UIComboBoxStyle.DropDown;
		}

		/// <summary>
		/// Matches the constructor's default, so the style is serialized only when it is not
		/// DropDown.
		/// </summary>
		protected override bool ShouldSerializeDropDownStyle()
		{
			return this.DropDownStyle != UIComboBoxStyle.DropDown;
		}

		#region Public API

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIDateTimeForm DateTimeForm
		{
			get
			{
				// Returns null both when there is no drop-down content and when the content is
				// another kind of control.
				if (this.DropDownContent == null || !(this.DropDownContent is UIDateTimeForm))
					return null; 			
				return this.DropDownContent as UIDateTimeForm;
			}
			set
			{
				// Assigning the form already in place does nothing; otherwise ValueChanged is
				// raised after the swap even though Value is unchanged.
				if (this.DropDownContent != value)
				{
					this.DropDownContent = value;
					// A form handed in gets the same handlers as the one the picker makes.
					if (value != null)
					{
						value.ButtonPressed += OnButtonPressed;
						value.ClickOuside += OnClickOuside;
					}
					this.OnValueChanged();
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIDateTimeRoller DropDownRoller
		{
			// Returns the form's roller, which the Roller properties, MinuteInterval, MinDate and
			// MaxDate read and write.
			get { return this.DateTimeForm.DateTimeRoller; }
		}
			
		
		public DateTimeTitleMode DropDownTitleMode
		{
			get { return this.DateTimeForm.TitleMode; }
			set { this.DateTimeForm.TitleMode = value; }
		}

		/// <summary>
		/// Designer pair with ResetDropDownTitleMode: the mode is serialized only when it differs
		/// from DateTimeTitleMode.Default, and reset restores that value.
		/// </summary>
		protected virtual bool ShouldSerializeDropDownTitleMode()
		{
			return (this.DropDownTitleMode != DateTimeTitleMode.Default);
		}


		public virtual void ResetDropDownTitleMode()
		{
			this.DropDownTitleMode = DateTimeTitleMode.Default;
		}

		
		[DefaultValue("{1}")]
		public string DropDownTitleFormat
		{
			get { return this.DateTimeForm.TitleFormat; }
			set { this.DateTimeForm.TitleFormat = value; }
		}
	

		[DefaultValue("")]
		public string DropDownCustomFormat
		{
			get { return this.DateTimeForm.CustomFormat; }
			set { this.DateTimeForm.CustomFormat = value; }
		}
		
		/// <summary>
		/// Gets or sets the width in pixels of each drop down button.
		/// </summary>
		[DefaultValue(65)]
		public int DropDownButtonWidth
		{
			get { return this.DateTimeForm.ButtonBar.ButtonWidth; }
			set { this.DateTimeForm.ButtonBar.ButtonWidth = value; }
		}
		
		/// <summary>
		/// Gets or sets the drop down buttons.
		/// </summary>
		[DefaultValue(DateTimeButtons.Default)]
		public DateTimeButtons DropDownButtons
		{
			get { return this.DateTimeForm.FormButtons; }
			set { this.DateTimeForm.FormButtons = value; }
		}

		public Color DropDownBackColor
		{
			get { return this.DateTimeForm.BackColor; }
			set { this.DateTimeForm.BackColor = value; }
		}

		protected virtual bool ShouldSerializeDropDownBackColor()
		{
			return this.DateTimeForm.ShouldSerializeBackColor();
		}

		[DefaultValue(false)]
		public bool EnableMergedDayMonthRoller
		{
			get { return this.DateTimeForm.EnableMergedDayMonthRoller; }
			set { this.DateTimeForm.EnableMergedDayMonthRoller = value; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string DropDownTitleText
		{
			get { return this.DateTimeForm.TitleText; }
		}
		
		public Color RollerForeColor
		{
			get { return this.DropDownRoller.ForeColor; }
			set { this.DropDownRoller.ForeColor = value; }
		}

		protected virtual bool ShouldSerializeRollerForeColor()
		{
			return this.DropDownRoller.ShouldSerializeForeColor();
		}
		
		[DefaultValue("Tahoma, 17pt, style=Regular")]
		public Font RollerFont
		{
			get { return this.DropDownRoller.Font; }
			set { this.DropDownRoller.Font = value; }
		}

		[DefaultValue("FF4169E1")]
		public Color RollerDefaultValueColor
		{
			get { return this.DropDownRoller.DefaultValueColor; }
			set { this.DropDownRoller.DefaultValueColor = value; }
		}

		[DefaultValue("FFFFFF")]
		public Color RollerSelectedForeColor
		{
			get { return this.DropDownRoller.SelectedForeColor; }
			set { this.DropDownRoller.SelectedForeColor = value; }
		}

		[DefaultValue(5)]
		public int MinuteInterval
		{
			get { return this.DropDownRoller.MinuteInterval; }
			set { this.DropDownRoller.MinuteInterval = value; }
		}

		[DefaultValue("None")]
		public string NoneText
		{
			get
			{
				// Reading has a side effect: an empty caption on the ButtonCustom2 button is
				// replaced with "None" and written back to the button. The setter has no fallback,
				// so assigning "" stores "" until the next read turns it into "None".
				UIButton temp = this.DateTimeForm.ButtonBar.Button(FormButtonsType.ButtonCustom2);
				if (temp != null)
				{
					//"None"
					if (string.IsNullOrEmpty(temp.Text)) temp.Text = "None";
				}
				return temp.Text;
			}
			set
			{
				this.DateTimeForm.ButtonBar.Button(FormButtonsType.ButtonCustom2).Text = value;
			}
		}

		[DefaultValue("Today")]
		public string TodayText
		{
			get 
			{
				// Same fallback as NoneText, applied to the ButtonCustom1 button with the text
				// "Today".
				UIButton temp = this.DateTimeForm.ButtonBar.Button(FormButtonsType.ButtonCustom1);
				if (temp != null)
				{
					//"Today"
					if (string.IsNullOrEmpty(temp.Text)) temp.Text = "Today";
				}
				return temp.Text;
			}
			set
			{
				this.DateTimeForm.ButtonBar.Button(FormButtonsType.ButtonCustom1).Text = value; 
			}
		}

		[Obsolete( "Use property \"DropDownButtons\" instead of \"ShowNone\" ")]
		[XmlIgnore]
		public bool ShowNone
		{
			get { return this.DateTimeForm.ShowNone; }
			set { this.DateTimeForm.ShowNone = value; }
		}

		[DefaultValue("None")]
		public string NoneValueText
		{
			get { return this.DateTimeForm.NoneValueText; }
			set { this.DateTimeForm.NoneValueText = value; }
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public UIControl DateTimeLabel
		{
			// Returns whatever control is the content element, not only a UIDateTimeLabel; setting
			// it replaces the content element.
			get
			{
				UIControl control = this.ContentElement;
				if (control == null)
					return null;
				return control;
			}
			set
			{
				this.ContentElement = value;
			}
		}

		/// <summary>
		/// Gets or sets the format of the date and time displayed in the control.
		/// </summary>
		[DefaultValue(DateTimePickerFormat.Long)]
		public DateTimePickerFormat Format
		{
			get
			{
				return this.m_format;
			}
			set
			{
				// Only a real change redraws and syncs. The form follows only if its format still
				// equals the old picker format. For example, with the picker and the form both
				// Long, setting Short makes both Short; if the form was Time instead, it stays
				// Time.
				if (this.m_format != value)
				{
					DateTimePickerFormat oldFormat = this.m_format;
					this.m_format = value;
					Invalidate();

					UIDateTimeForm dtForm = DateTimeForm;
					if (dtForm != null && oldFormat == dtForm.Format)
						dtForm.Format = m_format;
				}
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override string Text
		{
			// The text always comes from ToString, which gives the formatted Value or the none
			// text; whatever is written to base.Text is not read back here.
			get
			{
				return this.ToString();
			}
			set
			{
				base.Text = value;
			}
		}

		/// <summary>
		/// Gets or sets the custom date/time format string.
		/// </summary>
		/// <remarks>Whenever the <see cref="CustomFormat"/> is set a non empty string <see cref="Format"/> is automatically set to <see cref="DateTimePickerFormat.Custom"/> enumerator.
		/// If you assign empty string (the default) to it and <see cref="Format"/> is set to <see cref="DateTimePickerFormat.Custom"/> the value is changed to <see cref="DateTimePickerFormat.Long"/> enumerator.</remarks>
		/// <seealso cref="DateTimePickerFormat.Custom"/>
		///  <seealso cref="Format"/>
		[DefaultValue("")]
		public string CustomFormat
		{
			get
			{
				return m_customFormat;
			}
			set
			{
				// Runs even for the same string when Format is not Custom, so reassigning "yyyy"
				// while Format is Short switches Format to Custom. m_format is written directly,
				// bypassing the Format setter's push to the form.
				if (value != m_customFormat || m_format != DateTimePickerFormat.Custom)
				{
					string oldFormat = m_customFormat;
					m_customFormat = value;
					// An empty string leaves Long, Short and Time as they are.
					if (string.IsNullOrEmpty(m_customFormat) && m_format == DateTimePickerFormat.Custom)
					{
						// default back to long format if custom is empty and format is custom
						m_format = DateTimePickerFormat.Long;
					}
					else if (!string.IsNullOrEmpty(m_customFormat))
					{
						m_format = DateTimePickerFormat.Custom;
					}
					Invalidate();

					// The form's custom format is replaced only while the picker is Custom and the
					// form still holds the old string.
					if (m_format == DateTimePickerFormat.Custom)
					{
						UIDateTimeForm dtForm = DateTimeForm;
						if (dtForm != null && string.Compare(oldFormat, dtForm.CustomFormat) == 0)
							dtForm.CustomFormat = m_customFormat;
					}
				}
			}
		}

		[DefaultValue(false)]
		public bool IsNone
		{
			get { return this._IsNone; }
			set
			{
				// On a change, the label's text is refreshed from ToString, which shows
				// NoneValueText while none, and then ValueChanged is raised.
				if (this._IsNone != value)
				{
					this._IsNone = value;
					UIControl dtControl = this.DateTimeLabel;
					if (dtControl != null)
						dtControl.Text = this.ToString();
					this.OnValueChanged();
				}
			}
		}

		[XmlIgnore]
		public DateTime Value
		{
			get
			{
				return this._DateTime;
			}
			set
			{
				// A new date raises ValueChanged here only when not none; the trailing IsNone =
				// false raises it if the picker was none. For example, when none, a new date is
				// silent here, and IsNone then raises one event and refreshes the label. Assigning
				// even the same date clears the none state.
				if (this._DateTime != value)
				{
					this._DateTime = value;
					if (!this.IsNone)
						this.OnValueChanged();
					this.Invalidate();
				}
				this.IsNone = false;
			}
		}

		/// <summary>
		/// Gets or sets the maximum allowable value. The user will not be able to enter a date later than this date.
		/// </summary>
		[DefaultValue("12/31/2050 00:00:00")]
		public DateTime MaxDate
		{
			get { return this.DateTimeForm.DateTimeRoller.MaxDate; }
			set { this.DateTimeForm.DateTimeRoller.MaxDate = value; }
		}

		/// <summary>
		/// Gets or sets the minimum allowable value. The user will not be able to enter a date earlier than this date.
		/// </summary>
		[DefaultValue("01/01/1900 00:00:00")]
		public DateTime MinDate
		{
			get { return this.DateTimeForm.DateTimeRoller.MinDate; }
			set { this.DateTimeForm.DateTimeRoller.MinDate = value; }
		}

		[DefaultValue("Highlight")]
		public Color SelectedBackColor
		{
			get
			{
				// Falls back to Color.Transparent when the content element is not a
				// UIDateTimeLabel, and the setter then does nothing; SelectedForeColor,
				// SaturdayColor and SundayColor work the same way.
				if (!(this.ContentElement is UIDateTimeLabel))
					return Color.Transparent;
				return ((UIDateTimeLabel)this.ContentElement).SelectedBackColor;
			}
			set
			{
				if (this.ContentElement is UIDateTimeLabel)
					((UIDateTimeLabel)this.ContentElement).SelectedBackColor = value;
			}
		}

		[DefaultValue("HighlightText")]
		public Color SelectedForeColor
		{
			get
			{
				if (!(this.ContentElement is UIDateTimeLabel))
					return Color.Transparent;
				return ((UIDateTimeLabel)this.ContentElement).SelectedForeColor;
			}
			set
			{
				if (this.ContentElement is UIDateTimeLabel)
					((UIDateTimeLabel)this.ContentElement).SelectedForeColor = value;
			}
		}
		
		[DefaultValue("FFFFFF")]
		public Color SaturdayColor
		{
			get
			{
				if (!(this.ContentElement is UIDateTimeLabel))
					return Color.Transparent;
				return ((UIDateTimeLabel)this.ContentElement).SaturdayColor;
			}
			set
			{
				if (this.ContentElement is UIDateTimeLabel)
					((UIDateTimeLabel)this.ContentElement).SaturdayColor = value;
			}
		}

		[DefaultValue("FFFFFF")]
		public Color SundayColor
		{
			get
			{
				if (!(this.ContentElement is UIDateTimeLabel))
					return Color.Transparent;
				return ((UIDateTimeLabel)this.ContentElement).SundayColor;
			}
			set
			{
				if (this.ContentElement is UIDateTimeLabel)
					((UIDateTimeLabel)this.ContentElement).SundayColor = value;
			}
		}

		[DefaultValue("FFFFFF")]
		public Color RollerSaturdayColor
		{
			get { return this.DateTimeForm.DateTimeRoller.SaturdayColor; }
			set { this.DateTimeForm.DateTimeRoller.SaturdayColor = value; }
		}
		
		[DefaultValue("FFFFFF")]
		public Color RollerSundayColor
		{
			get { return this.DateTimeForm.DateTimeRoller.SundayColor; }
			set { this.DateTimeForm.DateTimeRoller.SundayColor = value; }
		}

		/// <summary>
		/// gets or sets information about the format of date and time values.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public DateTimeFormatInfo DateTimeFormatInfo
		{
			// ToString uses this only for the Custom format; the setter also passes it to the
			// form.
			get
			{
				return _DateTimeFormat;
			}
			set
			{
				_DateTimeFormat = value;
				DateTimeForm.DateTimeFormatInfo = value;
			}
		}	
		#endregion	

		#region Protected Metthods
		protected override UIControl CreateContentElement()
		{
			// The label starts out showing ToString, which with the defaults is the construction
			// time in Long format.
			return new UIDateTimeLabel(this) { Layout = new ElementLayout(0, 0, ArrowElement.Width, 0), Text = this.ToString() };
		}
		
		protected override UIControl CreateDropDownContent()
		{
			// The new form starts with the picker's Format and CustomFormat, the state that the
			// Format and CustomFormat setters later compare against before syncing it.
			UIDateTimeForm result = new UIDateTimeForm(){ Format = this.Format, CustomFormat = this.CustomFormat};
			result.ButtonPressed += OnButtonPressed;
			result.ClickOuside += OnClickOuside;
			return result;
		}

		/// <summary>
		/// A mouse press outside the drop-down closes it.
		/// </summary>
		protected override void OnMouseDownOutsideDropDown(MouseEventArgs e)
		{
			UIDateTimeForm test = new UIDateTimeForm();
			if (test != null)
			{
				test.OnClickOuside(EventArgs.Empty);
			}
			this.DroppedDown = false;
		}

		private void OnClickOuside(object sender, EventArgs e)
		{
			this.DroppedDown = false;          
		}


		private void OnButtonPressed(object sender, FormButtonPressedEventArgs e)
		{
			UIDateTimeForm form = this.DateTimeForm;
			if (form == null)
				return;
			
			// Cancel only closes. Today and OK set IsNone and Value in opposite orders. Starting
			// from none with a new date, Today sets Value silently and its IsNone = false raises
			// one ValueChanged, while OK clears IsNone first (one event) and then sets Value (a
			// second event).
			switch (e.ButtonsType)
			{ 
				case FormButtonsType.ButtonCustom2 : //None
					this.IsNone = true;
					this.DroppedDown = false;
					break;
				case FormButtonsType.ButtonCancel:
					this.DroppedDown = false;
					break;
				case FormButtonsType.ButtonCustom1 ://Today
					this.Value = form.Value; //Get day value from Rollers
					this.IsNone = false;
					this.DroppedDown = false;
					break;
				case FormButtonsType.ButtonOK:
					this.IsNone = false;
					this.Value = form.Value; //Get day value from Rollers
					this.DroppedDown = false;
					break;
			}
		}

		public override string ToString()
		{
			// A none picker shows NoneValueText whatever the Format. Long, Short and Time use the
			// current culture's DateTime helpers. Custom uses m_customFormat with
			// DateTimeFormatInfo, so "HH:mm" at 9:05 gives "09:05". Any other Format yields an
			// empty string.
			if (this.IsNone)
				return this.DateTimeForm.NoneValueText;
			
			switch (this.Format)
			{ 
				case DateTimePickerFormat.Long:
					return this._DateTime.ToLongDateString();
				case DateTimePickerFormat.Short:
					return this._DateTime.ToShortDateString();
				case DateTimePickerFormat.Time:
					return this._DateTime.ToShortTimeString();
				case DateTimePickerFormat.Custom:
					return this._DateTime.ToString(m_customFormat, this.DateTimeFormatInfo);
				default:
					return string.Empty;
			}
		}

		#endregion

		#region Private Functions
		protected override void OnDropDownStyleChanged()
		{
			// The label's TransparentMouse flag follows the style: it is passed true for
			// DropDownList and false otherwise.
			this.ContentElement.SetFlags(ElementInternalFlags.TransparentMouse, this.DropDownStyle == UIComboBoxStyle.DropDownList);
		}

		protected override void OnDroppingDown(System.ComponentModel.CancelEventArgs args)
		{
			UIDateTimeForm dtForm = this.DateTimeForm;
			if (dtForm != null)
			{
				// The form is loaded with the value and none state before InitializeComponent and
				// is then sized. A form narrower than the picker is widened to it, so a minimal
				// width of 200 with a picker 240 wide gives 240 by the minimal height. The roller
				// is initialized after this resize.
				dtForm.Value = this.Value;
				dtForm.IsNone = this.IsNone;

				dtForm.InitializeComponent(Size.Empty);
				dtForm.DateTimeRoller.Focus();

				Size s = dtForm.MinimalFormSize;
				if (s.Width < this.Width)
					dtForm.Size = new Size(this.Width, dtForm.MinimalFormSize.Height);
				dtForm.DateTimeRoller.InitializeComponent();
			}
			if (this.ContentElement is UIDateTimeLabel)
				((UIDateTimeLabel)this.ContentElement).CancelSelection();
			base.OnDroppingDown(args);
		}

		protected override void OnCloseUp(EventArgs args)
		{
			UIDateTimeForm dtForm = this.DateTimeForm;
			if (dtForm != null)
			{
				// The form's date is copied back only when it is not none, so choosing None keeps
				// the last date stored; IsNone is then taken from the form.
				dtForm.CloseUp();
				if (!dtForm.IsNone)
				{
					this.Value = dtForm.Value;
				}
				this.IsNone = dtForm.IsNone;
			}
			base.OnCloseUp(args);
		}

		protected internal override void OnLostFocus()
		{
			if (this.ContentElement is UIDateTimeLabel)
				((UIDateTimeLabel)this.ContentElement).CancelSelection();
			base.OnLostFocus();
		}

		protected virtual void OnValueChanged()
		{
			if (this.m_valueChanged != null)
			{
				this.m_valueChanged(this, EventArgs.Empty);
			}
		}	
		#endregion

		#region Private variables
		private bool _IsNone = false;
		private DateTime _DateTime = DateTime.Now;
		/// <summary>
		/// Captures the current culture's format info when the picker is constructed; later culture
		/// changes take effect only if DateTimeFormatInfo is reassigned.
		/// </summary>
		private DateTimeFormatInfo _DateTimeFormat = DateTimeFormatInfo.CurrentInfo;
		private DateTimePickerFormat m_format = DateTimePickerFormat.Long;
		private string m_customFormat = string.Empty;
		#endregion 		
	}
}
