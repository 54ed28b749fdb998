/*
 * Bit flags for auto-scroll state: low bits for thread, touch and test state, high bits for
 * capabilities.
 */
namespace Renvaren.UIElements.Internals
{
    using System;
    using System.Windows.Forms;

    [Flags]
    internal enum AutoScrollFlags
    {
        NONE = 0,
        THREAD_MOVE = 1,
        THREAD_FINISHING = 2,
        THREAD_MOVE_MASK = 3,
        HorizontalTouch = 0x10,
        VerticalTouch = 0x20,
        /// <summary>
        /// Equals HorizontalTouch | VerticalTouch.
        /// </summary>
        TouchMove = 0x30,
        ExternCtrlTestedH = 0x40,
        ExternCtrlTestedV = 0x80,
        EnableLoopScroll = 0x10000,
        CanScrollIn_H_or_V = 0x20000,
        CanScrollIn_H_and_V = 0x40000,
        ScrollStarted = 0x80000,
        IsClosing = 0x100000,
        CanScroll = 0x200000,
        CanSnap = 0x400000,
        /// <summary>
        /// Includes the CanSnap bit plus 0x800000, so a CanSnap test also matches CanSnapToPage.
        /// </summary>
        CanSnapToPage = 0xc00000,
        MouseEventEnded = 0x1000000,
        MultyMovements = 0x2000000
    }
}
