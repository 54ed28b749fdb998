using Xunit;
public class PrinterTests
{
    [Fact]
    public void ClosedPrinterRefuses()
    {
        var p = new Cydevik.SELVEMEX.Printer.Printer();
        Assert.False(p.IsOpened());
    }
}
