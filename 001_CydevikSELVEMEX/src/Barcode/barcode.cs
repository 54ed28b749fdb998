using System;
using System.Runtime.InteropServices;

namespace Cydevik.SELVEMEX.Barcode
{
	//barcode	
	/// <summary>
	/// Barcode ½º³¶À» Ã³¸®ÇÏ´Â Å¬·¡½ºÀÔ´Ï´Ù.
	/// </summary>
	public class Barcode
	{
		/// <summary>
		/// Beep patterns for the duration argument of SetBeep.
		/// </summary>
		public const uint DUR_SHORT = 0;
		public const uint DUR_LONG = 1;
		public const uint DUR_FASTWARBLE = 2;
		public const uint DUR_SLOWWARBLE = 3;
		public const uint DUR_MIX1 = 4;
		public const uint DUR_MIX2 = 5;	
		public const uint DUR_MIX3 = 6;	
		public const uint DUR_MIX4 = 7;	

		/// <summary>
		/// Symbology parameter codes; the trailing ranges list the sub parameter codes valid for
		/// use with GetParameterEx and SetParameterEx.
		/// </summary>
		public const byte UPC_A				= 0x11;	 // (sub parameter code 0x01~0x0F)
		public const byte UPC_E				= 0x12;	 // (sub parameter code 0x01~0x0F)
		public const byte UPC_E1			= 0x13;	 // (sub parameter code 0x01~0x07)
		public const byte EAN8				= 0x14;	 // (sub parameter code 0x01~0x03)
		public const byte EAN13				= 0x15;	 // (sub parameter code 0x01~0x03)
		public const byte SUPPLEMENTCODE	= 0x16;	 // (sub parameter code 0x01~0x06)
		public const byte UCC_COUPON_EXTENDED= 0x17;// (sub parameter code 0x01~0x02)
		public const byte CODE39			= 0x18;	 // (sub parameter code 0x01~0x14)
		public const byte CODE93			= 0x19;	 // (sub parameter code 0x01~0x04)
		public const byte CODE128			= 0x1A;	 // (sub parameter code 0x01~0x02)
		public const byte INTERLEAVED2OF5	= 0x1B;	 // (sub parameter code 0x01~0x07)
		public const byte CODABAR			= 0x1C;	 // (sub parameter code 0x01~0x06)
		public const byte KOREAN_POST		= 0x1D;	 // (sub parameter code 0x01~0x02)
		public const byte PDF417			= 0x22;	 // (sub parameter code 0x01~0x24)

		/// <summary>
		/// ÀÚ¼¼ÇÑ Ã³¸® °á°ú¸¦ ÃßÃâÇÒ ¼ö ÀÖ½À´Ï´Ù.
		/// </summary>
		public const uint SC_SUCCESS				= 0;	// Æ¯º°ÇÑ ÀÌ»óÀÌ ¾ø´Ù¸é ¹ÝÈ¯ÇÕ´Ï´Ù.
		/// <summary>
		/// Result codes; only SetVirtualWedge returns them, and all other members return bool.
		/// </summary>
		public const uint SC_ERR_NORMAL				= 1;	// ÀÏ¹ÝÀûÀÎ ¿À·ù
		public const uint SC_ERR_SERIALPORT			= 2;	// ½Ã¸®¾ó Æ÷Æ® ±â±â °æ·Î ¿À·ù
		public const uint SC_ERR_POWERMODE			= 3;	// ÆÄ¿ö ¸ðµå ¼³Á¤ ¿À·ù
		public const uint SC_ERR_SCANENABLE			= 4;	// ½ºÄ³ ºÒ°¡´É ¿À·ù
		public const uint SC_ERR_SCANDISABLE		= 5;	// ½ºÄ³ °¡´É ¿À·ù
		public const uint SC_ERR_STARTDECODE		= 6;	// µðÄÚµå ºÒ°¡´É ¿À·ù
		public const uint SC_ERR_STOPDECODE			= 7;	// µðÄÚµå Áß´Ü ±â´É ¿À·ù
		public const uint SC_ERR_PARAMREQUEST		= 8;	// ÆÄ¶ó¹ÌÅÍ ¿äÃ» ¿À·ù
		public const uint SC_ERR_PARAMSEND			= 9;	// ÆÄ¶ó¹ÌÅÍ ¼³Á¤ ¿À·ù
		public const uint SC_ERR_PARAMDEFAULTS		= 10;	// ÆÄ¶ó¹ÌÅÍ DEFAULT ¼³Á¤ ¿À·ù
		public const uint SC_ERR_LED				= 11;	// LED ¼³Á¤ ¿À·ù
		public const uint SC_ERR_BEEP				= 12;	// ºñÇÁ¼Ò¸® ¼³Á¤ ¿À·ù
		public const uint SC_ERR_SENDPACKET			= 13;	// ÆÐÅ¶ º¸³»±â ¿À·ù
		public const uint SC_ERR_AIM				= 14;	// AIM »óÅÂ°ªº¯°æ ¿À·ù
		public const uint SC_ERR_NOBUFFER			= 15;	// ÀÐ¾îµéÀÎ µ¥ÀÌÅ¸°¡ ¾øÀ½
		public const uint SC_ERR_SCANCLOSE			= 16;	// ½ºÄ³ ¹ÙÄÚµå Object °ªÀÌ ºÎÁ¤È® ¿À·ù
		public const uint SC_ERR_TOOBIGSIZE			= 17;	// Parameter ¹öÆÛ Size°¡ Ã¢Á¦°øÇÏ´Â ¹öÆÛº¸´Ù Å« ¿À·ù
		public const uint SC_ERR_NOPARAMVALUE		= 18;	// Parameter Code°¡ º¹¼ö ÀÏ¶§ ¿äÃ»ÇÑ Parametercode°¡ ¾øÀ¸¸é ¹ß»ý
		public const uint SC_ERR_NOHANDLEGRABBER	= 19;	// ¹ÙÄÚµå ÇÚµé Grabber È®º¸¸¦ ÇÏÁö ¾Ê¾Ò´Â°¡? (GrabHandle)

