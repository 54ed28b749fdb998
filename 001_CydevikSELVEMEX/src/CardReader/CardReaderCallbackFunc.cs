/*
 * Declares a void delegate that receives a uint argument and a string.
 */
namespace Cydevik.SELVEMEX.CardReader
{
    public delegate void CardReaderCallbackFunc(uint arg, string data);
}
