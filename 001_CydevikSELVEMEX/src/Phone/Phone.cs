/*
 * Wraps native phone functions exported by bbappapi.dll through P/Invoke and keeps one native
 * handle per Phone object in m_nPhoneHandle. Open stores the handle the native side returns. Every
 * other public method except CDMAGetLocalTime first checks that the handle is nonzero and returns
 * false when it is zero; otherwise it forwards its arguments unchanged to the matching native
 * entry and returns that entry's result. Close releases the handle and resets it to zero, and the
 * finalizer calls Close, so Open must come before any other call.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Cydevik.SELVEMEX.Phone
{
    public class Phone
    {
        /// <summary>
        /// Returns the native handle as a uint. The class treats 0 as "not opened", so a failed
        /// open leaves the object with no handle and a later Open tries again.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneOpen")]
        private static extern uint _BBPhoneOpen(uint hWndCallback, 	uint nNotifyEventCode, uint dwAnswerWaitTime, ref uint  pdwResult, 	uint dwReserved);

        /// <summary>
        /// Returns a uint status rather than a bool, and Close reads 0 as a failed close.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneClose")]
        private static extern uint _BBPhoneClose(uint m_nPhoneHandle);

        /// <summary>
        /// With no MarshalAs attribute, the bool return is marshalled from a 4-byte Win32 BOOL, so
        /// any nonzero native result arrives as true. The same holds for every bool-returning
        /// import in this class.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetNotify")]
        private static extern bool _BBPhoneSetNotify(uint m_nPhoneHandle,uint nIndex,uint nVal);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneUILoad")]
        private static extern bool _BBPhoneUILoad(uint m_nPhoneHandle,bool bUiLoad);

        /// <summary>
        /// pnState is passed by reference, so the native side writes straight into the caller's
        /// variable. Every ref uint and ref bool output in this class works the same way.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetModemState")]
        private static extern bool _BBPhoneGetModemState(uint m_nPhoneHandle,ref uint pnState);

        /// <summary>
        /// The native side fills the SYSTEMTIME and the StringBuilder buffers, and what it writes
        /// comes back to the caller's objects.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneReadVoiceSMS")]
        private static extern bool _BBPhoneReadVoiceSMS(uint m_nPhoneHandle,SYSTEMTIME  pstCallTime,StringBuilder lpCallbackNum,uint nSizeNum,StringBuilder lpMsg,uint nSizeMsg,ref uint pnTI);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetRfSts")]
        private static extern bool _BBPhoneGetRfSts(uint m_nPhoneHandle,StringBuilder lpDest,uint nDestSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetPrev")]
        private static extern bool _BBPhoneGetPrev(uint m_nPhoneHandle,ref uint pnPrev);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSendDTMF")]
        private static extern bool _BBPhoneSendDTMF(uint m_nPhoneHandle,string lpNumber);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetDTMFTIME")]
        private static extern bool _BBPhoneSetDTMFTIME(uint m_nPhoneHandle,uint nContinuanceTime,uint nMuteTime);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetTIMT")]
        private static extern bool _BBPhoneSetTIMT(uint m_nPhoneHandle,string  lpTIMT);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetMikeMute")]
        private static extern bool _BBPhoneSetMikeMute(uint m_nPhoneHandle,bool bUse);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetMikeMute")]
        private static extern bool _BBPhoneGetMikeMute(uint m_nPhoneHandle,ref bool pbUse);

		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetRingVolume")]
		private static extern bool _BBPhoneSetRingVolume(uint m_nPhoneHandle,uint nVolume);

		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetRingVolume")]
		private static extern bool _BBPhoneGetRingVolume(uint m_nPhoneHandle,ref uint nVolume);
		
		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetSMSVolume")]
		private static extern bool _BBPhoneGetSMSVolume(uint m_nPhoneHandle,ref uint nVolume);


		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetSMSVolume")]
		private static extern bool _BBPhoneSetSMSVolume(uint m_nPhoneHandle,uint nVolume);
		
		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetVolume")]
		private static extern bool _BBPhoneGetVolume(uint m_nPhoneHandle,ref uint pnVolume);

		[DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetVolume")]
		private static extern bool _BBPhoneSetVolume(uint m_nPhoneHandle,uint nVolume);


        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSendSMS")]
        private static extern bool _BBPhoneSendSMS(uint m_nPhoneHandle,string lpCallNum,string lpCallbackNum,string lpMsg,uint nPriorityLevel);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneReadNewSMS")]
        private static extern bool _BBPhoneReadNewSMS(uint m_nPhoneHandle,SYSTEMTIME pstCallTime,StringBuilder lpCallbackNum,uint nSizeNum,StringBuilder lpMsg,uint nSizeMsg);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneReadOldSMS")]
        private static extern bool _BBPhoneReadOldSMS(uint m_nPhoneHandle,uint nIndex,SYSTEMTIME pstCallTime,StringBuilder lpCallbackNum,uint nSizeNum,StringBuilder lpMsg,uint nSizeMsg);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneCallUp")]
        private static extern bool _BBPhoneCallUp(uint m_nPhoneHandle,string lpCallNum);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhonePickUp")]
        private static extern bool _BBPhonePickUp(uint m_nPhoneHandle);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneHangUp")]
        private static extern bool _BBPhoneHangUp(uint m_nPhoneHandle);


        /// <summary>
        /// Two separate outputs come back from one call: a grade value and a flag, both written
        /// through references.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneIsTraffic")]
        private static extern bool _BBPhoneIsTraffic(uint m_nPhoneHandle,ref uint pnRSSIGrade,ref bool pbIsTraffic);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetSender")]
        private static extern bool _BBPhoneGetSender(uint m_nPhoneHandle,StringBuilder lpDest,uint nDestSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetCallbackNumber")]
        private static extern bool _BBPhoneGetCallbackNumber(uint m_nPhoneHandle,StringBuilder lpDest,uint nDestSize);

        /// <summary>
        /// Both counters are filled by the same native call, so they are read together at one
        /// moment rather than by two separate calls.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetRcvMsgCount")]
        private static extern bool _BBPhoneGetRcvMsgCount(uint m_nPhoneHandle,ref uint RcvCnt,ref uint pnUnreadCnt);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetModemVersion")]
        private static extern bool _BBPhoneGetModemVersion(uint m_nPhoneHandle,StringBuilder lpVersion,uint nDestSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetTime")]
        private static extern bool _BBPhoneGetTime(uint m_nPhoneHandle,SYSTEMTIME pstTime);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneIsRegistered")]
        private static extern bool _BBPhoneIsRegistered(uint m_nPhoneHandle,ref uint pnStsReg);

    
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetStateInfo")]
        private static extern bool _BBPhoneGetStateInfo(uint m_nPhoneHandle,StringBuilder lpDest,uint nDestSize);
     
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetAutoAnswer")]
        private static extern bool _BBPhoneSetAutoAnswer(uint m_nPhoneHandle,bool bOn);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetAutoAnswer")]
        private static extern bool _BBPhoneGetAutoAnswer(uint m_nPhoneHandle,ref bool pbOn);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetVocoderMode")]
        private static extern bool _BBPhoneSetVocoderMode(uint m_nPhoneHandle,uint nVocoderValue);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetVocoderMode")]
        private static extern bool _BBPhoneGetVocoderMode(uint m_nPhoneHandle,ref uint pnVocoderValue);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetRSSI")]
        private static extern bool _BBPhoneGetRSSI(uint m_nPhoneHandle,ref uint piRSSIValue);
        
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSimpleNaming")]
        private static extern bool _BBPhoneSimpleNaming(uint m_nPhoneHandle,string lpPhoneNumber);
        
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneNamingEnter")]
        private static extern bool _BBPhoneNamingEnter(uint m_nPhoneHandle);
        
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneNamingExit")]
        private static extern bool _BBPhoneNamingExit(uint m_nPhoneHandle);
        
        /// <summary>
        /// This is the only text output declared as char[]. [Out] makes the marshaller copy the array
        /// back to the caller, so the number written by the native side can be read from
        /// lpPhoneNumber after the call.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetPhoneNumber")]
        private static extern bool _BBPhoneGetPhoneNumber(uint m_nPhoneHandle, [Out] char[] lpPhoneNumber, uint nDestSize);


        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetIMSI")]
        private static extern bool _BBPhoneSetIMSI(uint m_nPhoneHandle,string lpMDN,string lpMSIN,string lpMCC,string lpMNC);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetIMSI")]
        private static extern bool _BBPhoneGetIMSI(uint m_nPhoneHandle, string lpMDN,uint nMDNSize,string lpMSIN,uint nMSINSize,string lpMCC,uint nMCCSize,string lpMNC,uint nMNCSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetMDN")]
        private static extern bool _BBPhoneSetMDN(uint m_nPhoneHandle,string lpMDN,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetMDN")]
        private static extern bool _BBPhoneGetMDN(uint m_nPhoneHandle,string lpMDN,uint nSizeOfMDN,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetMSIN")]
        private static extern bool _BBPhoneSetMSIN(uint m_nPhoneHandle,string lpMSIN,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetMSIN")]
        private static extern bool _BBPhoneGetMSIN(uint m_nPhoneHandle,string lpMSIN,uint nSizeOfMSIN,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetMCC")]
        private static extern bool _BBPhoneSetMCC(uint m_nPhoneHandle,string lpMCC,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetMCC")]
        private static extern bool _BBPhoneGetMCC(uint m_nPhoneHandle,string lpMCC,uint nSizeOfMCC,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetMNC")]
        private static extern bool _BBPhoneSetMNC(uint m_nPhoneHandle,string lpMNC,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetMNC")]
        private static extern bool _BBPhoneGetMNC(uint m_nPhoneHandle,string lpMNC,uint nSizeOfMNC,uint nNam);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneAnotherCall")]
        private static extern bool _BBPhoneAnotherCall(uint m_nPhoneHandle, string lpCallNum);

	    [DllImport("bbappapi.dll", EntryPoint = "BBPhoneConferenceCall")]
        private static extern bool _BBPhoneConferenceCall(uint m_nPhoneHandle, string lpCallNum);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetNamName")]
        private static extern bool _BBPhoneGetNamName(uint m_nPhoneHandle,string lpDest,uint nDestSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetNAM")]
        private static extern bool _BBPhoneSetNAM(uint m_nPhoneHandle,uint  nNAM);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetNAM")]
        private static extern bool _BBPhoneGetNAM(uint m_nPhoneHandle,ref uint pnNAM);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetNamInfo")]
        private static extern bool _BBPhoneSetNamInfo(uint m_nPhoneHandle,uint nNAM,string lpSrc);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetNamInfo")]
        private static extern bool _BBPhoneGetNamInfo(uint m_nPhoneHandle,uint nNAM,string lpSrc,uint nDestSize);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneModemInitial")]
        private static extern bool _BBPhoneModemInitial(uint m_nPhoneHandle);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetACCOLC")]
        private static extern bool _BBPhoneSetACCOLC(uint m_nPhoneHandle,uint nACCOLC);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetACCOLC")]
        private static extern bool _BBPhoneGetACCOLC(uint m_nPhoneHandle,ref uint pnACCOLC);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetUsePRL")]
        private static extern bool _BBPhoneSetUsePRL(uint m_nPhoneHandle,bool bUse);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetUsePRL")]
        private static extern bool _BBPhoneGetUsePRL(uint m_nPhoneHandle,ref bool pbUse);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneSetChannelFixEnable")]
        private static extern bool _BBPhoneSetChannelFixEnable(uint m_nPhoneHandle,bool bEnable);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetChannelFixEnable")]
        private static extern bool _BBPhoneGetChannelFixEnable(uint m_nPhoneHandle,ref bool pbEnable);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneChannelFixSet")]
        private static extern bool _BBPhoneChannelFixSet(uint m_nPhoneHandle,uint nChannel);

        /// <summary>
        /// Returns its uint value directly instead of through a reference output and a bool status.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneGetServiceProvider")]
        private static extern uint _BBPhoneGetServiceProvider(uint m_nPhoneHandle);

        /// <summary>
        /// The callback window is passed as a uint handle, as in BBPhoneOpen.
        /// </summary>
        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneWakeUpMonitoringStart")]
        private static extern bool _BBPhoneWakeUpMonitoringStart(uint m_nPhoneHandle,uint hWndCallback,uint nWakeUpEventCode);

        [DllImport("bbappapi.dll", EntryPoint = "BBPhoneWakeUpMonitoringStop")]
        private static extern bool _BBPhoneWakeUpMonitoringStop(uint m_nPhoneHandle);

		/// <summary>
		/// The Cdma program imports here take no phone handle, so they do not depend on Open having
		/// succeeded.
		/// </summary>
		[DllImport("bbappapi.dll", EntryPoint = "BBGetCdmaPrgmMutex")]
		private static extern bool _BBGetCdmaPrgmMutex(string lpMutexName,uint nSize);

		[DllImport("bbappapi.dll", EntryPoint = "BBGetCdmaPrgmPath")]
		private static extern bool _BBGetCdmaPrgmPath(string lpMutexName,uint nSize);
				
		[DllImport("bbappapi.dll", EntryPoint = "BBSetCdmaPrgmPath")]
		private static extern bool _BBSetCdmaPrgmPath(string lpPrgmPath);
		
		[DllImport("bbappapi.dll", EntryPoint = "BBSetCdmaPrgmMutex")]
		private static extern bool _BBSetCdmaPrgmMutex(string lpPrgmPath,uint nSize);

		/// <summary>
		/// Takes no phone handle either, which is why CDMAGetLocalTime calls it without checking
		/// IsOpened.
		/// </summary>
		[DllImport("bbappapi.dll", EntryPoint = "BBCDMAGetLocalTime")]
		private static extern uint _BBCDMAGetLocalTime(SYSTEMTIME systime);


        /// <summary>
        /// Native handle from the last successful Open; 0 means no device is open. Open, Close and
        /// every handle-based wrapper test it through IsOpened before touching native code.
        /// </summary>
        uint m_nPhoneHandle;

        /// <summary>
        /// Starts with no handle, so every handle-based wrapper returns false until Open has
        /// succeeded.
        /// </summary>
        public Phone()
        {
            InitThis();
        }

        /// <summary>
        /// Runs Close when the object is collected without an explicit Close. Because Close returns
        /// true at once when the handle is already 0, closing manually first makes this a no-op.
        /// </summary>
        ~Phone()
        {
            Close();
        }

        /// <summary>
        /// Works without an open handle. The native uint result is collapsed to 1 or 0: for
        /// example, a native result of 5 gives 1 and a result of 0 gives 0.
        /// </summary>
        public int CDMAGetLocalTime(SYSTEMTIME time)
        {
            if (_BBCDMAGetLocalTime(time) != 0)
            {
                return 1;
            }
            return 0;
        }


        /// <summary>
        /// Sets the handle to 0, the same value IsOpened reads as "not opened" and Close restores
        /// after a successful close.
        /// </summary>
        private void InitThis()
        {
            m_nPhoneHandle = 0;
        }


        /// <summary>
        /// Only checks that the stored handle is nonzero; it does not ask the native side whether
        /// the handle is still valid.
        /// </summary>
        private bool IsOpened()
        {
            if (m_nPhoneHandle == 0) 
            {
                return false;
            }
            return true;
        }




        /// <summary>
        /// 開啟裝置
        /// </summary>
        /// <param name="hWndCallback">傳入用來接收訊息的視窗handle</param>
        /// <param name="nNotifyEventCode">事件的代號(WM_USER + 5xxx)</param>
        /// <param name="dwAnswerWaitTime">hook強制關閉時等待時間(八個以下)</param>
        /// <param name="pdwResult">裝置開啟結果的傳出參數</param>
        /// <param name="dwReserved">保留</param>
        /// <returns>device handle</returns>
        public uint Open(uint hWndCallback, uint nNotifyEventCode, uint dwAnswerWaitTime, ref uint pdwResult, uint dwReserved)
        {
            // When a handle is already held, the native open is skipped. The existing handle is
            // returned and pdwResult is left as the caller passed it, so a second Open with a
            // different window or event code keeps the first settings.
            if(!IsOpened()) 
            { 
                // A 0 return is stored as is, which leaves the object unopened and lets the next
                // Open call the native side again.
                m_nPhoneHandle = _BBPhoneOpen(hWndCallback, nNotifyEventCode, dwAnswerWaitTime, ref pdwResult, dwReserved);
            }
            // The caller gets either the new handle, the previously held one, or 0 after a failed
            // native open.
            return m_nPhoneHandle;
        }

        /// <summary>
        /// 取得發話端data mode
        /// </summary>
        /// <param name="pnState">傳出來的發話端data mode</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetModemState(ref uint pnState)
        {
            // Returns false both when no device is open and when the native call fails, so callers
            // cannot tell these cases apart. pnState is meaningful only after a true result. Every
            // bool wrapper below follows this pattern.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetModemState(m_nPhoneHandle, ref pnState))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 收取語音簡訊
        /// </summary>
        /// <param name="pstCallTime">傳出來的語音簡訊信箱被留訊的時間</param>
        /// <param name="lpCallbackNum">訊息左上角會顯示的回撥電話號碼</param>
        /// <param name="nSizeNum">訊息中來電號碼的Byte數（5~15）</param>
        /// <param name="lpMsg">訊息內容中被留訊的時間與語音簡訊信箱號碼間的描述文字</param>
        /// <param name="nSizeMsg">訊息內容中被留訊的時間與語音簡訊信箱號碼間的描述文字Byte數</param>
        /// <param name="pnTI">傳出來的Transaction ID</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool ReadVoiceSMS(SYSTEMTIME pstCallTime, StringBuilder lpCallbackNum, uint nSizeNum, StringBuilder lpMsg, uint nSizeMsg, ref uint pnTI)
        {
            // On the not-opened path nothing is passed to native code, so the buffers, the time
            // and pnTI keep whatever the caller put in them.
            if (!IsOpened())
            {
                return false;
            }

            // nSizeNum and nSizeMsg are forwarded unchanged without comparing them to the
            // StringBuilder capacities; the caller must keep them in step.
            if (!_BBPhoneReadVoiceSMS(m_nPhoneHandle, pstCallTime, lpCallbackNum, nSizeNum, lpMsg, nSizeMsg, ref pnTI))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// lpDest is a StringBuilder passed as the output buffer, and nDestSize must not exceed
        /// its capacity. The same pattern applies to every "lpDest, nDestSize" pair in this class.
        /// </summary>
        public bool GetRfSts(StringBuilder lpDest, uint nDestSize)
        {
            // Same guard as the other wrappers: with no handle, lpDest is left untouched and false
            // is returned.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetRfSts(m_nPhoneHandle, lpDest, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The volume is forwarded without any range check here, so limits are enforced only by the
        /// native side.
        /// </summary>
        public bool SetVolume(uint nVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneSetVolume(m_nPhoneHandle, nVolume))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// pnVolume keeps the caller's value when false is returned because no device is open.
        /// </summary>
        public bool GetVolume(ref uint pnVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetVolume(m_nPhoneHandle, ref pnVolume))
            {
                return false;
            }
            return true;
        }


        /// <summary>
        /// SMS volume has its own native setter, separate from the call volume in SetVolume and the
        /// ring volume in SetRingVolume; changing one does not touch the others here.
        /// </summary>
        public bool SetSMSVolume(uint nVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneSetSMSVolume(m_nPhoneHandle, nVolume))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads the SMS volume through its own native getter, paired with SetSMSVolume.
        /// </summary>
        public bool GetSMSVolume(ref uint nVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetSMSVolume(m_nPhoneHandle, ref nVolume))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Ring volume is forwarded unchanged, with no range check in this class.
        /// </summary>
        public bool SetRingVolume(uint nVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneSetRingVolume(m_nPhoneHandle, nVolume))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads back the ring volume set through SetRingVolume; on the not-opened path nVolume is
        /// left unchanged.
        /// </summary>
        public bool GetRingVolume(ref uint nVolume)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetRingVolume(m_nPhoneHandle, ref nVolume))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// RcvCnt and pnUnreadCnt are written by a single native call and keep the caller's values
        /// if no device is open.
        /// </summary>
        public bool GetRcvMsgCount(ref uint RcvCnt, ref uint pnUnreadCnt)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetRcvMsgCount(m_nPhoneHandle, ref RcvCnt, ref pnUnreadCnt))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The callback number is copied into lpDest, limited by nDestSize as given by the caller.
        /// </summary>
        public bool GetCallbackNumber(StringBuilder lpDest, uint nDestSize)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetCallbackNumber(m_nPhoneHandle, lpDest, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 取得來電號碼
        /// </summary>
        /// <param name="lpDest">拿來儲存訊息內容的buffer</param>
        /// <param name="nDestSize">此buffer的大小(Byte)</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetSender(StringBuilder lpDest, uint nDestSize)
        {
            // The sender is written into the caller's buffer only after the open check passes.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetSender(m_nPhoneHandle, lpDest, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The return value reports only whether the query ran. Whether traffic is present is
        /// carried in pbIsTraffic, so a true result with pbIsTraffic false is a successful answer,
        /// not a failure.
        /// </summary>
        public bool IsTraffic(ref uint pnRSSIGrade, ref bool pbIsTraffic)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneIsTraffic(m_nPhoneHandle, ref pnRSSIGrade, ref pbIsTraffic))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// This class keeps no call state, so hanging up with no active call is passed to the
        /// native side, which decides the result.
        /// </summary>
        public bool HangUp()
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneHangUp(m_nPhoneHandle))
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Like HangUp, no call state is checked here; whether there is a call to answer is left to
        /// the native side.
        /// </summary>
        public bool PickUp()
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhonePickUp(m_nPhoneHandle))
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// The number string is passed as given, with no length or format check in this wrapper.
        /// </summary>
        public bool CallUp(string lpCallNum)
        {
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneCallUp(m_nPhoneHandle, lpCallNum))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 讀取最新的簡訊
        /// </summary>
        /// <param name="pstCallTime">最新簡訊收到的時間</param>
        /// <param name="lpCallbackNum">回撥電話號碼</param>
        /// <param name="nSizeNum">回撥電話號碼buffer大小(Byte)</param>
        /// <param name="lpMsg">簡訊內容</param>
        /// <param name="nSizeMsg">簡訊內容buffer大小(Byte)</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool ReadNewSMS(SYSTEMTIME pstCallTime, StringBuilder lpCallbackNum, uint nSizeNum, StringBuilder lpMsg, uint nSizeMsg)
        {
            // Reads through the same buffer and size pattern as ReadVoiceSMS, but without a
            // transaction ID output.
            if (!IsOpened())
            {
                return false;
            }

            if (!_BBPhoneReadNewSMS(m_nPhoneHandle, pstCallTime, lpCallbackNum, nSizeNum, lpMsg, nSizeMsg))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 讀取簡訊
        /// </summary>
        /// <param name="nIndex">簡訊的编號</param>
        /// <param name="pstCallTime">最新簡訊收到的時間</param>
        /// <param name="lpCallbackNum">回撥電話號碼</param>
        /// <param name="nSizeNum">回撥電話號碼buffer大小(Byte)</param>
        /// <param name="lpMsg">簡訊內容</param>
        /// <param name="nSizeMsg">簡訊內容buffer大小(Byte)</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool ReadOldSMS(uint nIndex, SYSTEMTIME pstCallTime, StringBuilder lpCallbackNum, uint nSizeNum, StringBuilder lpMsg, uint nSizeMsg)
        {
            // nIndex is forwarded unchanged. It is not checked against the counts from
            // GetRcvMsgCount, so out-of-range indexes are handled only by the native side.
            if (!IsOpened())
            {
                return false;
            }

            if (!_BBPhoneReadOldSMS(m_nPhoneHandle, nIndex, pstCallTime, lpCallbackNum, nSizeNum, lpMsg, nSizeMsg))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 傳送簡訊
        /// </summary>
        /// <param name="lpCallNum">欲傳送出去的電話號碼(5 ~ 15Byte)</param>
        /// <param name="lpCallbackNum">回撥的電話號碼(5 ~ 15Byte)</param>
        /// <param name="lpMsg">簡訊內容(tridition chinese, 40Byte, 20個字)</param>
        /// <param name="nPriorityLevel">簡訊傳送的優先度 0~3</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool SendSMS(string lpCallNum, string lpCallbackNum, string lpMsg, uint nPriorityLevel)
        {
            // The limits in the documentation (5 to 15 bytes per number, priority 0 to 3) are not
            // checked here; all four values go straight to the native side.
            if (!IsOpened())
            {
                return false;
            }

            if (!_BBPhoneSendSMS(m_nPhoneHandle, lpCallNum, lpCallbackNum, lpMsg, nPriorityLevel))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 取得CDMA硬體版本
        /// </summary>
        /// <param name="lpVersion">拿來儲存訊息內容的buffer</param>
        /// <param name="nDestSize">此buffer的大小(Byte)</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetModemVersion(StringBuilder lpVersion, uint nDestSize)
        {
            // Same buffer pattern as GetRfSts: nDestSize must fit the capacity of lpVersion.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetModemVersion(m_nPhoneHandle, lpVersion, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 取得Network的時間
        /// </summary>
        /// <param name="pstTime">拿來儲存時間的SYSTEMTIME結構</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetTime(SYSTEMTIME pstTime)
        {
            // The time is requested from the native side only when a handle is held; otherwise
            // false is returned with pstTime untouched.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetTime(m_nPhoneHandle, pstTime))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 是否已註冊上線
        /// </summary>
        /// <param name="pnStsReg">傳出來的連續註冊狀態</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool IsRegistered(ref uint pnStsReg)
        {
            // The return value is whether the query ran; the registration state itself arrives in
            // pnStsReg.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneIsRegistered(m_nPhoneHandle, ref pnStsReg))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 取得訊息短碼(註冊狀態與簡訊提示符號)
        /// </summary>
        /// <param name="lpDest">拿來儲存訊息內容的buffer</param>
        /// <param name="nDestSize">此buffer的大小(Byte)</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetStateInfo(StringBuilder lpDest, uint nDestSize)
        {
            // The state information is written into the caller's buffer, limited by nDestSize.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetStateInfo(m_nPhoneHandle, lpDest, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 取得訊號強度
        /// </summary>
        /// <param name="piRSSIValue">傳出來的訊號強度</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetRSSI(ref uint piRSSIValue)
        {
            // piRSSIValue is written only when a handle is held and the native call runs.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetRSSI(m_nPhoneHandle, ref piRSSIValue))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 取得自已的號碼
        /// </summary>
        /// <param name="lpPhoneNumber">儲存號碼的buffer</param>
        /// <param name="nDestSize">buffer的大小</param>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool GetPhoneNumber(char[] lpPhoneNumber, uint nDestSize)
        {
            // nDestSize is passed separately from the array, so it should not exceed
            // lpPhoneNumber.Length.
            if (!IsOpened())
            {
                return false;
            }
            if (!_BBPhoneGetPhoneNumber(m_nPhoneHandle, lpPhoneNumber, nDestSize))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 關閉裝置
        /// </summary>
        /// <returns>true: 成功, false: 失敗</returns>
        public bool Close()
        {
            // When nothing is open, Close succeeds without a native call, which makes repeated
            // Close calls and the finalizer harmless.
            if (!IsOpened()) { return true; }
            // The native close reports failure with 0.
            uint intResult = _BBPhoneClose(m_nPhoneHandle);
            // On failure the handle is kept, so IsOpened stays true and Close can be tried again.
            if (intResult == 0)
            {
                return false;
            }
            // Resetting to 0 makes later wrappers return false and lets a following Open obtain a
            // fresh handle.
            m_nPhoneHandle = 0;
            return true;
        }


    }
}
