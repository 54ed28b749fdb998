// Stand-in for the outside Renvaren.Controls.AdvancedComboBox namespace: drop-down lists whose items are drawn
// with the cells of item templates, on the desktop WinForms ComboBox. Templates(0) draws the closed box.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace Renvaren.Controls.AdvancedComboBox
{
    public enum Alignment { MiddleLeft, TopLeft }

    /// <summary>The data column a cell shows; -1 means none.</summary>
    public class CellSource
    {
        public CellSource() { ColumnIndex = -1; }
        public int ColumnIndex { get; set; }
    }

    public abstract class CellTemplate
    {
        private readonly CellSource source = new CellSource();

        public Alignment Alignment { get; set; }
        public CellSource CellSource { get { return source; } }
        public string DesignName { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }

        internal ContentAlignment ContentAlignment
        {
            get { return Alignment == Alignment.TopLeft ? ContentAlignment.TopLeft : ContentAlignment.MiddleLeft; }
        }

        internal abstract void Draw(Graphics g, Rectangle r, string[] data, Font font, Color fore);
    }

    public class TextCell : CellTemplate
    {
        public Color ForeColor { get; set; }
        public Font TextFont { get; set; }

        internal override void Draw(Graphics g, Rectangle r, string[] data, Font font, Color fore)
        {
            CellPainter.Text(g, CellPainter.Field(data, CellSource.ColumnIndex), TextFont ?? font, ForeColor.IsEmpty ? fore : ForeColor, r, ContentAlignment);
        }
    }

    public class ImageCell : CellTemplate
    {
        public ImageList ImageList { get; set; }
        public int ImageListIndex { get; set; }

        internal override void Draw(Graphics g, Rectangle r, string[] data, Font font, Color fore)
        {
            CellPainter.Image(g, ImageList, CellPainter.Field(data, CellSource.ColumnIndex), ImageListIndex, r, ContentAlignment, false, false);
        }
    }

    public class ItemTemplate
    {
        private readonly Collection<CellTemplate> cells = new Collection<CellTemplate>();

        public ItemTemplate() { Height = 20; }

        public Collection<CellTemplate> CellTemplates { get { return cells; } }
        public Color BackColor { get; set; }
        public int Height { get; set; }
    }

    /// <summary>An item: its fields, and the templates it is drawn with in the list (normal and highlighted).</summary>
    public class ListItem
    {
        public int TemplateIndex { get; set; }
        public int SelectedTemplateIndex { get; set; }
        public string[] StringData { get; set; }

        public override string ToString()
        {
            return StringData != null && StringData.Length > 0 ? StringData[0] ?? "" : "";
        }
    }

    /// <summary>The items of an AdvancedComboBox, in the order they were added.</summary>
    public class ListItemCollection
    {
        private readonly AdvancedComboBox owner;

        internal ListItemCollection(AdvancedComboBox owner) { this.owner = owner; }

        public ListItem this[int index] { get { return (ListItem)owner.BaseItems[index]; } }
        public int Count { get { return owner.BaseItems.Count; } }
        public ListItem SelectedItem { get { return owner.SelectedItem as ListItem; } }
        public int Add(ListItem item) { owner.Fit(item); return owner.BaseItems.Add(item); }
        public void Clear() { owner.BaseItems.Clear(); }
    }

    /// <summary>A drop-down list of ListItems drawn by template.</summary>
    public class AdvancedComboBox : ComboBox
    {
        // Mono's ComboBox neither scrolls nor sizes a list of variable-height items, so there every item takes the tallest height.
        private static readonly bool fixedHeights = Type.GetType("Mono.Runtime") != null;
        private readonly ListItemCollection items;
        private readonly List<ItemTemplate> templates = new List<ItemTemplate>();

        public AdvancedComboBox()
        {
            items = new ListItemCollection(this);
            DropDownStyle = ComboBoxStyle.DropDownList;
            DrawMode = fixedHeights ? DrawMode.OwnerDrawFixed : DrawMode.OwnerDrawVariable;
            IntegralHeight = false;
        }

        internal ObjectCollection BaseItems { get { return base.Items; } }

        public new ListItemCollection Items { get { return items; } }
        public List<ItemTemplate> Templates { get { return templates; } }
        public Color ArrowBoxForeColor { get; set; }
        public Color BorderColor { get; set; }
        public int BorderCornerSize { get; set; }
        public bool BorderShadow { get; set; }
        public RenvarenBorderStyle BorderStyle { get; set; }
        public Font CancelButtonFont { get; set; }
        public bool ListGridLines { get; set; }
        public int ListHeight { get { return DropDownHeight; } set { DropDownHeight = Math.Max(1, value); } }
        public bool TouchScrolling { get; set; }

        /// <summary>The first field of the selected item.</summary>
        public override string Text
        {
            get { ListItem item = SelectedItem as ListItem; return item == null ? "" : item.ToString(); }
            set { base.Text = value; }
        }

        private ItemTemplate Template(int index)
        {
            return index >= 0 && index < templates.Count ? templates[index] : null;
        }

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            if (!fixedHeights && (specified & BoundsSpecified.Height) != 0 && height > 8) ItemHeight = height - 6;
            base.SetBoundsCore(x, y, width, height, specified);
        }

        internal void Fit(ListItem item)
        {
            if (!fixedHeights) return;
            foreach (int i in new[] { item.TemplateIndex, item.SelectedTemplateIndex })
            {
                ItemTemplate t = Template(i);
                if (t != null && t.Height > ItemHeight) ItemHeight = Math.Min(255, t.Height);
            }
        }

        protected override void OnMeasureItem(MeasureItemEventArgs e)
        {
            base.OnMeasureItem(e);
            ListItem item = e.Index >= 0 && e.Index < BaseItems.Count ? BaseItems[e.Index] as ListItem : null;
            ItemTemplate t = item == null ? null : Template(item.TemplateIndex);
            if (t != null && t.Height > 0) e.ItemHeight = t.Height;
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            base.OnDrawItem(e);
            ListItem item = e.Index >= 0 && e.Index < BaseItems.Count ? BaseItems[e.Index] as ListItem : null;
            bool box = (e.State & DrawItemState.ComboBoxEdit) != 0;
            bool lit = (e.State & DrawItemState.Selected) != 0;
            ItemTemplate t = item == null ? null : box ? Template(0) : Template(lit ? item.SelectedTemplateIndex : item.TemplateIndex);
            Color back = t != null && t.BackColor.A > 0 ? t.BackColor : lit && !box ? SystemColors.Highlight : BackColor;
            using (Brush b = new SolidBrush(back)) e.Graphics.FillRectangle(b, e.Bounds);
            if (item == null) return;
            Color fore = lit && !box && (t == null || t.BackColor.A == 0) ? SystemColors.HighlightText : ForeColor;
            if (t == null)
            {
                CellPainter.Text(e.Graphics, item.ToString(), Font, fore, e.Bounds, ContentAlignment.MiddleLeft);
                return;
            }
            Region clip = e.Graphics.Clip;
            e.Graphics.SetClip(e.Bounds);
            foreach (CellTemplate cell in t.CellTemplates)
                cell.Draw(e.Graphics, new Rectangle(e.Bounds.X + cell.Location.X, e.Bounds.Y + cell.Location.Y, cell.Size.Width, cell.Size.Height), item.StringData, Font, fore);
            e.Graphics.Clip = clip;
        }
    }

    /// <summary>A plain drop-down list of strings.</summary>
    public class TouchComboBox : ComboBox
    {
        public TouchComboBox()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
        }

        public int BorderCornerSize { get; set; }

        /// <summary>The font of the list and the box.</summary>
        public new Font DefaultFont { get { return Font; } set { Font = value; } }
    }
}
