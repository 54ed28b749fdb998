/*
 * Option item that leads to a page and paints a right-pointing arrow at its right edge instead of
 * a control. The arrow image is loaded from the current theme the first time it is needed, unless
 * one has been assigned. The internal parent, scroll view and scroll position fields are for other
 * library code; nothing in this class reads or writes them.
 */
using System.Drawing;
using System.Xml.Serialization;
using Renvaren.UIElements.Internals;
using Renvaren.UIElements.Themes;
using System.Windows.Forms;

namespace Renvaren.UIElements
{
	/// <summary>
	/// Base class for option items that open a page. Draws an arrow as its right control.
	/// </summary>
	public class OptionBasePage : OptionLabel
	{
		private Bitmap m_actionImage;
		internal OptionBasePage m_parent;
		internal UIScrollView m_scrollView;
		internal Point m_lastScrollPos = Point.Empty;

		public OptionBasePage()
            : base((string)null)
		{
		}
        public OptionBasePage(string title)
            : base(title)
		{
		}
        public OptionBasePage(OptionLabelType type, string title, string subtitle)
            : base(type, title, subtitle)
        {
        }

        /// <summary>
        /// Right-aligns the arrow with a DPI-scaled 5 pixel gap and centers it vertically. For
        /// example, a 40 pixel high row with a 16 pixel image puts the image top at rect.Top + 12.
        /// Nothing is drawn when no image is available.
        /// </summary>
        protected internal override void DrawRightControl(UIPaintEventArgs e, Rectangle rect, Point pos)
        {
            Bitmap img = ArrowBitmap;
            if (img != null)
            {
                int w = img.Width;
                int h = img.Height;

                int off=Constants.DPIScaleX(5);
                Rectangle imgRect = new Rectangle(rect.Right - w-off, rect.Top + (rect.Height - h) / 2, w, h);

                Renvaren.Drawing.GraphicsEx.DrawImageEx(e.Graphics, img, imgRect, 0, 0, w, h, null);
            }
        }

        public virtual Bitmap ArrowBitmap
        {
            get
            {
                if (m_actionImage == null)
                {
                    // Assigns through the setter so the loaded theme image is cached and the item
                    // repaints.
                    this.ArrowBitmap = UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.ArrowRight);
                }
                return m_actionImage;
            }
            set
            {
                m_actionImage = value;
                this.Invalidate();
            }
        }

        protected bool ShouldSerializeArrowBitmap()
        {
            return (m_actionImage != null && m_actionImage != UIThemeManager.CurrentTheme.LoadImage(ResourceImagesName.ArrowRight));
        }

        /// <summary>
        /// The base version returns null; types that derive from this one can override it to return
        /// a form for the view.
        /// </summary>
        protected internal virtual UIBaseForm GetForm(UIOptionView view) 
        {
            return null;
        }

    }
}
