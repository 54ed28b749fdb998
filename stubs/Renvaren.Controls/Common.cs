// Stand-in for the outside Renvaren.Controls library: the shared border style, the image list 004 uses,
// and the drawing helpers the stand-in controls share. Built on desktop WinForms and System.Drawing.
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Renvaren.Controls
{
    /// <summary>Border look of a box. NoBorders draws none, the Round* styles a rounded frame, the rest a single line.</summary>
    public enum RenvarenBorderStyle
    {
        Single, NoBorders, Bumped, FixedSingle, Flat, Flat3D, LowerBevel, Lowered, Raised3D, Roll, Round, RoundCorner,
        RoundEdges, RoundEdges16, RoundedFlat, RoundedRect, RoundedRectangle, SingleLine, Squared, Sunken, ThreeD
    }

    /// <summary>A list of images kept at ImageSize.</summary>
    public class ImageListEx : Component, ISupportInitialize
    {
        private readonly ImageList list = new ImageList();

        public ImageList.ImageCollection Images { get { return list.Images; } }
        public Size ImageSize { get { return list.ImageSize; } set { list.ImageSize = value; } }
        public SizeF AutoScaleDimensions { get; set; }

        // 004's UIReader fills an image list read from XML between these two calls.
        public void BeginInit() { }
        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            if (disposing) list.Dispose();
            base.Dispose(disposing);
        }
    }

    internal static class Painter
    {
        public static bool IsRound(RenvarenBorderStyle style)
        {
            return style.ToString().StartsWith("Round");
        }

        public static GraphicsPath RoundRect(Rectangle r, int corner)
        {
            GraphicsPath path = new GraphicsPath();
            int d = System.Math.Min(corner * 2, System.Math.Min(r.Width, r.Height));
            if (d <= 0) { path.AddRectangle(r); return path; }
            path.AddArc(r.X, r.Y, d, d, 180, 90);
            path.AddArc(r.Right - d, r.Y, d, d, 270, 90);
            path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90);
            path.AddArc(r.X, r.Bottom - d, d, d, 90, 90);
            path.CloseFigure();
            return path;
        }

        /// <summary>Draws the frame of a control of the given size.</summary>
        public static void Border(Graphics g, Size size, RenvarenBorderStyle style, Color color, int corner)
        {
            if (style == RenvarenBorderStyle.NoBorders || size.Width < 2 || size.Height < 2) return;
            Rectangle r = new Rectangle(0, 0, size.Width - 1, size.Height - 1);
            using (Pen pen = new Pen(color.IsEmpty || color.A == 0 ? Color.DimGray : color))
            {
                if (IsRound(style))
                {
                    g.SmoothingMode = SmoothingMode.AntiAlias;
                    using (GraphicsPath path = RoundRect(r, corner)) g.DrawPath(pen, path);
                    g.SmoothingMode = SmoothingMode.Default;
                }
                else g.DrawRectangle(pen, r);
            }
        }

        /// <summary>A colour a native box can take: transparent falls back to the nearest solid parent colour.</summary>
        public static Color Solid(Color color, Control owner)
        {
            for (Control c = owner.Parent; color.A < 255 && c != null; c = c.Parent)
                if (c.BackColor.A == 255) return c.BackColor;
            return color.A < 255 ? SystemColors.Window : color;
        }

        public static Brush Gradient(Rectangle r, Color start, Color end, bool vertical)
        {
            if (r.Width <= 0 || r.Height <= 0 || start == end) return new SolidBrush(start);
            return new LinearGradientBrush(r, start, end, vertical ? LinearGradientMode.Vertical : LinearGradientMode.Horizontal);
        }
    }
}
