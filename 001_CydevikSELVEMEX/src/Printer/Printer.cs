/*
 * Wraps the native printer API behind an object that owns one printer handle, where 0 means
 * closed. Open obtains the handle, Close releases it and the finalizer calls Close. The setting
 * and printing methods check IsOpened, call the native function and fold its status into a bool
 * that is true only for 0, so a closed printer and a native failure look the same to the caller.
 * FeedUntilMark and WaitUntilPrintEnd return a numeric code instead, using ERROR_NOT_OPENED (201)
 * for a closed printer.
 */
using System;
using System.Runtime.InteropServices;

namespace Cydevik.SELVEMEX.Printer
{
    public class Printer
    {
        #region Constants
        /// <summary>
        /// Bit flags meant to be combined with OR, as OPTION_DOUBLESIZE shows: 0x08 | 0x10 = 0x18;
        /// OPTION_EMPHASIZE | OPTION_CENTERALIGN gives 0x03.
        /// </summary>
        public const UInt32 OPTION_DEFAULT       = 0x00;
        public const UInt32 OPTION_EMPHASIZE     = 0x01;
        public const UInt32 OPTION_CENTERALIGN   = 0x02;
        public const UInt32 OPTION_RIGHTALIGN    = 0x04;
        public const UInt32 OPTION_DOUBLEWIDTH   = 0x08;
        public const UInt32 OPTION_DOUBLEHEIGHT  = 0x10;
        public const UInt32 OPTION_DOUBLESIZE    = (OPTION_DOUBLEWIDTH|OPTION_DOUBLEHEIGHT);
        public const UInt32 OPTION_UNDERLINE     = 0x20;

        /// <summary>
        /// Density steps run 0x00 to 0x08, each 10 percent above the last, so the default 0x03 is
        /// 60 + 3 × 10 = 90 percent.
        /// </summary>
        public const UInt32 DENSITY_60PERCENT    = 0x00;
        public const UInt32 DENSITY_70PERCENT    = 0x01;
        public const UInt32 DENSITY_80PERCENT    = 0x02;
        public const UInt32 DENSITY_90PERCENT    = 0x03;
        public const UInt32 DENSITY_100PERCENT   = 0x04;
        public const UInt32 DENSITY_110PERCENT   = 0x05;
        public const UInt32 DENSITY_120PERCENT   = 0x06;
        public const UInt32 DENSITY_130PERCENT   = 0x07;
        public const UInt32 DENSITY_140PERCENT   = 0x08;
        public const UInt32 DENSITY_DEFAULT      = DENSITY_90PERCENT;
        public const UInt32 DENSITY_MIN          = DENSITY_60PERCENT;
        public const UInt32 DENSITY_MAX          = DENSITY_140PERCENT;

        /// <summary>
        /// Line spacing values fit in one byte, up to 0xff, with 24 as the default.
        /// </summary>
        public const UInt32 LINESPACING_ONESIXTH = 24;
        public const UInt32 LINESPACING_DEFAULT  = LINESPACING_ONESIXTH;
        public const UInt32 LINESPACING_MAX      = 0xff;

        /// <summary>
        /// Symbology codes passed unchanged as the system argument of PrintBarcode.
        /// </summary>
        public const UInt32 BARCODE_UPCA            = 0x41;
        public const UInt32 BARCODE_JAN13           = 0x43;
        public const UInt32 BARCODE_JAN8            = 0x44;
        public const UInt32 BARCODE_CODE39          = 0x45;
        public const UInt32 BARCODE_ITF             = 0x46;
        public const UInt32 BARCODE_CODABAR         = 0x47;
        public const UInt32 BARCODE_CODE93          = 0x48;
        public const UInt32 BARCODE_CODE128         = 0x49;

        public const UInt32 BARCODE_WIDTH_THIN      = 0x02;   //Thinner than Normal
        public const UInt32 BARCODE_WIDTH_NORMAL    = 0x03;   //Normal Width
        public const UInt32 BARCODE_WIDTH_THICK     = 0x04;   //Thicker than Normal
        public const UInt32 BARCODE_WIDTH_MORETHICK = 0x05;   //More Thicker than Normal
        public const UInt32 BARCODE_WIDTH_MOSTTHICK = 0x06;   //Most Thicker than Normal

        /// <summary>
        /// Barcode alignment uses the same bit values as OPTION_CENTERALIGN (0x02) and
        /// OPTION_RIGHTALIGN (0x04), with left as 0.
        /// </summary>
        public const UInt32 BARCODE_ALIGN_LEFT      = 0x00;   //Barcode Align Left
        public const UInt32 BARCODE_ALIGN_CENTER    = 0x02;   //Barcode Align Center
        public const UInt32 BARCODE_ALIGN_RIGHT     = 0x04;   //Barcode Align Right

