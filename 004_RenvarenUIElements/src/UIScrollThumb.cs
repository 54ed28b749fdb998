/*
 * Provides a scroll bar thumb button that can draw a grip of parallel lines or rows of dots
 * centered on it. Grip appearance comes from the style, color, line count, orientation and
 * DPI-scaled thickness and spacing. Any change to these repaints the thumb. OnPaint fits the grip
 * area inside the thumb and then calls one of two drawing routines. The line routine uses a cached
 * brush that is rebuilt after a color change. The dot routine stamps a small static bitmap.
 * DrawPixel reuses that same bitmap to draw single pixels.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Renvaren.UIElements
{
    public class UIScrollThumb : UIButton
    {
        /// <summary>
        /// Serves as the reference for ShouldSerializeGripStyle, so only a style that differs from
        /// the construction-time one is serialized.
        /// </summary>
        internal ScrollBarThumbGripStyle DefaultGripStyle;

        private Orientation _orientation = Orientation.Vertical;
        private ScrollBarThumbGripStyle _gripStyle;
        private Color _gripColor = Color.Black;
        private int _gripLines = 3;         // num of grip lines
        private int _gripSpacing = Constants.DPIScaleX(2);
        private int _gripLineThickness = Constants.DPIScaleX(1);
        /// <summary>
        /// The brush is created lazily in DrawLineGrip and disposed when GripColor changes.
        /// </summary>
        private SolidBrush _gripBrush;

        public UIScrollThumb() : this(Orientation.Horizontal, ScrollBarThumbGripStyle.None)
        {
        }

        public UIScrollThumb(Orientation orientation, ScrollBarThumbGripStyle gripStyle)
        {
            this.DefaultGripStyle = gripStyle;
            _orientation = orientation;
            _gripStyle = DefaultGripStyle;
        }

        public ScrollBarThumbGripStyle GripStyle
        {
            get { return _gripStyle; }
            set
            {
                if (_gripStyle != value)
                {
                    _gripStyle = value;
                    this.Invalidate();
                }
            }
        }
        protected bool ShouldSerializeGripStyle()
        {
            return (_gripStyle != this.DefaultGripStyle);
        }

        [DefaultValue("FF000000")]
        public Color GripColor
        {
            get { return _gripColor; }
            set
            {
                if (_gripColor != value)
                {
                    _gripColor = value;
                    if (_gripBrush != null)
                    {
                        _gripBrush.Dispose();
                        _gripBrush = null;
                    }

                    this.Invalidate();
                }
            }
        }

        [DefaultValue(3)]
        public int GripLines
        {
            get { return _gripLines; }
            set
            {
                // Negative counts are clamped to 0, which disables grip drawing in OnPaint.
                if (value < 0)
                    value = 0;
                if (_gripLines != value)
                {
                    _gripLines = value;
                    this.Invalidate();
                }
            }
        }
        // Used only by UIScrollbar, not intended to be used from the user
        internal void SetOrientation(Orientation orientation)
        {
            if (orientation != _orientation)
            {
                _orientation = orientation;
                this.Invalidate();
            }
        }
        protected override void OnPaint(UIPaintEventArgs e, Rectangle rect)
        {
            base.OnPaint(e, rect);

            // With no style, no lines or a fully transparent color, only the button itself is
            // painted.
            if (_gripStyle == ScrollBarThumbGripStyle.None || _gripLines <= 0 || _gripColor.A <= 0)
                return;

            Rectangle rectGrip = rect;
            int pad = Constants.DPIScaleX(3);
            // Takes the length along the thumb's axis that all lines need. Three lines of
            // thickness 1 with spacing 2 need 3 + 4 = 7.
            int gripTotalSize = _gripLines * _gripLineThickness + (_gripLines - 1) * _gripSpacing;
            rectGrip.Inflate(-pad, -pad);
            if (_orientation == Orientation.Vertical)
            {
                // Centers the grip along the axis. For an inner height of 20 and a total of 7, Y
                // moves down 6 and the height becomes 7. If the grip is larger than the area, the
                // shift is negative. Y then clamps to the thumb's top, and the inflated height is
                // kept.
                if ((rectGrip.Y += (rectGrip.Height - gripTotalSize) / 2) < rect.Y)
                    rectGrip.Y = rect.Y;
                else
                    rectGrip.Height = gripTotalSize;
            }
            else
            {
                if ((rectGrip.X += (rectGrip.Width - gripTotalSize) / 2) < rect.X)
                    rectGrip.X = rect.X;
                else
                    rectGrip.Width = gripTotalSize;
            }
            // Nothing is drawn if padding leaves no positive area.
            if (rectGrip.Width <= 0 || rectGrip.Height <= 0)
                return;

            if (this._gripStyle == ScrollBarThumbGripStyle.Lines)
                DrawLineGrip(e.Graphics, rectGrip);
            else
                DrawDotsGrip(e.Graphics, rectGrip);
        }
        /// <summary>
        /// Draws bars across the full width for vertical thumbs, or across the full height for
        /// horizontal ones. Each bar is one thickness deep and steps by thickness plus spacing.
        /// Drawing stops as soon as the next bar would extend past the grip area.
        /// </summary>
        private void DrawLineGrip(Graphics gr, Rectangle rect)
        {
            if (_gripBrush == null)
                _gripBrush = new SolidBrush(_gripColor);
            if (_orientation == Orientation.Vertical)
            {
                int end = rect.Bottom;
                rect.Height = _gripLineThickness;
                for (int i = 0; i < _gripLines; i++)
                {
                    gr.FillRectangle(_gripBrush, rect);
                    if ((rect.Y += _gripLineThickness + _gripSpacing) + _gripLineThickness > end)
                        return;
                }
            }
            else
            {
                int end = rect.Right;
                rect.Width = _gripLineThickness;
                for (int i = 0; i < _gripLines; i++)
                {
                    gr.FillRectangle(_gripBrush, rect);
                    if ((rect.X += _gripLineThickness + _gripSpacing) + _gripLineThickness > end)
                        return;
                }
            }
        }
        private void DrawDotsGrip(Graphics gr, Rectangle rect)
        {
            // Sets the step between dot centers in both directions.
            int totalSize = _gripLineThickness + _gripSpacing;
            if (totalSize <= 0)
                return;
            // The dot bitmap is static and shared by all thumbs and by DrawPixel. It is rebuilt
            // whenever its size does not match the grip line thickness.
            if (_fakePixel == null || _fakePixel.Width != _gripLineThickness || _fakePixel.Height != _gripLineThickness)
            {
                if (_fakePixel != null)
                    _fakePixel.Dispose();
                _fakePixel = new Bitmap(_gripLineThickness, _gripLineThickness);
                _fakePixelColor = Color.Transparent;
            }
            // Refills the bitmap only when the color changes, because SetPixel is applied to every
            // pixel.
            if (_fakePixelColor != _gripColor)
            {
                _fakePixelColor = _gripColor;
                for (int i = 0; i < _gripLineThickness; i++)
                    for (int j = 0; j < _gripLineThickness; j++)
                        _fakePixel.SetPixel(i, j, _fakePixelColor);
            }
            if (_orientation == Orientation.Vertical)
            {
                int end = rect.Bottom;
                int x = rect.X;
                // Calculates how many dots fit across one row. A width of 14 with thickness 1 and
                // spacing 2 gives (14 + 2) / 3 = 5 dots, which span 13 pixels, so the row is
                // offset by (14 - 13) / 2 = 0.
                int count = (rect.Width + _gripSpacing) / totalSize;
                rect.Height = _gripLineThickness;
                x += (rect.Width - (count * _gripLineThickness + (count - 1) * _gripSpacing)) / 2;
                for (int i = 0; i < _gripLines; i++)
                {
                    int y = rect.Y;
                    for (int j = 0; j < count; j++)
                        gr.DrawImage(_fakePixel, x + j * totalSize, y);
                    // Rows advance by the same step as dots, which makes the pattern a square
                    // grid.
                    if ((rect.Y += totalSize) + _gripLineThickness > end)
                        return;
                }
            }
            else
            {
                int end = rect.Right;
                int y = rect.Y;
                // Mirrors the vertical case: dots run down each column, and columns step to the
                // right.
                int count = (rect.Height + _gripSpacing) / totalSize;
                rect.Width = _gripLineThickness;
                y += (rect.Height - (count * _gripLineThickness + (count - 1) * _gripSpacing)) / 2;
                for (int i = 0; i < _gripLines; i++)
                {
                    int x = rect.X;
                    for (int j = 0; j < count; j++)
                        gr.DrawImage(_fakePixel, x, y + j * totalSize);
                    if ((rect.X += totalSize) + _gripLineThickness > end)
                        return;
                }
            }
        }

        internal static Bitmap _fakePixel = null;
        internal static Color _fakePixelColor = Color.Transparent;
        /// <summary>
        /// Colors pixel (0, 0) of the shared bitmap and draws only that 1 by 1 source region. This
        /// works whatever size the bitmap currently has.
        /// </summary>
        internal static void DrawPixel(Graphics gr, Color c, int x, int y)
        {
            if (_fakePixel == null)
                _fakePixel = new Bitmap(1, 1);
            _fakePixel.SetPixel(0, 0, c);
            gr.DrawImage(_fakePixel, new Rectangle(x, y, 1, 1), new Rectangle(0, 0, 1, 1), GraphicsUnit.Pixel);
        }
    }
}
