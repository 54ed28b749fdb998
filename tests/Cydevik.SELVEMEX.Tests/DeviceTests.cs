/*
 * Drives 001's printer, barcode, card reader, camera and phone classes end to end. Barcode, card
 * and SMS input is queued by writing a file before the device opens. Output is checked by reading
 * the printer, SMS and call files back. Callback tests wait on a ManualResetEvent with a
 * five-second limit, so a callback that never fires fails the test instead of hanging it. The last
 * test calls devices that are closed or were never opened and expects each call to be refused.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Threading;
using Cydevik.SELVEMEX.Barcode;
using Cydevik.SELVEMEX.Camera;
using Cydevik.SELVEMEX.CardReader;
using Cydevik.SELVEMEX.Phone;
using Cydevik.SELVEMEX.Printer;
using Xunit;

// 001's device classes over the native stand-ins (stubs/native), which keep their files in
// DEVICE_DIR: every test gets a fresh folder.
public class DeviceTests
{
    /// <summary>
    /// xUnit builds a new instance for every test, so each test gets its own folder; the "N" format
    /// gives 32 hex digits with no hyphens.
    /// </summary>
    readonly string dir = Path.Combine(Path.GetTempPath(), "selvemex-" + Guid.NewGuid().ToString("N"));

    public DeviceTests()
    {
        Directory.CreateDirectory(dir);
        Environment.SetEnvironmentVariable("DEVICE_DIR", dir);
    }

    string Device(string name) { return Path.Combine(dir, name); }

    [Fact]
    public void PrintsTextBarcodeAndBitmap()
    {
        string logo = Device("logo.bmp");
        // The path and the 8x4 size of this bitmap both reappear in the expected printer log.
        using (var bmp = new Bitmap(8, 4)) bmp.Save(logo, System.Drawing.Imaging.ImageFormat.Bmp);
        var p = new Printer();
        Assert.True(p.Open(0));
        Assert.True(p.SetDensity(Printer.DENSITY_100PERCENT));
        Assert.True(p.PrintText("Totale 12,50\r\n", Printer.OPTION_DOUBLEHEIGHT));
        Assert.True(p.PrintBarcode("LOC0042", 75, Printer.BARCODE_WIDTH_NORMAL, Printer.BARCODE_CODE128, Printer.BARCODE_ALIGN_CENTER));
        Assert.True(p.PrintBitmap(logo, Printer.BITMAP_NORMAL));
        // WaitUntilPrintEnd is checked while the printer is still open; once it is closed the same
        // call answers ERROR_NOT_OPENED, as the last test shows.
        Assert.Equal(Printer.SUCCESS, p.WaitUntilPrintEnd());
        Assert.True(p.Close());
        Assert.Equal("[opt 0x10]Totale 12,50\r\n[barcode 0x49 h=75 w=3 align=2] LOC0042\n[bitmap " + logo + " 8x4 opt=0]\n",
            File.ReadAllText(Device("printer.txt")));
    }

    [Fact]
    public void ReadsQueuedScansByPollingAndCallback()
    {
        // Two scans are queued: the first line is taken by polling below, and the second, with a
        // field before the tab, is expected at the callback.
        File.WriteAllText(Device("barcode.txt"), "LOC0042\n0x1A\t8001234567890\n");
        var b = new Barcode();
        Assert.True(b.Open(true));
        var buf = new StringBuilder(64);
        int read = 0;
        Assert.True(b.GetDecodeData(buf, buf.Capacity, ref read));
        string got = null;
        var done = new ManualResetEvent(false);
        // The 5 passed here comes back as the callback's third argument, as the expected string
        // shows.
        Assert.True(b.SetCallbackFunc((data, type, args) => { got = data + " " + type + " " + args; done.Set(); }, 5));
        Assert.True(done.WaitOne(5000));
        Assert.True(b.Close());
        Assert.Equal("LOC0042", buf.ToString());
        // 7 is the length of "LOC0042", so read counts the characters written into buf, not its
        // capacity of 64.
        Assert.Equal(7, read);
        Assert.Equal("8001234567890 " + Barcode.CODE128 + " 5", got);
    }

    [Fact]
    public void ReadsQueuedSwipe()
    {
        // The swipe holds two tracks separated by '|'. The callback is expected to get the whole
        // line unchanged, together with the 7 given to StartAsyncReadData.
        File.WriteAllText(Device("card.txt"), "%B4111^ROSSI/MARIO^2512?|;4111=2512?|\n");
        var c = new CardReader();
        Assert.True(c.Open(0));
        string got = null;
        var done = new ManualResetEvent(false);
        c.StartAsyncReadData((arg, data) => { got = arg + " " + data; done.Set(); }, 7);
        Assert.True(done.WaitOne(5000));
        uint tracks = 0;
        var track2 = new StringBuilder(64);
        int size = track2.Capacity;
        Assert.True(c.GetReadTrack(ref tracks));
        // size goes in as the buffer's capacity. Track 2 is expected to be the text after the
        // first '|', without the separator.
        Assert.True(c.GetTrackData(2, track2, ref size));
        Assert.True(c.Close());
        Assert.Equal("7 %B4111^ROSSI/MARIO^2512?|;4111=2512?|", got);
        Assert.Equal(3u, tracks);
        Assert.Equal(";4111=2512?", track2.ToString());
    }

    [Fact]
    public void CapturesImageOfRequestedSize()
    {
        var cam = new Camera();
        Assert.True(cam.Open(IntPtr.Zero));
        // isSaveFile and auto_save make the capture write a file at capture_file_name, which is
        // loaded below to check the requested 864x640 size.
        var param = new CameraParameter { capture_width = 864, capture_height = 640, ImageQuality = 90, isSaveFile = 1,
            capture_file_name = new StringBuilder(Device("photo.jpg")), stillimage_savemode = save_mode.auto_save };
        Assert.Equal(Camera.BB_CAMERA_CODE_SUCCESS, cam.Capture(ref param));
        Assert.True(cam.Close());
        using (var img = Image.FromFile(Device("photo.jpg"))) Assert.Equal(new Size(864, 640), img.Size);
    }

    [Fact]
    public void SendsAndReadsSms()
    {
        // One inbox message is queued as date, sender and text separated by tabs; ReadNewSMS is
        // expected to split it into time, number and text.
        File.WriteAllText(Device("sms-inbox.txt"), "2024-05-06 07:08:09\t0287654321\tArrivo alle 9\n");
        var phone = new Phone();
        uint result = 1;
        Assert.NotEqual(0u, phone.Open(0, 0, 0, ref result, 0));
        Assert.True(phone.SendSMS("0212345678", "0287654321", "Incasso fatto", 0));
        var time = new SYSTEMTIME();
        var number = new StringBuilder(16);
        var text = new StringBuilder(80);
        Assert.True(phone.ReadNewSMS(time, number, (uint)number.Capacity, text, (uint)text.Capacity));
        Assert.True(phone.Close());
        // EndsWith skips whatever starts the outbox line. The fields follow the SendSMS arguments,
        // except that the last argument, 0, comes before the text.
        Assert.EndsWith("\t0212345678\t0287654321\t0\tIncasso fatto\n", File.ReadAllText(Device("sms-outbox.txt")));
        Assert.Equal("0287654321 Arrivo alle 9", number + " " + text);
        Assert.Equal(new DateTime(2024, 5, 6, 7, 8, 9), new DateTime(time.wYear, time.wMonth, time.wDay, time.wHour, time.wMinute, time.wSecond));
    }

    [Fact]
    public void DialsAndHangsUp()
    {
        var phone = new Phone();
        uint result = 1, grade = 0;
        bool inCall = false;
        Assert.NotEqual(0u, phone.Open(0, 0, 0, ref result, 0));
        Assert.True(phone.CallUp("0212345678"));
        // IsTraffic is called between CallUp and HangUp, so inCall reflects the call in progress.
        Assert.True(phone.IsTraffic(ref grade, ref inCall));
        Assert.True(phone.HangUp());
        Assert.True(phone.Close());
        Assert.True(inCall);
        // Each call log line ends with the action and the number, separated by tabs; dial is
        // expected first and hangup second.
        string[] log = File.ReadAllLines(Device("calls.txt"));
        Assert.EndsWith("\tdial\t0212345678", log[0]);
        Assert.EndsWith("\thangup\t0212345678", log[1]);
    }

    [Fact]
    public void RefusesCallsOnDevicesNotOpen()
    {
        var p = new Printer();
        Assert.True(p.Open(0));
        Assert.True(p.Close());
        Assert.False(p.PrintText("x", 0));
        Assert.Equal(Printer.ERROR_NOT_OPENED, p.WaitUntilPrintEnd());
        // Fresh objects that were never opened must each refuse, with false or with that device's
        // own error value.
        Assert.False(new Barcode().SetCallbackFunc((data, type, args) => { }, 0));
        Assert.Equal(Barcode.SC_ERR_NOHANDLEGRABBER, new Barcode().SetVirtualWedge(true));
        uint tracks = 0;
        Assert.False(new CardReader().GetReadTrack(ref tracks));
        var param = new CameraParameter();
        Assert.Equal(Camera.BB_CAMERA_CODE_ERR_INVALID_HANDLE, new Camera().Capture(ref param));
        Assert.False(new Phone().SendSMS("0212345678", "", "x", 0));
        // Open and Close alone write no printer.txt, and the refused PrintText adds nothing
        // either.
        Assert.False(File.Exists(Device("printer.txt")));
    }
}
