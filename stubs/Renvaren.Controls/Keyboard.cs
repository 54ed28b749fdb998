// Stand-in for the outside Renvaren.Controls.Keyboard namespace: an on-screen keyboard drawn from its key descriptors.
// It types into the form's focused text box without taking the focus, then raises KeyboardKeyUp for every key.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Renvaren.Controls.Keyboard
{
    public enum FillDirection { TopToBottom, LeftToRight, TopBottom, Vertical, VerticalBottomUp, DownDiagonal }

    public enum Alignment { Center, MiddleCenter }

    public enum SkinType { None, All, Black, BlackBlue, ClearBlue, Custom, Desktop, Mobile, Silver, System, WindowsMobile }

    /// <summary>A two-colour gradient for a key's face.</summary>
    public class GradientColor
    {
        public GradientColor(Color startColor, Color endColor, FillDirection direction)
        {
            StartColor = startColor;
            EndColor = endColor;
            Direction = direction;
        }

        internal Color StartColor { get; private set; }
        internal Color EndColor { get; private set; }
        internal FillDirection Direction { get; private set; }

        internal Brush CreateBrush(Rectangle r)
        {
            if (r.Width <= 0 || r.Height <= 0) return new SolidBrush(StartColor);
            switch (Direction)
            {
                case FillDirection.LeftToRight: return new LinearGradientBrush(r, StartColor, EndColor, LinearGradientMode.Horizontal);
                case FillDirection.VerticalBottomUp: return new LinearGradientBrush(r, EndColor, StartColor, LinearGradientMode.Vertical);
                case FillDirection.DownDiagonal: return new LinearGradientBrush(r, StartColor, EndColor, LinearGradientMode.ForwardDiagonal);
                default: return new LinearGradientBrush(r, StartColor, EndColor, LinearGradientMode.Vertical);
            }
        }
    }

    /// <summary>One key: where it sits, how it looks, and what it types.</summary>
    public class KeyDescriptor
    {
        /// <summary>Where a key's value comes from; the keyboard types by Keys and KeyText, whatever this says.</summary>
        public enum KeyDataSource { Undefined, KeyText, KeyValue, Text, KeyEventArgs, Custom, CustomKey, Function, Glyph, NoValue, SpecialKey, Static }

        public KeyDescriptor()
        {
            ForeColor = Color.Black;
            SelectedForeColor = Color.White;
            BorderColor = Color.DimGray;
        }

        public Rectangle Bounds { get; set; }
        public string Text { get; set; }
        public string KeyText { get; set; }
        public Keys Keys { get; set; }
        public KeyDataSource KeyValueSource { get; set; }
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public Color SelectedForeColor { get; set; }
        public Color BorderColor { get; set; }
        public GradientColor GradientBackColor { get; set; }
        public Alignment TextAlignment { get; set; }
        public string Name { get; set; }

        /// <summary>The text a tap types: the digit of a digit key, or a one-character KeyText such as ","; else nothing.</summary>
        internal string Typed
        {
            get
            {
                if (Keys >= Keys.D0 && Keys <= Keys.D9) return ((char)('0' + (Keys - Keys.D0))).ToString();
                if (Keys >= Keys.NumPad0 && Keys <= Keys.NumPad9) return ((char)('0' + (Keys - Keys.NumPad0))).ToString();
                if (KeyText != null && KeyText.Length == 1) return KeyText;
                return "";
            }
        }
    }

    /// <summary>A set of keys shown together.</summary>
    public class Layout
    {
        private readonly List<KeyDescriptor> keys = new List<KeyDescriptor>();

        public int Height { get; set; }
        public int Width { get; set; }
        public string Name { get; set; }
        public SkinType UseSkin { get; set; }
        public List<KeyDescriptor> KeyDescriptors { get { return keys; } }
    }

    public class KeyPressedEventArgs : EventArgs
    {
        public KeyPressedEventArgs(KeyDescriptor key) { Key = key; }
        public KeyDescriptor Key { get; private set; }
    }

    /// <summary>Draws the first layout's keys; a tap types into the focused text box and raises KeyboardKeyUp.
    /// Like any Panel it is never selected, so the text box keeps the focus.</summary>
    public class CustomKeyboard : Panel
    {
        private readonly List<Layout> layouts = new List<Layout>();
        private KeyDescriptor pressed;

        public CustomKeyboard()
        {
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            TabStop = false;
        }

        public event EventHandler<KeyPressedEventArgs> KeyboardKeyUp;

        public List<Layout> KeyboardLayouts { get { return layouts; } }

        /// <summary>Kept; it changes nothing that shows.</summary>
        public bool DebugMode { get; set; }

        private IEnumerable<KeyDescriptor> Shown
        {
            get { return layouts.Count > 0 ? layouts[0].KeyDescriptors : new List<KeyDescriptor>(); }
        }

        private KeyDescriptor KeyAt(Point p)
        {
            p.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y);
            foreach (KeyDescriptor key in Shown)
                if (key.Bounds.Contains(p)) return key;
            return null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);
            foreach (KeyDescriptor key in Shown)
            {
                Rectangle r = key.Bounds;
                if (r.Width <= 0 || r.Height <= 0) continue;
                bool down = key == pressed;
                if (key.GradientBackColor != null)
                    using (Brush b = key.GradientBackColor.CreateBrush(r)) g.FillRectangle(b, r);
                if (down)
                    using (Brush shade = new SolidBrush(Color.FromArgb(90, Color.Black))) g.FillRectangle(shade, r);
                using (Pen pen = new Pen(key.BorderColor)) g.DrawRectangle(pen, r.X, r.Y, r.Width - 1, r.Height - 1);
                TextRenderer.DrawText(g, key.Text ?? "", key.Font ?? Font, r, down ? key.SelectedForeColor : key.ForeColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            pressed = KeyAt(e.Location);
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            KeyDescriptor key = pressed;
            pressed = null;
            Invalidate();
            if (key == null || KeyAt(e.Location) != key) return;
            TypeText(key.Typed);
            EventHandler<KeyPressedEventArgs> handler = KeyboardKeyUp;
            if (handler != null) handler(this, new KeyPressedEventArgs(key));
        }

        /// <summary>Inserts the text at the caret of the focused text box of this keyboard's form.</summary>
        private void TypeText(string text)
        {
            if (text.Length == 0) return;
            Control target = FindForm();
            while (target is ContainerControl && ((ContainerControl)target).ActiveControl != null)
                target = ((ContainerControl)target).ActiveControl;
            TextBoxBase box = target as TextBoxBase;
            if (box == null || box.ReadOnly || !box.Enabled) return;
            if (box.MaxLength > 0 && box.TextLength - box.SelectionLength + text.Length > box.MaxLength) return;
            box.SelectedText = text;
        }
    }
}
