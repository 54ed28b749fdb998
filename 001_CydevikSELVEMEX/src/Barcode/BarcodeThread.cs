/*
 * Runs a polling loop meant for a worker thread: each pass blocks in the native wait for a scan on
 * the given handle, fetches the decoded text and its type byte, and hands them with the caller's
 * integer argument to the callback, until Kill clears the run flag.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Threading;

namespace Cydevik.SELVEMEX.Barcode
{
    public class BarcodeThread
    {
        [DllImport("bbappapi.dll", EntryPoint = "BBBarcodeWaitReading")]
	    private static extern Int32  BBBarcodeWaitReading(Int32 barcodeHandle);

        [DllImport("bbappapi.dll", EntryPoint = "BBBarcodeGetDecodeDataNType")]
        private static extern Int32 BBBarcodeGetDecodeDataNType(Int32 barcodeHandle, StringBuilder buffer, ref Byte type, Int32 bufSize, ref Int32 readSize);

	    public bool m_bThisState;
        private Int32 m_nHandle;
        BarcodeCallbackFunc m_callback;
        private Int32 m_nArgs;
        public StringBuilder buf;
        public BarcodeThread(Int32 barcodeHandle, BarcodeCallbackFunc func, Int32 args)
        {
            m_nHandle = barcodeHandle;
            m_callback = func;
            m_nArgs = args;
            m_bThisState = true;
        }

        public void Kill()
        {
            m_bThisState = false;
        }

        public void ThreadProc()
        {
            int res = 0;

            // The flag is only checked here, so after Kill the loop ends once the current native
            // wait returns.
            while (m_bThisState == true)
            {
                res = BBBarcodeWaitReading(m_nHandle);

                if (res == 0)
                {                    
                    buf = new StringBuilder(1024);
                    Int32 bufSize = buf.Capacity;
                    Int32 readSize = 0;
                    Byte type = 0;
                    
                    res = BBBarcodeGetDecodeDataNType(m_nHandle, buf, ref type, bufSize, ref readSize);

                    // A failed fetch goes straight back to waiting and skips the 10 ms sleep.
                    if (res != 0) 
                        continue;

                    // The callback runs on this loop's thread, not on the thread that created the
                    // object.
                    m_callback(buf.ToString(), type, m_nArgs);	//callback!!!

                }
                Thread.Sleep(10);
            }
        }
    }
}
