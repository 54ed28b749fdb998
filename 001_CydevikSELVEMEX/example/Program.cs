using System;
using System.Text;
using System.Threading;
using Cydevik.SELVEMEX.Barcode;
using Cydevik.SELVEMEX.Printer;

// Example for the device library: prints a few lines and a barcode, then reads one queued scan.
// On the stand-ins (stubs/native) the printer writes to device/printer.txt and a scan is a line
// queued in device/barcode.txt (DEVICE_DIR names another folder).
static class Program
{
    static int Main()
    {
        var printer = new Printer();
        if (!printer.Open(0))
        {
            Console.WriteLine("printer not available");
            return 1;
        }
        printer.SetLineSpacing(Printer.LINESPACING_DEFAULT);
        printer.PrintText("SELVEMEX example\r\n", Printer.OPTION_DOUBLEHEIGHT | Printer.OPTION_CENTERALIGN);
        printer.PrintText(DateTime.Now.ToString("yyyy-MM-dd HH:mm") + "\r\n", Printer.OPTION_DEFAULT);
        printer.PrintText("Total 12.50\r\n", Printer.OPTION_EMPHASIZE);
        printer.PrintBarcode("LOC0042", 75, Printer.BARCODE_WIDTH_NORMAL, Printer.BARCODE_CODE128, Printer.BARCODE_ALIGN_CENTER);
        Console.WriteLine("printed, status " + printer.WaitUntilPrintEnd());
        printer.Close();

        var barcode = new Barcode();
        if (!barcode.Open(true))
        {
            Console.WriteLine("barcode reader not available");
            return 1;
        }
        var buf = new StringBuilder(1024);
        int read = 0;
        Console.WriteLine("waiting up to 30 s for a scan");
        for (int i = 0; i < 300 && !barcode.GetDecodeData(buf, buf.Capacity, ref read); i++)
            Thread.Sleep(100);
        Console.WriteLine(read > 0 ? "scanned " + buf : "no scan");
        barcode.Close();
        return read > 0 ? 0 : 2;
    }
}