        /// <summary>
        /// BITMAP_DOUBLE is BITMAP_DOUBLE_HEIGHT | BITMAP_DOUBLE_WIDTH, that is 0x01 | 0x02.
        /// </summary>
        public const UInt32 BITMAP_NORMAL           = 0x00;   //Normal Bitmap
        public const UInt32 BITMAP_DOUBLE_HEIGHT    = 0x01;   //Double Height Bitmap
        public const UInt32 BITMAP_DOUBLE_WIDTH     = 0x02;   //Double Width Bitmap
        public const UInt32 BITMAP_DOUBLE           = 0x03;   //Double Width & Height Bitmap

        public const UInt32 FONTTYPE_42             = 0x00;
        public const UInt32 FONTTYPE_40             = 0x01;
        public const UInt32 FONTTYPE_32             = 0x02;

        public const UInt32 FONTSET_ASCII           = 0x00;   //Font Asscii Character Set
        public const UInt32 FONTSET_HANGUL          = 0x01;   //Font Hangul Character Set
        public const UInt32 FONTSET_SYMBOL          = 0x02;   //Font Symbol Character Set

        public const UInt32 SUCCESS = 0x00;

        /// <summary>
        /// 201 is produced by this class for a closed printer in FeedUntilMark and
        /// WaitUntilPrintEnd; 87 is the native code WaitUntilPrintEnd maps to
        /// ERROR_INVALID_PARAMETER.
        /// </summary>
        public const UInt32 ERROR_NOT_OPENED          = 201;
        public const UInt32 ERROR_INVALID_PARAMETER   = 87;

        public const UInt32 ERROR_NONE = 0;
        public const UInt32 ERROR_NOPAPER = 1;
        public const UInt32 ERROR_NOBLACKMARK = 2;
        public const UInt32 ERROR_OVERHEAT = 3;
        public const UInt32 ERROR_UNKNOWN = 4;
        #endregion

        #region BBPrinter API Func
        [DllImport("bbappapi.dll", EntryPoint="BBPrinterOpen")]
        private static extern UInt32 _BBPrinterOpen(UInt32 reserved);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterSetDensity")]
        private static extern UInt32 _BBPrinterSetDensity(UInt32 printerHandle, UInt32 printerDensity);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterGetDensity")]
        private static extern UInt32 _BBPrinterGetDensity(UInt32 printerHandle, ref UInt32 printerDensity);

        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterSetLineSpacing")]
        private static extern UInt32 _BBPrinterSetLineSpacing(UInt32 printerHandle, UInt32 printerLineSpacing);

        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterGetLineSpacing")]
        private static extern UInt32 _BBPrinterGetLineSpacing(UInt32 printerHandle, ref UInt32 printerLineSpacing);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterInit")]
        private static extern Int32 _BBPrinterInit(UInt32 printerHandle);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterPrint")]
        private static extern Int32 _BBPrinterPrint(UInt32 printerHandle, String printText, UInt32 printerOption);

        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterPrintBarcode")]
        private static extern Int32 _BBPrinterPrintBarcode(UInt32 printerHandle, String printBarcode, UInt32 height, UInt32 width, UInt32 barcodeSystem, UInt32 align);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterPrintBitmap")]
        private static extern Int32 _BBPrinterPrintBitmap(UInt32 printerHandle, String printBmpFile, UInt32 printerOption);
        
        [DllImport("bbappapi.dll", EntryPoint="BBPrinterWaitUntilPrintEnd")]
        private static extern Int32 _BBPrinterWaitUntilPrintEnd(UInt32 printerHandle);
        
        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterFeedUntilMark")]
        private static extern Int32 _BBPrinterFeedUntilMark(UInt32 printerHandle);

        [DllImport("bbappapi.dll", EntryPoint="BBPrinterClose")]
        private static extern UInt32 _BBPrinterClose(UInt32 printerHandle);

        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterRegisterFontType")]
        private static extern UInt32 _BBPrinterRegisterFontType(UInt32 printerHandle, UInt32 fontSubCode);

        [DllImport("bbappapi.dll", EntryPoint = "BBPrinterRegisterFontFromSet")]
        private static extern UInt32 _BBPrinterRegisterFontFromSet(UInt32 printerHandle, UInt32 codeOfSet, UInt32 fontSubCode);
        #endregion

        #region methods
        public Printer()
        {
            InitThis(); 
        }

        /// <summary>
        /// Runs on the finalizer thread and discards the result of Close.
        /// </summary>
        ~Printer()
        {
            Close();
        }
        #endregion

        #region members
        /// <summary>
        /// Printer handle; 0 means closed, set by Open and cleared only by a successful Close.
        /// </summary>
        uint m_nPrinterHandle;
        #endregion

        #region private functions
        void InitThis()
        {
            m_nPrinterHandle = 0;
        }
        #endregion

