/*
 * Byte tags for kinds of cached drawing items.
 */
namespace Renvaren.UIElements.Internals
{
    using Renvaren.Drawing;
    using System.Drawing;
    using System.Windows.Forms;
    
    internal enum CacheItemType : byte
    {
        Undefined = 0,
        Bitmap = 1,
        CornerRegion = 2,
        CornerBitmap = 4,
        /// <summary>
        /// Every triangle value sets bit 0x01 like Bitmap, with its direction in its own high bit.
        /// </summary>
        TriangleLeft = 0x11,
        TriangleRight = 0x21,
        TriangleUp = 0x41,
        TriangleDown = 0x81
    }
}
