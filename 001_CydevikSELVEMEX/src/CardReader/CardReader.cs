/*
 * Wraps the native card reader: CardReader owns the handle and CardreadThread polls it on a
 * background thread. StartAsyncReadData builds a poller with the current handle, callback and
 * argument and starts it; the poller reads track 0 into a 1024-capacity buffer every 10 ms and
 * calls back with the text whenever the read returns 0. StopAsyncReadData clears the poller's flag
 * and then calls the native stop, and Close runs that stop before releasing the handle.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Threading;

namespace Cydevik.SELVEMEX.CardReader
{
    public class CardreadThread
    {
        public bool m_bThisState;
        uint m_nHandle;
        uint m_nArgs;
        CardReaderCallbackFunc m_callbackFunc;

        [DllImport("bbappapi.dll", EntryPoint = "BBCardReaderReadString")]
        private static extern UInt32 _BBCardReaderReadData(UInt32 cardreaderHandle, UInt32 track, StringBuilder data);

        /// <summary>
        /// Leaves the run flag false, so ThreadProc on an instance built this way returns at once.
        /// </summary>
        public CardreadThread()
        {
            m_bThisState = false;        
        }

        public CardreadThread(uint cardreaderHandle, CardReaderCallbackFunc callback, uint args)
        {
            m_nHandle = cardreaderHandle;
            m_callbackFunc = callback;
            m_nArgs = args;
            m_bThisState = true;
           
        }

        public void Kill()
        {
            m_bThisState = false;
        }

        public void ThreadProc()
        {
            uint ret = 0;
            string str;
            // One buffer serves every pass; each callback receives a separate string made by
            // ToString.
            StringBuilder buf = new StringBuilder(1024);

            while (m_bThisState == true)
            {                
                ret = _BBCardReaderReadData(m_nHandle, 0, buf);

                if (ret == 0)
                {
                    str = buf.ToString();
                    // Runs on the poller thread, with the argument before the text, the reverse of
                    // the order in the barcode callback.
                    m_callbackFunc(m_nArgs, str);
                }
                Thread.Sleep(10);
            }

        }
    }

    public class CardReader
    {
        #region Constants
        public const UInt32 SUCCESS = 0x00;
        #endregion

        #region Private Members
        Thread m_thread;
        CardreadThread m_threadHandler;
        uint m_nCardReaderHandle;
        bool m_bThreadIsRunning; 
        #endregion 

        #region API Func

        [DllImport("bbappapi.dll", EntryPoint = "BBCardReaderOpen")]
        private static extern UInt32 _BBCardReaderOpen(UInt32 reserved);

        [DllImport("bbappapi.dll", EntryPoint="BBCardReaderGetReadTrack")]
        private static extern Int32 _BBCardReaderGetReadTrack(UInt32 cardreaderHandle, ref UInt32 readTrack);
        
        [DllImport("bbappapi.dll", EntryPoint = "BBCardReaderReadCardData")]
        private static extern UInt32 _BBCardReaderReadCardData(UInt32 cardreaderHandle, UInt32 track, StringBuilder buffer, ref Int32 bufferSize);

        [DllImport("bbappapi.dll", EntryPoint="BBCardReaderClose")]
        private static extern Int32 _BBCardReaderClose(UInt32 cardreaderHandle);

        [DllImport("bbappapi.dll", EntryPoint="BBCardReaderStopAsyncReadData")]
        private static extern UInt32 _BBCardReaderStopAsyncReadData(UInt32 cardreaderHandle);
        
        #endregion
        
        #region Constructor
        public CardReader()
        {
            Init();
        }
        #endregion

        #region Destructor
         ~CardReader()
         {
             Close();
         }
        #endregion

        #region private functions
         private void Init()
         {
             m_threadHandler = null;
             m_nCardReaderHandle = 0;
             m_bThreadIsRunning = false;
         }
        #endregion

        #region Methods

         #region CAUTION!!!
         /// <summary>
         /// Already open counts as success, and the reserved argument is not forwarded: the native
         /// open always receives 0.
         /// </summary>
         public bool Open(int reserved)
         {
             if (IsOpened())
                 return true;
 
             m_nCardReaderHandle = _BBCardReaderOpen(0);
 
             if (IsOpened() == false)
                 return false;
             return true;
         } 
        #endregion

        public bool IsOpened()
        {
            if (m_nCardReaderHandle == 0)
                return false;

            return true;
        }

        /// <summary>
        /// Only one poller runs at a time: a second call while running is ignored even if it passes
        /// a different callback. The handle is copied into the poller here, so a later Close or
        /// Open does not change the value it polls.
        /// </summary>
        public void StartAsyncReadData(CardReaderCallbackFunc f, uint args)
        {
            if (m_bThreadIsRunning)
                return;

            m_threadHandler = new CardreadThread(m_nCardReaderHandle, f, args);
            m_thread = new Thread(new ThreadStart(m_threadHandler.ThreadProc));
            m_bThreadIsRunning = true;
            m_thread.Start();
        }

        /// <summary>
        /// Clearing the flag first keeps the loop from starting another read after the native stop
        /// returns.
        /// </summary>
        public void StopAsyncReadData()
        {
            m_threadHandler.Kill();
            m_bThreadIsRunning = false;
           
            _BBCardReaderStopAsyncReadData(m_nCardReaderHandle);

        } 

        public bool GetReadTrack(ref uint readTrack)
        {
            if (IsOpened() == false)
                return false;

            if (_BBCardReaderGetReadTrack(m_nCardReaderHandle, ref readTrack) != 0) 
                return false;
            return true;
        }

        /// <summary>
        /// Reads a chosen track, unlike the poller which always reads track 0; bufSize goes to the
        /// native call by ref.
        /// </summary>
        public bool GetTrackData(uint track, StringBuilder buf, ref int bufSize)
        {

            if (IsOpened() == false)
                return false;

            if (_BBCardReaderReadCardData(m_nCardReaderHandle, track, buf, ref bufSize) != SUCCESS)
                return false;

            return true;
                
        }

        /// <summary>
        /// The poller is stopped before the handle check so it is not left reading a released
        /// handle; a failed native close keeps the handle for another try.
        /// </summary>
        public bool Close()
        {
            if (m_bThreadIsRunning == true)
                StopAsyncReadData();

            if (IsOpened() == false)
                return true;

            if (_BBCardReaderClose(m_nCardReaderHandle) != 0)
                return false;

            m_nCardReaderHandle = 0;
            return true;
        }

        #endregion
    }
}
