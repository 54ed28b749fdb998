// Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Windows CE soft keyboard (a device part).
// There is no soft keyboard here: it only keeps Enabled, the one member the callers use.
namespace Microsoft.WindowsCE.Forms
{
    public class InputPanel
    {
        public bool Enabled { get; set; }
    }
}
