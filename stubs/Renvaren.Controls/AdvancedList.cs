// Stand-in for the outside Renvaren.Controls.AdvancedList namespace: a scrolling list whose rows are drawn
// with the cells of their row templates, on desktop WinForms. A tap selects the row, then raises the Control
// MouseUp event, then RowSelect (when the selection moved) and ButtonClick or CellClick; a drag scrolls.
// Selecting a row from code raises nothing; a row whose template index is out of range is not drawn.
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.Controls.AdvancedList
{
    /// <summary>Where a cell's text or image sits inside the cell.</summary>
    public enum Alignment { MiddleLeft, TopCenter, TopLeft, MiddleCenter, TopRight, BottomCenter, BottomLeft, MiddleRight }

    /// <summary>Kept only; no tool tips are shown.</summary>
    public enum ToolTipType { Auto, Balloon, Custom, CustomToolTip, Flat, Hybrid, Icon, Native, OnTruncatedItems, Simple, SingleLine, Standard }

    /// <summary>The data column a cell shows; -1 means none.</summary>
    public class CellSource
    {
        public CellSource() { ColumnIndex = -1; }
        public int ColumnIndex { get; set; }
    }

    /// <summary>What every cell of a row template has.</summary>
    public abstract class CellTemplate
    {
        private readonly CellSource source = new CellSource();

        protected CellTemplate() { Visible = true; }

        public Alignment Alignment { get; set; }
        public CellSource CellSource { get { return source; } }
        public string DesignName { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }
        public bool Visible { get; set; }

        internal ContentAlignment ContentAlignment
        {
            get { return (ContentAlignment)Enum.Parse(typeof(ContentAlignment), Alignment.ToString()); }
        }

        internal abstract void Draw(Graphics g, Rectangle r, string[] data, Font font);
    }

    /// <summary>Shows its column's text.</summary>
    public class TextCell : CellTemplate
    {
        public Color ForeColor { get; set; }
        public Font TextFont { get; set; }

        internal override void Draw(Graphics g, Rectangle r, string[] data, Font font)
        {
            CellPainter.Text(g, CellPainter.Field(data, CellSource.ColumnIndex), TextFont ?? font, ForeColor, r, ContentAlignment);
        }
    }

    /// <summary>Shows the image of ImageList whose number its column holds (ImageListIndex when it holds none).</summary>
    public class ImageCell : CellTemplate
    {
        public bool AutoResize { get; set; }
        public bool AutoTransparent { get; set; }
        public ImageList ImageList { get; set; }
        public int ImageListIndex { get; set; }

        internal override void Draw(Graphics g, Rectangle r, string[] data, Font font)
        {
            CellPainter.Image(g, ImageList, CellPainter.Field(data, CellSource.ColumnIndex), ImageListIndex, r, ContentAlignment, AutoResize, AutoTransparent);
        }
    }

    /// <summary>A button showing its column's text, or Text when it has no column; a tap raises ButtonClick.</summary>
    public class ButtonCell : CellTemplate
    {
        public enum ButtonType { Contained }

        public ButtonCell()
        {
            BackColor = SystemColors.Control;
            BorderColor = Color.Black;
            ForeColor = Color.Black;
        }

        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
        public ButtonType ButtonStyle { get; set; }
        public Color ForeColor { get; set; }
        public string Text { get; set; }
        public Font TextFont { get; set; }

        internal override void Draw(Graphics g, Rectangle r, string[] data, Font font)
        {
            CellPainter.Button(g, CellPainter.Field(data, CellSource.ColumnIndex) ?? Text, TextFont ?? font, ForeColor, BackColor, BorderColor, r);
        }
    }

    /// <summary>The look of a row: its height, back colour and cells.</summary>
    public class RowTemplate
    {
        private readonly Collection<CellTemplate> cells = new Collection<CellTemplate>();

        public RowTemplate() { Height = 20; }

        public Collection<CellTemplate> CellTemplates { get { return cells; } }
        public Color BackColor { get; set; }
        public int Height { get; set; }
    }

    public class TemplateSet : Collection<RowTemplate>
    {
        internal AdvancedList Owner;

        protected override void InsertItem(int index, RowTemplate item) { base.InsertItem(index, item); if (Owner != null) Owner.Changed(); }
        protected override void ClearItems() { base.ClearItems(); if (Owner != null) Owner.Changed(); }
    }

    /// <summary>The names of a row's fields. Cells find their field by column number.</summary>
    public class Mapping
    {
        public Mapping(string[] fieldNames) { FieldNames = fieldNames; }
        internal string[] FieldNames { get; private set; }
    }

    /// <summary>A data row, drawn with one template when not selected and another when selected.</summary>
    public class Row
    {
        private readonly string[] data;
        private bool selected;
        private RowCollection owner;

        /// <summary>The collection the row is in; joining or leaving one forgets a selection made outside it.</summary>
        internal RowCollection Owner { get { return owner; } set { owner = value; if (value == null) selected = false; } }

        public Row(int templateIndex, int selectedTemplateIndex, string[] data) : this(templateIndex, selectedTemplateIndex, data, null) { }

        public Row(int templateIndex, int selectedTemplateIndex, string[] data, Mapping mapping)
        {
            TemplateIndex = templateIndex;
            SelectedTemplateIndex = selectedTemplateIndex;
            this.data = data ?? new string[0];
            Mapping = mapping;
        }

        internal int TemplateIndex { get; private set; }
        internal int SelectedTemplateIndex { get; private set; }
        internal Mapping Mapping { get; private set; }

        public string this[int index] { get { return data[index]; } }
        public string[] StringData { get { return data; } }
        public int FieldCount { get { return data.Length; } }
        public int Index { get { return Owner == null ? -1 : Owner.IndexOf(this); } }

        /// <summary>Selecting a row deselects the others of its list; no event is raised.</summary>
        public bool Selected
        {
            get { return Owner != null && Owner.ListControl != null ? Owner.ListControl.SelectedRow == this : selected; }
            set
            {
                selected = value;
                if (Owner == null || Owner.ListControl == null) return;
                if (value) Owner.ListControl.Select(this, false);
                else if (Owner.ListControl.SelectedRow == this) Owner.ListControl.Select(null, false);
            }
        }
    }

    /// <summary>A footer row, drawn with its template below the rows.</summary>
    public class HeaderRow
    {
        public HeaderRow(int templateIndex, string[] data)
        {
            TemplateIndex = templateIndex;
            StringData = data ?? new string[0];
        }

        internal int TemplateIndex { get; private set; }
        internal string[] StringData { get; private set; }
    }

    public class RowCollection : CollectionBase
    {
        internal readonly AdvancedList ListControl;

        internal RowCollection(AdvancedList list) { ListControl = list; }

        public Row this[int index] { get { return (Row)InnerList[index]; } }
        public int Add(Row row) { return List.Add(row); }
        public int IndexOf(Row row) { return InnerList.IndexOf(row); }

        protected override void OnValidate(object value)
        {
            if (!(value is Row)) throw new ArgumentException("Row expected");
        }

        protected override void OnInsertComplete(int index, object value)
        {
            Row row = (Row)value;
            bool select = row.Selected;
            row.Owner = this;
            if (select) ListControl.Select(row, false);
            ListControl.Changed();
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            ((Row)value).Owner = null;
            if (ListControl.SelectedRow == value) ListControl.Select(null, false);
            ListControl.Changed();
        }

        protected override void OnClear()
        {
            foreach (Row row in InnerList) row.Owner = null;
        }

        protected override void OnClearComplete()
        {
            ListControl.Select(null, false);
            ListControl.Changed();
        }
    }

    public class RowEventArgs : EventArgs
    {
        public RowEventArgs(Row row) { DataRow = row; }
        public Row DataRow { get; private set; }
    }

    public class CellEventArgs : RowEventArgs
    {
        public CellEventArgs(Row row, int rowIndex, int cellIndex) : base(row)
        {
            RowIndex = rowIndex;
            CellIndex = cellIndex;
        }

        public int RowIndex { get; private set; }
        public int CellIndex { get; private set; }
    }

    /// <summary>The list control.</summary>
    public class AdvancedList : Control
    {
        private sealed class Hit
        {
            public Row Row;
            public int CellIndex;
            public bool OnButton;
        }

        private readonly RowCollection rows;
        private TemplateSet templates;
        private readonly VScrollBar bar = new VScrollBar();
        private Row selected;
        private HeaderRow footer;
        private bool showFooter, gridLines, barShown;
        private BorderStyle borderStyle;
        private int updating, scroll;
        private Hit down;
        private bool dragging;
        private Point downPoint;
        private int downScroll;

        public AdvancedList()
        {
            rows = new RowCollection(this);
            templates = new TemplateSet { Owner = this };
            SetStyle(ControlStyles.SupportsTransparentBackColor | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            BackColor = SystemColors.Window;
            FocusOnClick = true;
            KeyNavigation = true;
            TouchSensitivity = 4;
            bar.Dock = DockStyle.Right;
            bar.Visible = false;
            bar.TabStop = false;
            bar.SmallChange = 20;
            bar.ValueChanged += delegate { scroll = bar.Value; Invalidate(); };
            Controls.Add(bar);
        }

        public event EventHandler<CellEventArgs> CellClick;
        public event EventHandler<CellEventArgs> ButtonClick;
        public event EventHandler<RowEventArgs> RowSelect;

        public RowCollection DataRows { get { return rows; } }
        public TemplateSet Templates
        {
            get { return templates; }
            set { templates = value ?? new TemplateSet(); templates.Owner = this; Changed(); }
        }
        public Row SelectedRow { get { return selected; } }
        public HeaderRow FooterRow { get { return footer; } set { footer = value; Changed(); } }
        public bool ShowFooter { get { return showFooter; } set { showFooter = value; Changed(); } }
        public bool GridLines { get { return gridLines; } set { gridLines = value; Invalidate(); } }
        public BorderStyle BorderStyle { get { return borderStyle; } set { borderStyle = value; Changed(); } }
        public bool FocusOnClick { get; set; }
        public bool KeyNavigation { get; set; }
        public ToolTipType ToolTipType { get; set; }
        public bool TouchScrolling { get; set; }
        /// <summary>How many pixels a finger must move before a tap becomes a drag.</summary>
        public int TouchSensitivity { get; set; }

        public void BeginUpdate() { updating++; }

        public void EndUpdate()
        {
            if (updating > 0) updating--;
            Changed();
        }

        /// <summary>Scrolls so that the whole row shows (its top, when it is taller than the list).</summary>
        public void EnsureVisible(Row row)
        {
            int top = RowTop(row);
            if (top < 0) return;
            Rectangle view = RowsArea();
            int h = RowHeight(row);
            if (top < scroll) ScrollTo(top);
            else if (top + h > scroll + view.Height) ScrollTo(Math.Min(top, top + h - view.Height));
        }

        internal void Select(Row row, bool byUser)
        {
            if (row == selected) return;
            selected = row;
            Changed();
            if (byUser && row != null)
            {
                EventHandler<RowEventArgs> handler = RowSelect;
                if (handler != null) handler(this, new RowEventArgs(row));
            }
        }

        internal void Changed()
        {
            if (updating > 0) return;
            UpdateScrollBar();
            Invalidate();
        }

        private RowTemplate Template(int index)
        {
            return index >= 0 && index < templates.Count ? templates[index] : null;
        }

        private RowTemplate TemplateOf(Row row)
        {
            return Template(row == selected ? row.SelectedTemplateIndex : row.TemplateIndex);
        }

        private int RowHeight(Row row)
        {
            RowTemplate t = TemplateOf(row);
            return t == null ? 0 : Math.Max(0, t.Height);
        }

        private int RowTop(Row row)
        {
            int y = 0;
            foreach (Row r in rows)
            {
                if (r == row) return y;
                y += RowHeight(r);
            }
            return -1;
        }

        private int TotalHeight()
        {
            int y = 0;
            foreach (Row r in rows) y += RowHeight(r);
            return y;
        }

        private RowTemplate FooterTemplate
        {
            get { return showFooter && footer != null ? Template(footer.TemplateIndex) : null; }
        }

        private int BorderWidth { get { return borderStyle == BorderStyle.None ? 0 : 1; } }

        /// <summary>The area the rows scroll in, inside the border, left of the scroll bar and above the footer.</summary>
        private Rectangle RowsArea()
        {
            int b = BorderWidth;
            RowTemplate f = FooterTemplate;
            int fh = f == null ? 0 : f.Height;
            int w = Width - 2 * b - (barShown ? bar.Width : 0);
            return new Rectangle(b, b, Math.Max(0, w), Math.Max(0, Height - 2 * b - fh));
        }

        private void UpdateScrollBar()
        {
            int b = BorderWidth;
            RowTemplate f = FooterTemplate;
            int view = Math.Max(0, Height - 2 * b - (f == null ? 0 : f.Height));
            int total = TotalHeight();
            bool need = total > view && view > 0;
            barShown = need;
            bar.Visible = need;
            if (!need) { scroll = 0; return; }
            bar.Maximum = total - 1;
            bar.LargeChange = Math.Max(1, view);
            ScrollTo(scroll);
        }

        private void ScrollTo(int y)
        {
            int max = Math.Max(0, TotalHeight() - RowsArea().Height);
            scroll = Math.Max(0, Math.Min(max, y));
            if (barShown && bar.Value != scroll && scroll <= bar.Maximum) bar.Value = scroll;
            Invalidate();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateScrollBar();
        }

        private static void DrawRow(Graphics g, RowTemplate t, string[] data, Rectangle r, Font font)
        {
            if (t.BackColor.A > 0) using (Brush b = new SolidBrush(t.BackColor)) g.FillRectangle(b, r);
            foreach (CellTemplate cell in t.CellTemplates)
            {
                // A cell reaching past the row's right edge is drawn to that edge, so right-aligned text ends in view.
                int width = Math.Min(cell.Size.Width, r.Width - cell.Location.X);
                if (cell.Visible && width > 0)
                    cell.Draw(g, new Rectangle(r.X + cell.Location.X, r.Y + cell.Location.Y, width, cell.Size.Height), data, font);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Graphics g = e.Graphics;
            Rectangle view = RowsArea();
            g.SetClip(view);
            int y = view.Top - scroll;
            foreach (Row row in rows)
            {
                RowTemplate t = TemplateOf(row);
                if (t == null || t.Height <= 0) continue;
                Rectangle r = new Rectangle(view.Left, y, view.Width, t.Height);
                if (r.Bottom > view.Top && r.Top < view.Bottom)
                {
                    DrawRow(g, t, row.StringData, r, Font);
                    if (gridLines) using (Pen p = new Pen(Color.LightGray)) g.DrawLine(p, r.Left, r.Bottom - 1, r.Right, r.Bottom - 1);
                }
                y += t.Height;
            }
            g.ResetClip();
            RowTemplate f = FooterTemplate;
            if (f != null && f.Height > 0)
            {
                Rectangle r = new Rectangle(view.Left, view.Bottom, Width - 2 * BorderWidth, f.Height);
                g.SetClip(r);
                DrawRow(g, f, footer.StringData, r, Font);
                g.ResetClip();
            }
            if (borderStyle != BorderStyle.None)
                ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, borderStyle == BorderStyle.Fixed3D ? ButtonBorderStyle.Inset : ButtonBorderStyle.Solid);
        }

        private Hit HitTest(Point p)
        {
            Rectangle view = RowsArea();
            if (!view.Contains(p)) return null;
            int y = view.Top - scroll;
            foreach (Row row in rows)
            {
                RowTemplate t = TemplateOf(row);
                int h = t == null ? 0 : t.Height;
                if (h > 0 && p.Y >= y && p.Y < y + h)
                {
                    Hit hit = new Hit { Row = row };
                    for (int i = t.CellTemplates.Count - 1; i >= 0; i--)
                    {
                        CellTemplate c = t.CellTemplates[i];
                        if (c.Visible && new Rectangle(view.Left + c.Location.X, y + c.Location.Y, c.Size.Width, c.Size.Height).Contains(p))
                        {
                            hit.CellIndex = i;
                            hit.OnButton = c is ButtonCell;
                            break;
                        }
                    }
                    return hit;
                }
                y += h;
            }
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (FocusOnClick && !Focused && CanFocus) Focus();
            base.OnMouseDown(e);
            down = null;
            dragging = false;
            if (e.Button != MouseButtons.Left) return;
            downPoint = e.Location;
            downScroll = scroll;
            down = HitTest(e.Location);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Button != MouseButtons.Left || !TouchScrolling) return;
            int dy = e.Y - downPoint.Y;
            if (!dragging && Math.Abs(dy) > Math.Max(1, TouchSensitivity)) dragging = true;
            if (dragging) ScrollTo(downScroll - dy);
        }

        // A tap (not a drag) selects its row before MouseUp is raised, then raises RowSelect when the
        // selection moved, then ButtonClick on a button cell or CellClick elsewhere.
        protected override void OnMouseUp(MouseEventArgs e)
        {
            Hit hit = dragging || e.Button != MouseButtons.Left ? null : down;
            down = null;
            dragging = false;
            bool moved = hit != null && hit.Row != selected;
            if (hit != null) Select(hit.Row, false);
            base.OnMouseUp(e);
            if (hit == null || rows.IndexOf(hit.Row) < 0) return;
            if (moved)
            {
                EventHandler<RowEventArgs> select = RowSelect;
                if (select != null) select(this, new RowEventArgs(hit.Row));
            }
            CellEventArgs args = new CellEventArgs(hit.Row, rows.IndexOf(hit.Row), hit.CellIndex);
            EventHandler<CellEventArgs> handler = hit.OnButton ? ButtonClick : CellClick;
            if (handler != null) handler(this, args);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            ScrollTo(scroll - e.Delta / 120 * bar.SmallChange * 2);
        }

        protected override bool IsInputKey(Keys keyData)
        {
            if (KeyNavigation && (keyData == Keys.Up || keyData == Keys.Down)) return true;
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (!KeyNavigation || e.Handled || rows.Count == 0 || (e.KeyCode != Keys.Up && e.KeyCode != Keys.Down)) return;
            int i = selected == null ? -1 : rows.IndexOf(selected);
            int next = e.KeyCode == Keys.Up ? Math.Max(0, i - 1) : Math.Min(rows.Count - 1, i + 1);
            if (next == i) return;
            Row row = rows[next];
            Select(row, true);
            EnsureVisible(row);
            e.Handled = true;
        }
    }
}
