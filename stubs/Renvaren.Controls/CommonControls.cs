// Stand-in for the outside Renvaren.Controls.CommonControls namespace: text box, label, scrolling panel,
// radio button, toolbar and tab control, built on desktop WinForms.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Renvaren.Controls.CommonControls
{
    /// <summary>Where a text or an image sits. TopOrLeft and Left keep to the left, TopRight to the right, the rest centre.</summary>
    public enum Alignment { TopOrLeft, Left, Center, MiddleCenter, TopRight }

    public enum TouchTextBoxButtonAlignment { Right, Left, Far, MiddleRight }

    public enum TouchScrollMode { Auto, None, Enabled, Vertical, VerticalOnly }

    public enum TouchScrollBounceMode { None, BounceUpDown, Both, Boxed, Enabled, Horizontal, Top }

    public enum TouchTextBoxCharacterCasing { Normal, Upper }

    internal static class Align
    {
        public static ContentAlignment Content(Alignment a)
        {
            switch (a)
            {
                case Alignment.TopOrLeft: return ContentAlignment.TopLeft;
                case Alignment.Left: return ContentAlignment.MiddleLeft;
                case Alignment.TopRight: return ContentAlignment.TopRight;
                default: return ContentAlignment.MiddleCenter;
            }
        }

        /// <summary>-1 left, 0 centre, 1 right.</summary>
        public static int Horizontal(Alignment a)
        {
            return a == Alignment.TopOrLeft || a == Alignment.Left ? -1 : a == Alignment.TopRight ? 1 : 0;
        }
    }

    /// <summary>A label; when no BackColor is given the parent shows through.</summary>
    public class TransparentLabel : Label
    {
        private RenvarenBorderStyle borderStyle = RenvarenBorderStyle.NoBorders;
        private Alignment textAlignment;

        public TransparentLabel()
        {
            BackColor = Color.Transparent;
            TextAlign = ContentAlignment.TopLeft;
            BorderColor = Color.Black;
        }

        public Color BorderColor { get; set; }
        public int BorderCornerSize { get; set; }
        public new RenvarenBorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; Invalidate(); } }
        public Alignment TextAlignment { get { return textAlignment; } set { textAlignment = value; TextAlign = Align.Content(value); } }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Painter.Border(e.Graphics, ClientSize, borderStyle, BorderColor, BorderCornerSize);
        }
    }

    /// <summary>A small image button inside a TouchTextBox.</summary>
    public class TouchTextBoxButton
    {
        public TouchTextBoxButtonAlignment Alignment { get; set; }
        public Image Image { get; set; }
        public string Name { get; set; }

        internal bool OnLeft { get { return Alignment == TouchTextBoxButtonAlignment.Left; } }
    }

    public class TouchTextBoxButtonEventArgs : EventArgs
    {
    }

    /// <summary>A text box with a drawn frame and optional image buttons at its sides. The typing is done by an
    /// inner TextBox; focus, text and the caret are handed to it, and its focus and text events are raised here.</summary>
    public class TouchTextBox : Control
    {
        private readonly TextBox box = new TextBox();
        private readonly ObservableCollection<TouchTextBoxButton> buttons = new ObservableCollection<TouchTextBoxButton>();
        private readonly List<ButtonHost> hosts = new List<ButtonHost>();
        private RenvarenBorderStyle borderStyle;
        private Rectangle contentMargin = new Rectangle(2, 2, 2, 2);

        public TouchTextBox()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            TabStop = false;
            BorderColor = Color.DimGray;
            box.BorderStyle = System.Windows.Forms.BorderStyle.None;
            box.GotFocus += delegate (object s, EventArgs e) { base.OnGotFocus(e); };
            box.LostFocus += delegate (object s, EventArgs e) { base.OnLostFocus(e); };
            box.TextChanged += delegate (object s, EventArgs e) { base.OnTextChanged(e); };
            box.KeyPress += delegate (object s, KeyPressEventArgs e) { OnKeyPress(e); };
            box.KeyDown += delegate (object s, KeyEventArgs e) { OnKeyDown(e); };
            box.KeyUp += delegate (object s, KeyEventArgs e) { OnKeyUp(e); };
            Controls.Add(box);
            buttons.CollectionChanged += delegate { MakeButtons(); };
            BackColor = SystemColors.Window;
        }

        public event EventHandler<TouchTextBoxButtonEventArgs> ButtonClick;

        public Color BorderColor { get; set; }
        public int BorderCornerSize { get; set; }
        public RenvarenBorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; Invalidate(); } }
        public int ButtonSpace { get; set; }
        public int ButtonTextSpace { get; set; }
        public Collection<TouchTextBoxButton> Buttons { get { return buttons; } }
        public int CaretWidth { get; set; }
        public Rectangle ContentMargin { get { return contentMargin; } set { contentMargin = value; PerformLayout(); } }
        public Color DefaultTextColor { get; set; }
        public Font DefaultTextFont { get; set; }
        public Color DisabledForeColor { get; set; }

        public override string Text { get { return box.Text; } set { box.Text = value; } }
        public bool AcceptsReturn { get { return box.AcceptsReturn; } set { box.AcceptsReturn = value; } }
        public TouchTextBoxCharacterCasing CharacterCasing
        {
            get { return box.CharacterCasing == System.Windows.Forms.CharacterCasing.Upper ? TouchTextBoxCharacterCasing.Upper : TouchTextBoxCharacterCasing.Normal; }
            set { box.CharacterCasing = value == TouchTextBoxCharacterCasing.Upper ? System.Windows.Forms.CharacterCasing.Upper : System.Windows.Forms.CharacterCasing.Normal; }
        }
        public bool HideSelection { get { return box.HideSelection; } set { box.HideSelection = value; } }
        public int MaxLength { get { return box.MaxLength; } set { box.MaxLength = value; } }
        public bool Multiline { get { return box.Multiline; } set { box.Multiline = value; box.ScrollBars = value ? ScrollBars.Vertical : ScrollBars.None; PerformLayout(); } }
        public char PasswordChar { get { return box.PasswordChar; } set { box.PasswordChar = value; } }
        public bool ReadOnly { get { return box.ReadOnly; } set { box.ReadOnly = value; box.BackColor = BoxColor(); } }
        public HorizontalAlignment TextAlign { get { return box.TextAlign; } set { box.TextAlign = value; } }
        public int SelectionStart { get { return box.SelectionStart; } set { box.SelectionStart = Math.Max(0, value); } }
        public int SelectionLength { get { return box.SelectionLength; } set { box.SelectionLength = value; } }
        public int RealSelectionStart { get { return SelectionStart; } set { SelectionStart = value; } }
        public int RealSelectionLength { get { return SelectionLength; } set { SelectionLength = value; } }

        private Color BoxColor()
        {
            return Painter.Solid(BackColor.A == 0 && Parent == null ? SystemColors.Window : BackColor, this);
        }

        protected override void OnBackColorChanged(EventArgs e) { base.OnBackColorChanged(e); box.BackColor = BoxColor(); }
        protected override void OnParentChanged(EventArgs e) { base.OnParentChanged(e); box.BackColor = BoxColor(); }

        // Focus given to the frame goes on to the inner box; the frame's own focus changes raise nothing.
        protected override void OnGotFocus(EventArgs e) { box.Focus(); }
        protected override void OnLostFocus(EventArgs e) { }

        private void MakeButtons()
        {
            foreach (ButtonHost host in hosts) { Controls.Remove(host); host.Dispose(); }
            hosts.Clear();
            foreach (TouchTextBoxButton b in buttons)
            {
                ButtonHost host = new ButtonHost(this, b);
                hosts.Add(host);
                Controls.Add(host);
            }
            PerformLayout();
        }

        protected override void OnLayout(LayoutEventArgs e)
        {
            base.OnLayout(e);
            Rectangle r = new Rectangle(contentMargin.X + 1, contentMargin.Y + 1,
                Width - contentMargin.X - contentMargin.Width - 2, Height - contentMargin.Y - contentMargin.Height - 2);
            int side = Math.Max(0, r.Height);
            int left = r.Left, right = r.Right;
            foreach (ButtonHost host in hosts)
            {
                int w = host.Button.Image != null ? Math.Min(side, host.Button.Image.Width + 2) : side;
                if (host.Button.OnLeft) { host.Bounds = new Rectangle(left, r.Top, w, side); left += w + ButtonSpace; }
                else { right -= w; host.Bounds = new Rectangle(right, r.Top, w, side); right -= ButtonSpace; }
            }
            if (hosts.Count > 0) { left += ButtonTextSpace; right -= ButtonTextSpace; }
            int h = box.Multiline ? r.Height : Math.Min(box.PreferredHeight, r.Height);
            box.Bounds = new Rectangle(left, r.Top + (r.Height - h) / 2, Math.Max(1, right - left), Math.Max(1, h));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (box.BackColor != BackColor || BackColor.A < 255)
            {
                Rectangle inner = new Rectangle(1, 1, Width - 2, Height - 2);
                using (Brush b = new SolidBrush(box.BackColor))
                    if (Painter.IsRound(borderStyle))
                        using (var path = Painter.RoundRect(inner, BorderCornerSize)) e.Graphics.FillPath(b, path);
                    else e.Graphics.FillRectangle(b, inner);
            }
            Painter.Border(e.Graphics, ClientSize, borderStyle, BorderColor, BorderCornerSize);
        }

        internal void RaiseButtonClick()
        {
            if (!box.Focused) box.Focus();
            EventHandler<TouchTextBoxButtonEventArgs> handler = ButtonClick;
            if (handler != null) handler(this, new TouchTextBoxButtonEventArgs());
        }

        /// <summary>Shows a button's image; a tap on it never takes the focus.</summary>
        private class ButtonHost : Control
        {
            private readonly TouchTextBox owner;

            public ButtonHost(TouchTextBox owner, TouchTextBoxButton button)
            {
                this.owner = owner;
                Button = button;
                SetStyle(ControlStyles.Selectable, false);
                SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer, true);
                BackColor = Color.Transparent;
                TabStop = false;
                Cursor = Cursors.Hand;
            }

            public TouchTextBoxButton Button { get; private set; }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                Image img = Button.Image;
                if (img == null) return;
                Size s = img.Size;
                if (s.Width > Width || s.Height > Height)
                {
                    float k = Math.Min((float)Width / s.Width, (float)Height / s.Height);
                    s = new Size((int)(s.Width * k), (int)(s.Height * k));
                }
                e.Graphics.DrawImage(img, new Rectangle((Width - s.Width) / 2, (Height - s.Height) / 2, s.Width, s.Height));
            }

            protected override void OnMouseUp(MouseEventArgs e)
            {
                base.OnMouseUp(e);
                if (e.Button == MouseButtons.Left && ClientRectangle.Contains(e.Location)) owner.RaiseButtonClick();
            }
        }
    }

    /// <summary>The scrollbar settings of a TouchPanel.</summary>
    public class ScrollBarProperties
    {
        private readonly TouchPanel owner;
        private readonly bool horizontal;
        private bool enabled = true, show = true;

        internal ScrollBarProperties(TouchPanel owner, bool horizontal) { this.owner = owner; this.horizontal = horizontal; }

        public bool Enabled { get { return enabled; } set { enabled = value; owner.ApplyScrollBars(); } }
        public bool Show { get { return show; } set { show = value; owner.ApplyScrollBars(); } }
        public int Width { get { return horizontal ? SystemInformation.HorizontalScrollBarHeight : SystemInformation.VerticalScrollBarWidth; } }

        internal bool On { get { return enabled && show; } }
    }

    /// <summary>A panel that scrolls its content up and down.</summary>
    public class TouchPanel : Panel
    {
        private readonly ScrollBarProperties hBar, vBar;
        private TouchScrollMode mode = TouchScrollMode.Auto;

        public TouchPanel()
        {
            hBar = new ScrollBarProperties(this, true);
            vBar = new ScrollBarProperties(this, false);
            AutoScroll = true;
        }

        public ScrollBarProperties HScrollBarProperties { get { return hBar; } }
        public ScrollBarProperties VScrollBarProperties { get { return vBar; } }
        public TouchScrollBounceMode TouchScrollBounceMode { get; set; }
        public TouchScrollMode TouchScrollMode { get { return mode; } set { mode = value; ApplyScrollBars(); } }

        internal void ApplyScrollBars()
        {
            AutoScroll = mode != TouchScrollMode.None && vBar.On;
        }

        /// <summary>Lays the content out again and recomputes how far it scrolls.</summary>
        public void UpdateLayout()
        {
            PerformLayout();
        }
    }

    /// <summary>A radio button that is exclusive with every other TouchRadioButton of the same Group in its window, whatever their parents.</summary>
    public class TouchRadioButton : RadioButton
    {
        public TouchRadioButton()
        {
            AutoCheck = false;
        }

        public Color BorderColor { get; set; }
        public int BorderCornerSize { get; set; }
        public int BorderSize { get; set; }
        public int CheckBoxPadding { get; set; }
        public string Group { get; set; }

        // A tap always leaves it checked (Mono's RadioButton toggles on a click when AutoCheck is off).
        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            Checked = true;
        }

        protected override void OnCheckedChanged(EventArgs e)
        {
            if (Checked)
            {
                Control top = this;
                while (top.Parent != null) top = top.Parent;
                Uncheck(top);
            }
            base.OnCheckedChanged(e);
        }

        private void Uncheck(Control parent)
        {
            foreach (Control c in parent.Controls)
            {
                TouchRadioButton other = c as TouchRadioButton;
                if (other != null && other != this && other.Checked && other.Group == Group) other.Checked = false;
                Uncheck(c);
            }
        }
    }

    /// <summary>One image button of a ToolbarControl (or the tab of a TabPage).</summary>
    public class ToolbarItem
    {
        private bool visible = true;
        internal Control Owner;

        public ToolbarItem()
        {
            BackColor = Color.Transparent;
        }

        public Color BackColor { get; set; }
        public Size CustomSize { get; set; }
        public Color FocusedColor { get; set; }
        public Color FocusedForeColor { get; set; }
        public Color ForeColor { get; set; }
        public Alignment ImageAlignment { get; set; }
        public Image ImageDefault { get; set; }
        public Image ImagePressed { get; set; }
        public string Name { get; set; }
        public bool StretchImage { get; set; }
        public Alignment TextAlignment { get; set; }
        public Color TransparentColor { get; set; }
        public bool Visible { get { return visible; } set { visible = value; if (Owner != null) Owner.Invalidate(); } }
    }

    public class ToolbarItemCollection : Collection<ToolbarItem>
    {
        private readonly Control owner;

        internal ToolbarItemCollection(Control owner) { this.owner = owner; }

        protected override void InsertItem(int index, ToolbarItem item)
        {
            item.Owner = owner;
            base.InsertItem(index, item);
            owner.Invalidate();
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
            owner.Invalidate();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            owner.Invalidate();
        }
    }

    /// <summary>A row of image buttons, one of them selected. A tap selects its item and raises Click; SelectedIndex set by code raises nothing.</summary>
    public class ToolbarControl : Control
    {
        private readonly ToolbarItemCollection items;
        private int selectedIndex = -1;

        public ToolbarControl()
        {
            items = new ToolbarItemCollection(this);
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
        }

        public ToolbarItemCollection Items { get { return items; } }
        public byte ArrowsTransparency { get; set; }
        public bool EnableArrowsTransparency { get; set; }
        public int ItemSpacing { get; set; }
        public Alignment ItemsAlignment { get; set; }

        public int SelectedIndex
        {
            get { return selectedIndex; }
            set { selectedIndex = value; Invalidate(); }
        }

        /// <summary>The bounds of each visible item, by its index in Items.</summary>
        internal Dictionary<int, Rectangle> ItemBounds()
        {
            var sizes = new List<KeyValuePair<int, Size>>();
            int total = 0;
            for (int i = 0; i < items.Count; i++)
            {
                ToolbarItem item = items[i];
                if (!item.Visible) continue;
                Size s = item.CustomSize;
                if (s.Width <= 0 || s.Height <= 0)
                    s = item.ImageDefault != null ? item.ImageDefault.Size : new Size(Height, Height);
                if (sizes.Count > 0) total += ItemSpacing;
                total += s.Width;
                sizes.Add(new KeyValuePair<int, Size>(i, s));
            }
            int h = Align.Horizontal(ItemsAlignment);
            int x = h < 0 ? 0 : h > 0 ? Width - total : (Width - total) / 2;
            var result = new Dictionary<int, Rectangle>();
            foreach (var p in sizes)
            {
                result[p.Key] = new Rectangle(x, (Height - p.Value.Height) / 2, p.Value.Width, p.Value.Height);
                x += p.Value.Width + ItemSpacing;
            }
            return result;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            foreach (var p in ItemBounds())
            {
                ToolbarItem item = items[p.Key];
                bool selected = p.Key == selectedIndex;
                Rectangle r = p.Value;
                Color back = selected && item.FocusedColor.A > 0 ? item.FocusedColor : item.BackColor;
                if (back.A > 0) using (Brush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, r);
                Image img = selected && item.ImagePressed != null ? item.ImagePressed : item.ImageDefault;
                if (img == null) continue;
                Rectangle dst = r;
                if (!item.StretchImage)
                {
                    int h = Align.Horizontal(item.ImageAlignment);
                    int w = Math.Min(img.Width, r.Width), ih = Math.Min(img.Height, r.Height);
                    dst = new Rectangle(h < 0 ? r.X : h > 0 ? r.Right - w : r.X + (r.Width - w) / 2, r.Y + (r.Height - ih) / 2, w, ih);
                }
                using (ImageAttributes attr = new ImageAttributes())
                {
                    if (item.TransparentColor.A > 0) attr.SetColorKey(item.TransparentColor, item.TransparentColor);
                    e.Graphics.DrawImage(img, dst, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr);
                }
            }
        }

        // Click is raised by a tap on an item only.
        protected override void OnClick(EventArgs e) { }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left) return;
            foreach (var p in ItemBounds())
                if (p.Value.Contains(e.Location))
                {
                    SelectedIndex = p.Key;
                    base.OnClick(EventArgs.Empty);
                    return;
                }
        }
    }

    /// <summary>One page of a TabControl; its tab is drawn from TabItem.</summary>
    public class TabPage : Panel
    {
        private readonly ToolbarItem tabItem = new ToolbarItem();

        public ToolbarItem TabItem { get { return tabItem; } }
    }

    public class TabPageCollection : Collection<TabPage>
    {
        private readonly TabControl owner;

        internal TabPageCollection(TabControl owner) { this.owner = owner; }

        protected override void InsertItem(int index, TabPage page)
        {
            base.InsertItem(index, page);
            owner.PageAdded(page);
        }
    }

    /// <summary>A strip of tabs at the top, ToolbarSize high, over the selected page, which fills the rest.</summary>
    public class TabControl : Control
    {
        private readonly ToolbarControl strip = new ToolbarControl();
        private readonly TabPageCollection pages;
        private int selectedIndex;

        public TabControl()
        {
            pages = new TabPageCollection(this);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            strip.Dock = DockStyle.Top;
            strip.Height = 35;
            strip.Click += delegate { SelectedIndex = strip.SelectedIndex; };
            Controls.Add(strip);
        }

        public TabPageCollection TabPages { get { return pages; } }
        public bool EnableArrowsTransparency { get; set; }
        public Alignment ItemsAlignment { get { return strip.ItemsAlignment; } set { strip.ItemsAlignment = value; } }
        public int TabSpacing { get { return strip.ItemSpacing; } set { strip.ItemSpacing = value; } }
        public Size ToolbarSize { get { return new Size(Width, strip.Height); } set { strip.Height = value.Height; } }

        /// <summary>The page shown; it may be set before any page is added.</summary>
        public int SelectedIndex
        {
            get { return selectedIndex; }
            set { selectedIndex = value; ShowSelected(); }
        }

        internal void PageAdded(TabPage page)
        {
            page.Dock = DockStyle.Fill;
            strip.Items.Add(page.TabItem);
            Controls.Add(page);
            strip.SendToBack();
            ShowSelected();
        }

        // Designers add the pages under SuspendLayout and end with ResumeLayout(false), after which
        // Mono lays out no child until the next resize; the strip and pages are docked on showing.
        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            PerformLayout();
        }

        private void ShowSelected()
        {
            strip.SelectedIndex = selectedIndex;
            for (int i = 0; i < pages.Count; i++) pages[i].Visible = i == selectedIndex;
        }
    }
}
