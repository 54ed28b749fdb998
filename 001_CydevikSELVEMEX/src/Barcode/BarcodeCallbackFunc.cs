/*
 * Declares a void delegate taking a string, a byte and an int.
 */
namespace Cydevik.SELVEMEX.Barcode
{
    public delegate void BarcodeCallbackFunc(string data, byte type, int args);
}
