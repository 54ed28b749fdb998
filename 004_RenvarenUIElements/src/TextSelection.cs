/*
 * Holds a text selection as a start index and length, with the foreground and background brushes
 * used to draw it; Empty describes no selection.
 */
using System.Drawing;

namespace Renvaren.UIElements
{
    internal struct TextSelection
    {
        public SolidBrush ForeBrush;
        public SolidBrush BackBrush;
        public int Length;
        public int StartIndex;

        public TextSelection(SolidBrush selectedBrush)
        {
            ForeBrush = null;
            BackBrush = null;

            Length = 0;
            // A start of -1 means no range is selected, which is distinct from a selection
            // beginning at index 0.
            StartIndex = -1;
        }

        public TextSelection(int start, int len, SolidBrush selectedBrush,SolidBrush selectedBackBrush)
        {
            StartIndex = start;
            Length = len;

            ForeBrush = selectedBrush;
            BackBrush = selectedBackBrush;
        }

        public static TextSelection Empty = new TextSelection(null);
    }
}
