// Stand-in for the outside Renvaren.Controls.ProgressBar and Renvaren.Controls.NumericUpDown namespaces:
// a painted progress bar and a value spinner with minus and plus buttons, on desktop WinForms.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Renvaren.Controls.ProgressBar
{
    public enum FillDirection { Horizontal, Vertical }

    public enum ProgressBarBorderStyle { Flat, None }

    /// <summary>A gradient through four colours; the two middle ones sit at their offsets, in percent of the way.</summary>
    public class GradientColor
    {
        private readonly Color[] colors;
        private readonly float[] positions;
        private readonly FillDirection direction;

        public GradientColor(Color startColor, Color middleColor1, Color middleColor2, Color endColor, int middleColor1Offset, int middleColor2Offset, FillDirection direction)
        {
            colors = new[] { startColor, middleColor1, middleColor2, endColor };
            positions = new[] { 0f, Math.Max(0, Math.Min(100, middleColor1Offset)) / 100f, Math.Max(0, Math.Min(100, middleColor2Offset)) / 100f, 1f };
            if (positions[2] < positions[1]) positions[2] = positions[1];
            this.direction = direction;
        }

        internal void Fill(Graphics g, Rectangle r)
        {
            if (r.Width <= 0 || r.Height <= 0) return;
            using (LinearGradientBrush b = new LinearGradientBrush(r, colors[0], colors[3],
                direction == FillDirection.Vertical ? LinearGradientMode.Vertical : LinearGradientMode.Horizontal))
            {
                b.InterpolationColors = new ColorBlend { Colors = colors, Positions = positions };
                g.FillRectangle(b, r);
            }
        }
    }

    /// <summary>A bar filled in proportion to Value out of Maximum.</summary>
    public class ProgressBar : Control
    {
        private int maximum = 100, value;

        public ProgressBar()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            BackgroundColor = SystemColors.Window;
            BarColor = SystemColors.Highlight;
            BorderColor = SystemColors.ControlDark;
        }

        public Color BackgroundColor { get; set; }
        public GradientColor BackgroundGradientColor { get; set; }
        public Color BarColor { get; set; }
        public Color BorderColor { get; set; }
        public ProgressBarBorderStyle BorderStyle { get; set; }

        public int Maximum
        {
            get { return maximum; }
            set { maximum = Math.Max(0, value); if (this.value > maximum) this.value = maximum; Invalidate(); }
        }

        public int Value
        {
            get { return value; }
            set { this.value = Math.Max(0, Math.Min(maximum, value)); Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle r = ClientRectangle;
            using (Brush b = new SolidBrush(BackgroundColor)) e.Graphics.FillRectangle(b, r);
            if (BackgroundGradientColor != null) BackgroundGradientColor.Fill(e.Graphics, r);
            if (maximum > 0 && value > 0)
                using (Brush b = new SolidBrush(BarColor))
                    e.Graphics.FillRectangle(b, new Rectangle(r.X, r.Y, (int)((long)r.Width * value / maximum), r.Height));
            if (BorderStyle != ProgressBarBorderStyle.None)
                using (Pen p = new Pen(BorderColor)) e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1);
        }
    }
}

namespace Renvaren.Controls.NumericUpDown
{
    public enum RenvarenBorderStyle { Single, None }

    /// <summary>The minus or plus button of a NumericUpDown.</summary>
    public class SpinButton : Button
    {
        private RenvarenBorderStyle borderStyle;

        internal SpinButton(string text)
        {
            Text = text;
            FlatStyle = FlatStyle.Flat;
            TabStop = false;
            SetStyle(ControlStyles.Selectable, false);
        }

        public RenvarenBorderStyle BorderStyle
        {
            get { return borderStyle; }
            set { borderStyle = value; FlatAppearance.BorderSize = value == RenvarenBorderStyle.None ? 0 : 1; }
        }
    }

    /// <summary>A value between Minimum and Maximum, stepped by one with the minus and plus buttons.</summary>
    public class NumericUpDown : Control
    {
        private readonly SpinButton minus = new SpinButton("-"), plus = new SpinButton("+");
        private readonly Label shown = new Label();
        private decimal minimum, maximum = 100, value;

        public NumericUpDown()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            shown.TextAlign = ContentAlignment.MiddleCenter;
            shown.BackColor = Color.Transparent;
            minus.Click += delegate { Value = value - 1; };
            plus.Click += delegate { Value = value + 1; };
            Controls.Add(shown);
            Controls.Add(minus);
            Controls.Add(plus);
            ShowValue();
        }

        public SpinButton MinusButton { get { return minus; } }
        public SpinButton PlusButton { get { return plus; } }

        public decimal Minimum
        {
            get { return minimum; }
            set { minimum = value; if (maximum < minimum) maximum = minimum; Value = this.value; }
        }

        public decimal Maximum
        {
            get { return maximum; }
            set { maximum = value; if (minimum > maximum) minimum = maximum; Value = this.value; }
        }

        public decimal Value
        {
            get { return value; }
            set
            {
                this.value = Math.Max(minimum, Math.Min(maximum, value));
                ShowValue();
            }
        }

        private void ShowValue()
        {
            shown.Text = value.ToString();
            minus.Enabled = value > minimum;
            plus.Enabled = value < maximum;
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            int w = Math.Min(Height, Width / 3);
            minus.Bounds = new Rectangle(0, 0, w, Height);
            plus.Bounds = new Rectangle(Width - w, 0, w, Height);
            shown.Bounds = new Rectangle(w, 0, Width - 2 * w, Height);
        }
    }
}
