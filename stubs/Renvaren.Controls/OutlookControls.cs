// Stand-in for the outside Renvaren.Controls.OutlookControls namespace: a flat coloured button and a date-time picker,
// built on the desktop WinForms Button and DateTimePicker.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.Controls.OutlookControls
{
    /// <summary>A flat button with a coloured border; the border takes PressedBorderColor while pressed.</summary>
    public class ImageButton : Button
    {
        /// <summary>The look of the button's outline; every style draws the same flat frame here.</summary>
        public enum ButtonType
        {
            RoundCorners, Bordered, Button, Caption, Color, Ellipsis, FadeText, FlatWithText, Framed, OK, Pill, Rectangle, Roll,
            RoundMedium, Rounded, RoundedRectangle, Solid, Square, Style3D, Tab, ToggleButton
        }

        private Color borderColor = System.Drawing.Color.Black;

        public ImageButton()
        {
            FlatStyle = FlatStyle.Flat;
            FlatAppearance.BorderColor = borderColor;
            UseVisualStyleBackColor = false;
        }

        public ButtonType ButtonStyle { get; set; }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; FlatAppearance.BorderColor = value; } }
        public Color PressedBorderColor { get; set; }

        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            if (PressedBorderColor.A > 0) FlatAppearance.BorderColor = PressedBorderColor;
            base.OnMouseDown(mevent);
        }

        protected override void OnMouseUp(MouseEventArgs mevent)
        {
            FlatAppearance.BorderColor = borderColor;
            base.OnMouseUp(mevent);
        }
    }

    /// <summary>A date and time picker; the calendar colours and sizes are kept only.</summary>
    public class TouchDateTimePicker : DateTimePicker
    {
        private Color backColor = SystemColors.Window;

        public TouchDateTimePicker()
        {
            Format = DateTimePickerFormat.Custom;
            CustomFormat = "dd/MM/yyyy HH:mm";
        }

        public Color ActualItemForeColor { get; set; }
        public Color BackColorOfCalendar { get; set; }
        public BorderStyle BorderStyle { get; set; }
        public Color CalendarColorWindowFrame { get; set; }
        public Size DatePickerSize { get; set; }
        public Color DefaultTextColor { get; set; }
        public Size TimePickerSize { get; set; }
        public string TodayText { get; set; }

        /// <summary>Kept as given; a transparent colour is not handed to the native picker.</summary>
        public override Color BackColor
        {
            get { return backColor; }
            set { backColor = value; if (value.A == 255) base.BackColor = value; }
        }
    }
}