		private int m_nBarcodeHandle;
		private bool m_bThreadIsRunning;
		private bool m_bHandleIsUsing;
		private BarcodeThread m_threadHandler;

		/// <summary>
		/// Open()¿Í ClientHandle grabber¸¦ ÅëÇØ ¸®µù µ¥ÀÌÅ¸¸¦ ±¸ÇÒ ¼ö ÀÖµçÁö,
		/// SetCallbackFunc¸¦ ÅëÇØ ÄÝ¹éÀ¸·Î ¸®µù µ¥ÀÌÅ¸¸¦ ±¸ÇÒ ¼ö ÀÖµçÁö ±â´ÉÀ» ¼±ÅÃÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeOpen")] private static extern int	_BBBarcodeOpen(bool enableTrigger);

		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeClose")] private static extern int	_BBBarcodeClose(int barcodeHandle);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeGetDecodeData")] private static extern int	_BBBarcodeGetDecodeData(int barcodeHandle, System.Text.StringBuilder buffer, int bufSize, ref int readSize);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeGetDecodeDataNType")] private static extern int	_BBBarcodeGetDecodeDataNType(int barcodeHandle, System.Text.StringBuilder buffer, ref byte type, int bufSize, ref int readSize);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeGetParameter")] private static extern int	_BBBarcodeGetParameter(int barcodeHandle, byte paramCode, [In, Out] ref byte paramValue);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetParameter")] private static extern int	_BBBarcodeSetParameter(int barcodeHandle, byte paramCode, byte paramValue, bool permanent);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeGetParameterEx")] private static extern int	_BBBarcodeGetParameterEx(int barcodeHandle, byte paramCode, byte extraParamCode, [In, Out] ref byte paramValue);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetParameterEx")] private static extern int	_BBBarcodeSetParameterEx(int barcodeHandle, byte paramCode, byte extraParamCode, byte paramValue, bool permanent);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetClientHandle")] private static extern int	_BBBarcodeSetClientHandle(int barcodeHandle, IntPtr handle);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeReleaseClientHandle")] private static extern int	_BBBarcodeReleaseClientHandle(int barcodeHandle);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetDefault")] private static extern int	_BBBarcodeSetDefault(int barcodeHandle);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetBeep")] private static extern int	_BBBarcodeSetBeep(int barcodeHandle, int duration, bool high, int numOfBeep);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetLED")] private static extern int	_BBBarcodeSetLED(int barcodeHandle, bool on);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeScanEnable")] private static extern int	_BBBarcodeScanEnable(int barcodeHandle, bool enable);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetPowerMode")] private static extern int	_BBBarcodeSetPowerMode(int barcodeHandle, bool mode);
		/// <summary>
		/// These static imports take no scanner handle and can be called whether or not an instance
		/// is open.
		/// </summary>
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetPreamble")] public static extern int	SetPreamble(string preamble);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetPostamble")] public static extern int	SetPostamble(string postamble);	
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetPrefix")] public static extern int	SetPrefix(string prefix);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetSuffix")] public static extern int	SetSuffix(string suffix);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetOutputMode")] public static extern int	SetOutputMode(bool useClipBoard);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetVolume")] public static extern int	SetVolume(int volume);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeSetVirtualWedge")] public static extern int	_SetVirtualWedge(int barcodeHandle, bool useVirtualWedge);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeImagerLeaveLightsOn")] private static extern int	_BBBarcodeImagerLeaveLightsOn(int barcodeHandle, bool useVirtualWedge);
		[DllImport("bbappapi.dll", EntryPoint = "BBBarcodeXmlFileSave")] private static extern bool	_BBBarcodeXmlFileSave(int barcodeHandle);
		
		public Barcode()
		{
			InitThis();
		}

		/// <summary>
		/// ¸®¼Ò½º¸¦ clean-up ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		~Barcode()
		{
			// Runs on the finalizer thread, which may show a message box from Close; calling Close
			// explicitly keeps teardown on the UI thread.
			Close();
		}

		private void InitThis()
		{
			// A zeroed handle makes IsOpened false, so every member refuses to act until Open
			// succeeds.
			m_nBarcodeHandle = 0;
			m_bThreadIsRunning = false;
			m_bHandleIsUsing = false;
		}
		
		/// <summary>
		/// ¹ÙÄÚµå¸¦ ¿­±â À§ÇÑ ÇÔ¼öÀÔ´Ï´Ù.
		/// Open() ¸¦ ¿¬ÀÌ¾î È£ÃâÇÏ¿©¾ß ÇÕ´Ï´Ù.
		/// Open() ÇÔ¼ö°¡ ¼º°øÀ̾ú°í, ClientHandle µ¥ÀÌÅÍ ¼öÁýÀ» ÇÒ°æ¿ì SetClientHandle() ¸¦, Callback µ¥ÀÌÅÍ ¼öÁýÀ» ÇÒ°æ¿ì SetCallbackFunc() ¸¦ È£ÃâÇÏ¿©¾ß ±âº» Barcode °³Ã¼ °¡ ¼º°øÀûÀ¸·Î ¼³Á¤µË´Ï´Ù.
		/// ClientHandle ¹æ½ÄÀº Grabber °³³äÀ¸·Î ¹ÙÄÚµå µ¥ÀÌÅ¸°¡ ÁÖÈ¯°æ ¹æ½ÄÀ¸·Î °¡·Î/¼¼·Î Å°º¸µå ÀÔ·ÂÀ¸·Î ÀüÇØÁö´Â ½Ä,
		/// Action(read)¹æ½Ä °ú °°ÀÌ ½Åµé·¯½áÀÏÇÏ°Ô µ¥ÀÌÅ¸ Áý·Â ¹æ½Ä ¿Í,
		/// Callback¹æ½ÄÀº ·¹Áö½ºÅÍ¸¦ µ¿Àû¿¡ ÇÒ´ç¹Þ´Â Delegate °³³äÀ¸·Î ¿ÜºÎ¿¡¼­ ÇÔ¼ö¸¦ ÇÒ´ç¹Þ½æ ¸°ÄÝ ¹æ½ÄÀ¸·Î µ¥ÀÌÅ¸ Áý·ÂÇÏ´Â ¹æ½ÄÀ» ¸»ÇÕ´Ï´Ù.
		/// </summary>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool Open(bool enableTrigger)
		{
			// A second Open on an open object fails instead of leaking the first handle; Close
			// must come first.
			if (IsOpened())
			    return false;

			// A returned handle of 0 means the open failed; every other member treats 0 as closed.
			m_nBarcodeHandle = _BBBarcodeOpen(enableTrigger);
			if (!IsOpened())
				return false;
			
			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµå ¸®´õ°¡ OFF µÇÁö ¾Ê°í ¹» ½ºÄ³Çؼ­ ÀÌ¹ÌÁö¸¦ ½ºÄ³Çß¿¡µµ ºû³ª´Â »óÅÂ¸¦ À¯ÁöÇÏ°í ¿¬°áÀ» ²÷À»¶§±îÁö º» ½ºÄ³»óÅÂ·Î ÀְԵÇ¸ç,
		/// ¾îÇø¸®°ÔÀÌ¼Ç¿¡¼­´Â ºÒÇÊ¿äÇÑ Àü·Â¼Ò¸ðÀÌ ÀÖ{°¡Á®¿Ã¼ö ÀÖÀ¸´ÏÀý´ë»ç¿ë±ÝÁö)
		///
		/// ¸ÖƼ IMAGER(2D) °¡ ÀåÂøµÈ °æ¿ì »ç¿ë°¡´ÉÇÔ
		///
		/// ½ºÄ³ÀÌ¹ÌÁöÈÄ Imager_Leave_Lights_ON Áý¼º ÁÙ-ONÇÔ¼ö·ÎÀ¯È¿½ÃÀ¯ÁöÇÏ¸é´ËºûG910¹®¸»µÚ´Ù½ÃLIGHTOFF
		/// </summary>
		public bool ImagerLeaveLightsOn(bool useVirtualWedge)
		{
			
			if (!IsOpened())
				return false;

			// Keeping the lights on draws extra power until they are switched off again.
			if (_BBBarcodeImagerLeaveLightsOn(m_nBarcodeHandle, useVirtualWedge) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// barcode ÇÚµéÀÌ ¿­·Á ÀÖ´ÂÁö¸¦ È®ÀÎÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <returns>true °¡ ¹ÝÈ¯µÇ¸é out-scope</returns>
		public bool IsOpened()
		{
			// Zero is the only closed value; Close and InitThis reset the handle to it.
			return (0 != m_nBarcodeHandle);
		}

		/// <summary>
		/// ¹ÙÄÚµå parameter °ªÀ» ÀÐ¾î¿À´Âµ¥ »ç¿ëµÇ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="paramCode">parameter code</param>
		/// <param name="paramValue">ÀÐ¾î¿ÃparameterÀÇ°ª</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool GetParameter(byte paramCode, [In, Out] ref byte paramValue)
		{
			if (!IsOpened())
				return false;

			// paramValue is passed by reference so the native call can fill it; it is left
			// unchanged when the call fails before writing.
			if (_BBBarcodeGetParameter(m_nBarcodeHandle, paramCode, ref paramValue) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµå parameterÀÇ °ªÀ» ÀÐ¾î¿À´Âµ¥ ´õ¿í »ó¼¼ÇÑ ¼³Á¤À» ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="paramCode">parameter code</param>
		/// <param name="extraParamCode">¼¼ºÎ Parameter code(Sub parameter code)°¡ ¾ø´ÂÈçÇÑ parameter code ÀÌ¸é 0xFF</param>
		/// <param name="paramValue">ÀÐ¾î¿ÃparameterÀÇ°ª</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool GetParameterEx(byte paramCode, byte extraParamCode, [In, Out] ref byte paramValue)
		{
			if (!IsOpened())
				return false;

			// Pass 0xFF as extraParamCode for codes that have no sub parameter.
			if (_BBBarcodeGetParameterEx(m_nBarcodeHandle, paramCode, extraParamCode, ref paramValue) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ parameter °ªÀ» ¼³Á¤ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="paramCode">parameter code</param>
		/// <param name="paramValue">¼³Á¤ÇÏ·Á´Â parameter °ª</param>
		/// <param name="permanent">EEPROMº¯°æ¿©ºÎ, (true : Permanently, false : Non-Permanently)</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetParameter(byte paramCode, byte paramValue, bool permanent)
		{
			if (!IsOpened())
				return false;

			// When permanent is true the value is written to EEPROM and stays after power off;
			// when false it applies to this session only.
			if (_BBBarcodeSetParameter(m_nBarcodeHandle, paramCode, paramValue, permanent) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ parameter °ªÀ» ´õ¿í »ó¼¼ÇÏ°Ô ¼³Á¤ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="paramCode">parameter code</param>
		/// <param name="extraParamCode">¼¼ºÎ Parameter code(Sub parameter code)°¡ ¾ø´ÂÈçÇÑ parameter code ÀÌ¸é 0xFF</param>
		/// <param name="paramValue">¼³Á¤ÇÏ·Á´Â parameter °ª</param>
		/// <param name="permanent">EEPROMº¯°æ¿©ºÎ, (true : Permanently, false : Non-Permanently)</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetParameterEx(byte paramCode, byte extraParamCode, byte paramValue, bool permanent)
		{
			if (!IsOpened())
				return false;

			// Sub parameter ranges depend on the main code, e.g. EAN8 takes 0x01 to 0x03 and
			// PDF417 takes 0x01 to 0x24.
			if (_BBBarcodeSetParameterEx(m_nBarcodeHandle, paramCode, extraParamCode, paramValue, permanent) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµå ¼³Á¤°ú °ü·ÃÇÑ ¸ðµçÁ¤º¸¸¦ DEFAULT ÇÏ´Â °ªÀ¸·Î ¼³Á¤ÇÕ´Ï´Ù.
		/// </summary>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetDefault()
		{
			if (!IsOpened())
				return false;

			if (_BBBarcodeSetDefault(m_nBarcodeHandle) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµå ½ºÄµ±â´ÉÀ» ÀÏÅ¹½Ã°£ enable ½ÃÅ°µµ·Ï ¼³Á¤ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="enable">½ºÄµ±â´É enable ¿©ºÎ, (true : enable, false : disable)</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool ScanEnable(bool enable)
		{
			if (!IsOpened())
				return false;

			if (_BBBarcodeScanEnable(m_nBarcodeHandle, enable) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ LEDÀ» ÄÑ°Å³ª ²ô´Â ±â´ÉÀ» °¡ÁöÀÇ ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="on">LED ¿¬µ¿¿©ºÎ, (true : LED ON, false : LED OFF)</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetLED(bool on)
		{
			if (!IsOpened())
				return false;

			if (_BBBarcodeSetLED(m_nBarcodeHandle, on) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµå ¸®´õ¿¡¼­ ½ÇÇà½Ã BEEP À½À» ÄÑ°Å³ª ²ô´Â ±â´É
		/// </summary>
		/// <param name="duration">
		/// ºü¸¥ ½ºÄ³(°­) : 0ms
		/// ´À¸° ½ºÄµ(¾à) : 30ms
		/// ºü¸¥ ºí·Î´× : 20ms
		/// ´À¸° ºí·Î´× : 65ms
		/// 3¹øÀÇ ºí·Î´× : 4bar ½ÇÆÐ : 20ms
		/// 2¹øÀÇ ºí·Î´× : 3bar ½ÇÆÐ : 65ms
		/// </param>
		/// <param name="high">true : High, false : Low</param>
		/// <param name="numOfBeep">1 ~ 9</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetBeep(int duration, bool high, int numOfBeep)
		{
			if (!IsOpened())
				return false;

			// duration takes one of the DUR_ values from 0 to 7; numOfBeep is documented as 1 to
			// 9.
			if (_BBBarcodeSetBeep(m_nBarcodeHandle, duration, high, numOfBeep) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// CallBackÀ» ¼³Á¤ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="f">callback function</param>
		/// <param name="args">callback function ¿¡ ³Ñ¾î°¥ ÀÎÀÚ</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetCallbackFunc(BarcodeCallbackFunc f, int args)
		{
			if (!IsOpened())
				return false;

			// A running callback thread is kept as is; a second call returns true without
			// replacing f or args, so Close must run before a new callback can take effect.
			if (m_bThreadIsRunning)
				return true;

			if (m_bHandleIsUsing && !ReleaseClientHandle())
				return false;

			m_threadHandler = new BarcodeThread(m_nBarcodeHandle, f, args);
			System.Threading.Thread t;
			t = new System.Threading.Thread(new System.Threading.ThreadStart(m_threadHandler.ThreadProc));
			
			// The flag is set before the thread starts, so Close or SetClientHandle called right
			// after still sees the thread and stops it.
			m_bThreadIsRunning = true;
			t.Start();
			return true;
		}

		/// <summary>
		/// client ÇÚµé ÀúÀå¼Ó¼ºÀ» ¸®´õÀÇ ±â°ª°ú ¸Å¹ø °°°Ô À¯ÁöÇÏ°Ô ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// ¸®µùµ¥ÀÌÅ¸¸¦ ºÒ·¯¿Ã ¶§, Post¸Þ¼¼Áö¸¦ ¸Ó½Å¿¡ ³Ñ°Ü¹Þ¾Æ ±× ¾È¿¡¼­ ¸Þ¼¼Áö¸¦ ¹ÞÀ» ÇÚµéÀ» ÁöÁ¤ÇÏ´Â ÇÔ¼öÀÌ´Ù.
		/// Post ¸Þ¼¼Áö°¡ ¸Ó½Å¿¡ ³Ñ¾î¿Ã¶§ ¸Å´ÏÇ²ÀÏ °ø°£À» Àâ¾Æ¼­ Post ¸Þ¼¼Áö¸¦ ³ÑÁö ¾Ê´Â´Ù¸é ¸Þ¼¼Áö´Â ¾Æ¿¹ ¾øÀ» °ÍÀÌ´Ù.
		/// </summary>
		/// <param name="clientHandle">¼³Á¤ÇÒ clientHandle ÇÚµé</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool SetClientHandle(IntPtr clientHandle)
		{
			if (!IsOpened())
				return false;

			// Returns true without passing the new handle on if one is already set; call
			// ReleaseClientHandle first to point delivery at a different window.
			if (m_bHandleIsUsing)
				return true;

			// Switching to window delivery stops the callback thread first; the flag is cleared
			// even if the native client-handle call then fails.
			if (m_bThreadIsRunning)
				StopThread();

			if (_BBBarcodeSetClientHandle(m_nBarcodeHandle, clientHandle) != 0)
				return false;

			m_bHandleIsUsing = true;
			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ ÀÐ¾î¿Â µ¥ÀÌÅ¸¸¦ str ³ó·Î ÀÐ¾î¿À´Âµ¥ »ç¿ëµÇ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="buf">Á¦¾î¹®ÀÚ¸¦ »©°í ³²´Â barcode decoding data</param>
		/// <param name="bufSize">¹öÆÛ Å©±â</param>
		/// <param name="readSize">¹öÆÛ¿¡ Àû¿ëÇÑ Å©±â</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool GetDecodeData(System.Text.StringBuilder buf, int bufSize, ref int readSize)
		{
			if (!IsOpened())
				return false;

			// bufSize should not exceed buf's capacity, since the native side writes up to bufSize
			// into it; readSize comes back with the length actually filled.
			if (_BBBarcodeGetDecodeData(m_nBarcodeHandle, buf, bufSize, ref readSize) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ ÀÐ¾î¿Â µ¥ÀÌÅ¸¸¦ str type ³ó·Î ÀÐ¾î¿À´Âµ¥ »ç¿ëµÇ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// </summary>
		/// <param name="buf">Á¦¾î¹®ÀÚ¸¦ »©°í ³²´Â barcode decoding data</param>
		/// <param name="type">¹ÙÄÚµå ÅäÅ« Ÿ¹Ö</param>
		/// <param name="bufSize">¹öÆÛ Å©±â</param>
		/// <param name="readSize">¹öÆÛ¿¡ Àû¿ëÇÑ Å©±â</param>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool GetDecodeDataNType(System.Text.StringBuilder buf, ref byte type, int bufSize, ref int readSize)
		{
			if (!IsOpened())
				return false;

			// Same as GetDecodeData, and type also receives a byte that identifies the decoded
			// symbology.
			if (_BBBarcodeGetDecodeDataNType(m_nBarcodeHandle, buf, ref type, bufSize, ref readSize) != 0)
				return false;

			return true;
		}

		/// <summary>
		/// client ÇÚµéÀ» release ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù. ÇÔ¼öÀÌ ¼º°øÀûÀ¸·Î ¼öÇàµÇ¸é ¸Þ¸ð¸® ÇÚµé¿¡ ´ëÇÑ ¼ÒÀ¯±ÇÀÌ OS·Î ¹ÝÈ¯µÇ°í,
		/// ÇÚµé°ªÀº NULLÀÌ µÈ´Ù.
		/// </summary>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool ReleaseClientHandle()
		{
			if (!IsOpened())
				return false;

			if (!m_bHandleIsUsing)
				return true;
			
			if (_BBBarcodeReleaseClientHandle(m_nBarcodeHandle) != 0) 
				return false;
			
			m_bHandleIsUsing = false;
			return true;
		}

		/// <summary>
		/// ¹ÙÄÚµåÀÇ ÇÚµéÀ» ´Ý°í object¸¦ ¸®¼Ò½º¿¡¼­ Á¦°Å Çϵµ·Ï ÇÏ´Â ÇÔ¼öÀÔ´Ï´Ù.
		/// Á¤»óÀûÀÎ °æ¿ì Close°¡ ÇÊ¿äÀ¯¹«¿¡ »ó°üÀÌ ¾øÀ¸³ª Exception ÀÎ°æ¿ì ÇÚµéÀ» ´ÝÀ¸±â À§ÇØ
		/// Close ¿÷SC_SUCCESSÀ̳ª ¼º°øÀÌ µÇ±æ ¹ÙÄÚµå ¿­±â±æ°æ¿ì ¸Þ½ÃÁö4°¡ ¹ß»ýÇÏ±Ø
		/// </summary>
		/// <returns>true ¼º°ø, false ½ÇÆÐ</returns>
		public bool Close()
		{
			if (!IsOpened())
				return true;

			// Order matters: the callback thread and the client handle are torn down while the
			// scanner handle is still valid, and only then is the scanner closed.
			if (m_bThreadIsRunning)
				StopThread();

			if (m_bHandleIsUsing)
				ReleaseClientHandle();

			try
			{
				// On a nonzero native result the handle stays set and false is returned, so
				// IsOpened remains true and a later Close tries again.
				if (_BBBarcodeClose(m_nBarcodeHandle) != 0)
				{
					System.Windows.Forms.MessageBox.Show("_BBBarcodeClose Error");
					return false;
				}
			}
			catch
			{
				System.Windows.Forms.MessageBox.Show("Critical Error");
			}

			m_nBarcodeHandle = 0;
			return true;
		}

		/// <summary>
		/// callback Thread ¸¦ Publicó¸·Î ³ëÃâ½ÃÅ°Áö¾Ê¾Æ¼ ÇÁ·Î±×·¡¸Ó°¡ ½º·¹µå¸¦ ¸ØÃß°íÀÚÇÒ¶§ »ç¿ëµÇ´Â ÇÔ¼ö
		/// </summary>
		private void StopThread()
		{
			// Kill is called on the thread object with no join here, so the worker may still be
			// finishing while the caller goes on to release or close the handle.
			m_threadHandler.Kill();
			m_bThreadIsRunning = false;
		}

		/// <summary>
		/// ¸®ÅÏ°ªÀÌ true¸é -- ClientHandle grabber mode¿¡¼­¸¸ ½ÇÇàÇؾßÇÔ»ó°üÀÌ¾øÀ½(ÀÌÀ¯¸í½ÃÇÏÁö¾ÊÀ½,ÃþÁø°ÍÀ¸·Î±âº»Open()¹æ½Ä±×·¡¼­enableTriggerparameter ÀÖÀ½)

		/// ½ÇÆÐ°¡ falseÀ̸éLengthºÎÅÍ ³«Àå½ÅµÎ grabber TextÀº Data°¡ ·Î½ºÀÏ¼öÀÖÀ¸´Ï(¸Þ¼¼Áö ¸ðµçÄÚµåµé°ú °°À½grab°¡ Àß¸ø µÈ°æ¿ì) ½ÇÆÐ¹ýºÎÅÍ ½ÇÇàÀ»ÇÒ°Í(²À!!)
		/// </summary>
		public uint SetVirtualWedge(bool useVirtualWedge)
		{
			// Unlike the bool members, this returns an SC_ code: SC_ERR_NOHANDLEGRABBER when not
			// open, SC_ERR_NORMAL for any native failure, SC_SUCCESS otherwise.
			if (!IsOpened())
				return SC_ERR_NOHANDLEGRABBER;
				
			if (_SetVirtualWedge(m_nBarcodeHandle, useVirtualWedge) != 0)
				return SC_ERR_NORMAL;

			return SC_SUCCESS;
		}

		public bool XmlFileSave()
		{
			if (!IsOpened())
				return false;

			// This native call reports success as true, while the other native calls report
			// success as 0.
			if (!_BBBarcodeXmlFileSave(m_nBarcodeHandle))
				return false;
			
			return true;
		}
	}
}