        #region public functions
        /// <summary>
        /// Maps any nonzero native result to false.
        /// </summary>
        public bool Init()
        {
            if (_BBPrinterInit(m_nPrinterHandle) != SUCCESS)
                return false;
            return true;
        }

        /// <summary>
        /// Already open counts as success; the reserved argument is ignored and the native open
        /// always receives 0.
        /// </summary>
        public bool Open(int reserved)
        {
            if (IsOpened())
                return true;

            m_nPrinterHandle = _BBPrinterOpen(0);

            if (IsOpened() == false)
                return false;
            return true;
        }

        public bool IsOpened()
        {
            if (m_nPrinterHandle == 0)
                return false;
            return true;
        }

        /// <summary>
        /// On a closed printer this returns false before the native call, leaving density as the
        /// caller passed it.
        /// </summary>
        public bool GetDensity(ref uint density)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterGetDensity(m_nPrinterHandle, ref density) != SUCCESS)
                return false;
            return true;
        }

        public bool GetLineSpacing(ref uint lineSpacing)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterGetLineSpacing(m_nPrinterHandle, ref lineSpacing) != SUCCESS)
                return false;
            return true;
        }

        /// <summary>
        /// The value is forwarded as given, so any range rule such as DENSITY_MIN to DENSITY_MAX is
        /// applied by the native call, whose nonzero result becomes false.
        /// </summary>
        public bool SetDensity(uint density)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterSetDensity(m_nPrinterHandle, density) != SUCCESS)
                return false;
            
            return true;
        }

        /// <summary>
        /// Forwarded as given, like SetDensity; LINESPACING_MAX is not checked here.
        /// </summary>
        public bool SetLineSpacing(uint lineSpacing)
        {
            if (IsOpened() == false)
                return false;
 
            if (_BBPrinterSetLineSpacing(m_nPrinterHandle, lineSpacing) != SUCCESS)
                return false;
            
            return true;
        }

        public bool RegisterFontType(uint fontSubCode)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterRegisterFontType(m_nPrinterHandle, fontSubCode) != SUCCESS)
                return false;

            return true;

        }

        public bool RegisterFontFromSet(uint codeOfSet, uint fontSubCode)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterRegisterFontFromSet(m_nPrinterHandle, codeOfSet, fontSubCode) != SUCCESS)
                return false;

            return true;
        }

        /// <summary>
        /// text and option go to the native print as given, with option built from the OPTION_
        /// flags.
        /// </summary>
        public bool PrintText(String text, uint option)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterPrint(m_nPrinterHandle, text, option) != 0)
                return false;

            return true;
        }

        /// <summary>
        /// system takes a BARCODE_ symbology code, width a BARCODE_WIDTH_ value and align a
        /// BARCODE_ALIGN_ value, all forwarded unchanged.
        /// </summary>
        public bool PrintBarcode(String barcode, uint height, uint width, uint system, uint align)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterPrintBarcode(m_nPrinterHandle, barcode, height, width, system, align) != 0)
                return false;

            return true;
        }

        /// <summary>
        /// fileName is passed as a string to the native bitmap print together with the option
        /// value.
        /// </summary>
        public bool PrintBitmap(String fileName, uint option)
        {
            if (IsOpened() == false)
                return false;

            if (_BBPrinterPrintBitmap(m_nPrinterHandle, fileName, option) != 0)
                return false;

            return true;
        }

        /// <summary>
        /// Returns ERROR_NOT_OPENED when there is no handle, otherwise the driver's result cast to
        /// uint, which is 0 only when the feed succeeded.
        /// </summary>
        public uint FeedUntilMark() 
        {
            if (IsOpened() == false)
                return ERROR_NOT_OPENED;

            int errCode = _BBPrinterFeedUntilMark(m_nPrinterHandle);
            
            // A negative native code wraps on this cast, for example -1 becomes 4294967295.
            return (uint)errCode;
            
        }

        public uint WaitUntilPrintEnd()
        {
            if (IsOpened() == false)
                return ERROR_NOT_OPENED;

            int errCode = _BBPrinterWaitUntilPrintEnd(m_nPrinterHandle);

            // 0 maps to SUCCESS and 87 to ERROR_INVALID_PARAMETER; any other code falls through to
            // the cast below, so the result always equals the native code reinterpreted as uint.
            switch (errCode)
            {
                case 0:               //SUCCESS
                    return SUCCESS;

                case 87:
                    return ERROR_INVALID_PARAMETER;
            }

            return (uint)errCode;
        }

        /// <summary>
        /// A closed printer reports success; a failed native close keeps the handle so Close can be
        /// retried.
        /// </summary>
        public bool Close()
        {
            if (IsOpened() == false)
                return true;

            if (_BBPrinterClose(m_nPrinterHandle)!=SUCCESS)
                return false;

            m_nPrinterHandle = 0;
            return true;       
        }
        #endregion
    }
}
