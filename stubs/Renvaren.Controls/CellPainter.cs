// Part of the stand-in for the outside Renvaren.Controls library: the drawing of template cells,
// shared by the AdvancedList and AdvancedComboBox stand-ins.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Renvaren.Controls
{
    internal static class CellPainter
    {
        /// <summary>The field a cell is bound to, or null when the column is unbound or out of range.</summary>
        public static string Field(string[] data, int column)
        {
            return data != null && column >= 0 && column < data.Length ? data[column] : null;
        }

        public static void Text(Graphics g, string text, Font font, Color color, Rectangle r, ContentAlignment align)
        {
            if (string.IsNullOrEmpty(text) || r.Width <= 0 || r.Height <= 0) return;
            using (StringFormat f = new StringFormat())
            using (Brush b = new SolidBrush(color.IsEmpty ? Color.Black : color))
            {
                f.Alignment = Horizontal(align) < 0 ? StringAlignment.Near : Horizontal(align) > 0 ? StringAlignment.Far : StringAlignment.Center;
                f.LineAlignment = Vertical(align) < 0 ? StringAlignment.Near : Vertical(align) > 0 ? StringAlignment.Far : StringAlignment.Center;
                f.Trimming = StringTrimming.EllipsisCharacter;
                g.DrawString(text, font, b, r, f);
            }
        }

        /// <summary>Draws image number index of the list (the field's number, else fallback); resize scales it into the cell,
        /// transparent leaves out the colour of its bottom-left pixel.</summary>
        public static void Image(Graphics g, ImageList list, string field, int fallback, Rectangle r, ContentAlignment align, bool resize, bool transparent)
        {
            int index;
            if (!int.TryParse((field ?? "").Trim(), out index)) index = fallback;
            if (list == null || index < 0 || index >= list.Images.Count) return;
            using (Image img = list.Images[index])
            {
                Size s = img.Size;
                if (resize)
                {
                    float k = Math.Min((float)r.Width / s.Width, (float)r.Height / s.Height);
                    s = new Size(Math.Max(1, (int)(s.Width * k)), Math.Max(1, (int)(s.Height * k)));
                }
                int h = Horizontal(align), v = Vertical(align);
                Rectangle dst = new Rectangle(h < 0 ? r.X : h > 0 ? r.Right - s.Width : r.X + (r.Width - s.Width) / 2,
                    v < 0 ? r.Y : v > 0 ? r.Bottom - s.Height : r.Y + (r.Height - s.Height) / 2, s.Width, s.Height);
                using (ImageAttributes attr = new ImageAttributes())
                {
                    Bitmap bmp = img as Bitmap;
                    if (transparent && bmp != null)
                    {
                        Color key = bmp.GetPixel(0, bmp.Height - 1);
                        attr.SetColorKey(key, key);
                    }
                    g.DrawImage(img, dst, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, attr);
                }
            }
        }

        public static void Button(Graphics g, string text, Font font, Color fore, Color back, Color border, Rectangle r)
        {
            if (r.Width <= 1 || r.Height <= 1) return;
            Rectangle frame = new Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1);
            using (var path = Painter.RoundRect(frame, 3))
            {
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                using (Brush b = new SolidBrush(back)) g.FillPath(b, path);
                using (Pen p = new Pen(border)) g.DrawPath(p, path);
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default;
            }
            Text(g, text, font, fore, r, ContentAlignment.MiddleCenter);
        }

        private static int Horizontal(ContentAlignment a)
        {
            if ((a & (ContentAlignment.TopLeft | ContentAlignment.MiddleLeft | ContentAlignment.BottomLeft)) != 0) return -1;
            if ((a & (ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight)) != 0) return 1;
            return 0;
        }

        private static int Vertical(ContentAlignment a)
        {
            if ((a & (ContentAlignment.TopLeft | ContentAlignment.TopCenter | ContentAlignment.TopRight)) != 0) return -1;
            if ((a & (ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight)) != 0) return 1;
            return 0;
        }
    }
}
