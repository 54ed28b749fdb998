/*
 * Wraps the native camera library behind an object that owns one camera handle, where 0 means
 * closed. Open obtains the handle from a client window handle, Close releases it, and the
 * finalizer calls Close so an instance dropped while open still releases it. Every other public
 * method first checks IsOpened and returns BB_CAMERA_CODE_ERR_INVALID_HANDLE (2) when closed;
 * otherwise it returns the native result unchanged. Settings travel in a CameraParameter: preview
 * and raw-data start read its whole preview group, while the single-setting methods read one field
 * each, casting enum fields to UInt32.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace Cydevik.SELVEMEX.Camera
{
    /// <summary>
    /// Field holder for the Camera methods, which only read its fields and never assign them, so
    /// one instance can be reused across calls.
    /// </summary>
    public class CameraParameter
    {
        public UInt32 preview_width;      //minimum unit must be 4
        public UInt32 preview_height;     //minimum unit must be 4
        public UInt32 preview_x;
        public UInt32 preview_y;
        public UInt32 preview_zoom;          //range = 1~3 (1 : 1x zoom, 2 : 2x zoom, 3 : 3x zoom)
        /// <summary>
        /// Passed as a StringBuilder straight to the native capture call as its file name argument.
        /// </summary>
        public StringBuilder capture_file_name;
        public UInt32 capture_width;     //only 864x640, 1600x1200 supported
        public UInt32 capture_height;    //only 864x640, 1600x1200 supported
        /// <summary>
        /// Forwarded unchanged as the strobe argument of Capture; SetStrobe takes its own bool and
        /// does not read this field.
        /// </summary>
        public UInt32 capture_strobe_on;
        public UInt32 ImageQuality;      //BB_CAMERA_GOOD	80, BB_CAMERA_SUPERFINE	90, BB_CAMERA_BEST	100
        public UInt32 contrast;             //minimum 1, maximum 200, default 100
        public UInt32 saturation;           //minimum 1, maximum 200, default 100
        public UInt32 brightness;           //minimum 1, maximum 200, default 100
        /// <summary>
        /// ef_mode, wb_mode and fp_mode are read by PreviewStart and GetRawDataPreviewStart as well
        /// as by SetEffect, SetWhiteBalance and SetFlip.
        /// </summary>
        public effect_mode ef_mode;
        public white_balance_mode wb_mode;
        public flip_mode fp_mode;
        /// <summary>
        /// Read only by SetNightMode, which sends it as the night mode value.
        /// </summary>
        public frame_rate_mode fr_mode;
        public rotation_degree rotation;                    
        /// <summary>
        /// Cast to UInt32 and passed as the save mode argument of Capture.
        /// </summary>
        public save_mode stillimage_savemode;           //STORE_TO_MEMORY or STORE_TO_DISK
        public Byte[] p_app_buffer;       //only for CS Code : BBCameraGetAppPreviewBufferCS
        public Byte[] p_app_capture_buffer;
        /// <summary>
        /// Read by both Capture and CameraStoreCaptureImage.
        /// </summary>
        public UInt32 isSaveFile;                      // IMAGE_SAVE or IMAGE_NOT_SAVE

        public CameraParameter()
        {
        }

    }

    public class Camera
    {

#region Constants
        /// <summary>
        /// The wrapper methods return native results unchanged, so callers compare them against
        /// these codes; the wrapper itself only ever produces BB_CAMERA_CODE_ERR_INVALID_HANDLE.
        /// </summary>
        public  const uint BB_CAMERA_CODE_SUCCESS = 0;             // function executed successfully
        public  const uint BB_CAMERA_CODE_ERR_UNKNOWN = 1;         // unexpected error happend
        public  const uint BB_CAMERA_CODE_ERR_INVALID_HANDLE = 2;     // invalid camera handle
        public  const uint BB_CAMERA_CODE_ERR_INVALID_PARAMETER = 3;  // invalid function parameter
#endregion

#region Members
        /// <summary>
        /// Native camera handle; 0 is the closed state tested by IsOpened, set by Open and reset
        /// only by a successful Close.
        /// </summary>
        uint m_nCameraHandle;     
#endregion

#region API Func
        [DllImport("bbcfdll.dll", EntryPoint="BBCameraOpenCS")]
        private static extern UInt32 _BBCameraOpenCS(IntPtr clientHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraCloseCS")]
        private static extern uint _BBCameraCloseCS(UInt32 cameraHandle);

        /// <summary>
        /// Every setting here is a UInt32, so swapping two arguments in a call still compiles; the
        /// order is x, y, w, h, flip, effect, white balance, brightness, saturation, contrast,
        /// zoom.
        /// </summary>
        [DllImport("bbcfdll.dll", EntryPoint="BBCameraPreviewStartCS")]
        private static extern uint _BBCameraPreviewStartCS(
            UInt32 cameraHandle,
            UInt32 x, 
            UInt32 y,
            UInt32 w,
            UInt32 h,
            UInt32 nFlip,
            UInt32 nEffect,
            UInt32 nWb,
            UInt32 nBright,
            UInt32 nSat,
            UInt32 nCont,  
            UInt32 nZoom
        );

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraPreviewStopCS")]
        private static extern uint _BBCameraPreviewStopCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraPreviewPauseCS")]
        private static extern uint _BBCameraPreviewPauseCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraPreviewResumeCS")]
        private static extern uint _BBCameraPreviewResumeCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraPreviewZoomCS")]
        private static extern uint _BBCameraPreviewZoomCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint = "BBCameraCaptureCS")]
        private static extern uint _BBCameraCaptureCS(
            UInt32 cameraHandle,
            UInt32 w,
            UInt32 h,
            UInt32 q,
            StringBuilder szFileName,
            UInt32 nRotate,
            UInt32 nStrobe,
            UInt32 bSaveMode,
            UInt32 bIsSaveFile
        );

        /// <summary>
        /// Takes only the buffer and no camera handle.
        /// </summary>
        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetAppPreviewBufferCS")]
        private static extern uint _BBCameraGetAppPreviewBufferCS(Byte[] app_buffer);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetWhiteBalanceCS")]
        private static extern uint _BBCameraSetWhiteBalanceCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetContrastCS")]
        private static extern uint _BBCameraSetContrastCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetSaturationCS")]
        private static extern uint _BBCameraSetSaturationCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetBrightnessCS")]
        private static extern uint _BBCameraSetBrightnessCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetEffectCS")]
        private static extern uint _BBCameraSetEffectCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetFlipCS")]
        private static extern uint _BBCameraSetFlipCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraSetStrobeCS")]
        private static extern uint _BBCameraSetStrobeCS(UInt32 cameraHandle, bool bEnable);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraNightModeCS")]
        private static extern uint _BBCameraNightModeCS(UInt32 cameraHandle, UInt32 nValue);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraStoreCaptureImageCS")]
        private static extern uint _BBCameraStoreCaptureImageCS(UInt32 cameraHandle, UInt32 bIsSaveFile);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraRestartPreviewFromCaptureCS")]
        private static extern uint _BBCameraRestartPreviewFromCaptureCS(UInt32 cameraHandle);

        /// <summary>
        /// Same argument list and order as BBCameraPreviewStartCS.
        /// </summary>
        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetRawDataStartCS")]
        private static extern uint _BBCameraGetRawDataStartCS(
            UInt32 cameraHandle,
            UInt32 x, 
            UInt32 y,
            UInt32 w,
            UInt32 h,
            UInt32 nFlip,
            UInt32 nEffect,
            UInt32 nWb,
            UInt32 nBright,
            UInt32 nSat,
            UInt32 nCont,  
            UInt32 nZoom
        );


        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetRawDataStopCS")]
        private static extern uint _BBCameraGetRawDataStopCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetRawDataPauseCS")]
        private static extern uint _BBCameraGetRawDataPauseCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetRawDataResumeCS")]
        private static extern uint _BBCameraGetRawDataResumeCS(UInt32 cameraHandle);

        [DllImport("bbcfdll.dll", EntryPoint="BBCameraGetRawDataZoomCS")]
        private static extern uint _BBCameraGetRawDataZoomCS(UInt32 cameraHandle, UInt32 nValue);

#endregion

#region Methods
        /// <summary>
        /// Starts closed; Open must succeed before any other method does more than return the
        /// invalid-handle code.
        /// </summary>
        public Camera()
        {
            InitThis();
        }

        /// <summary>
        /// Runs on the finalizer thread; the result of Close is discarded, so a failed native close
        /// there goes unreported.
        /// </summary>
        ~Camera()
        {
            Close();
        }
#endregion
	
#region private functions
        private void InitThis()
        {
            m_nCameraHandle = 0;            
        }
#endregion
 	
#region Public functions
        /// <summary>
        /// Returns false both when a handle is already held and when the native open yields 0; in
        /// the first case the existing handle stays in place, so false alone does not mean the
        /// camera is unavailable.
        /// </summary>
        public bool Open(IntPtr clientHandle)
        {
            if (IsOpened())
                return false;
            m_nCameraHandle = _BBCameraOpenCS(clientHandle);

            if (IsOpened() == false)
                return false;
            return true;
        }

        /// <summary>
        /// 0 is the only value treated as closed; any other value from the native open counts as a
        /// live handle.
        /// </summary>
        public bool IsOpened()
        {
            if (m_nCameraHandle == 0)
                return false;
            return true;
        }

        /// <summary>
        /// Closing an unopened camera reports success. If the native close returns nonzero the
        /// handle is kept, so IsOpened stays true and Close can be called again.
        /// </summary>
        public bool Close()
        {
	        if( IsOpened() == false)
		        return true;

            if (_BBCameraCloseCS(m_nCameraHandle) != 0)
                return false;

            m_nCameraHandle = 0;
            return true;
        }

        public uint PreviewStop()
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraPreviewStopCS(m_nCameraHandle);
        }

        /// <summary>
        /// Fields are passed in the order the native signature expects, with flip, effect and white
        /// balance enums cast to UInt32; changing this order silently misroutes values.
        /// </summary>
        public uint PreviewStart(ref CameraParameter param)
        {
             if(IsOpened() == false)
                 return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

             return _BBCameraPreviewStartCS(m_nCameraHandle, param.preview_x, param.preview_y, param.preview_width, 
                 param.preview_height, (UInt32)param.fp_mode, (UInt32)param.ef_mode, (UInt32)param.wb_mode, param.brightness,
                 param.saturation, param.contrast, param.preview_zoom);
        }

        public uint PreviewPause()
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;           

            return _BBCameraPreviewPauseCS(m_nCameraHandle);
        }

        public uint PreviewResume()
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;           

            return _BBCameraPreviewResumeCS(m_nCameraHandle);
        }

        /// <summary>
        /// Sends only preview_zoom; every other field of the parameter is ignored.
        /// </summary>
        public uint PreviewZoom(ref CameraParameter param)
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraPreviewZoomCS(m_nCameraHandle, param.preview_zoom);
        }

        /// <summary>
        /// Uses the capture size, quality, file name, rotation, strobe, save mode and isSaveFile
        /// fields; none of the preview fields are read here.
        /// </summary>
        public uint Capture(ref CameraParameter param)
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;
          
            return _BBCameraCaptureCS(m_nCameraHandle, param.capture_width, param.capture_height, param.ImageQuality, param.capture_file_name, (UInt32)param.rotation, param.capture_strobe_on, (UInt32)param.stillimage_savemode, param.isSaveFile);
        }

        /// <summary>
        /// The method never reassigns app_buffer; the native call receives the array itself, and
        /// the open check guards it even though no handle is passed.
        /// </summary>
        public uint GetAppPreviewBuffer( ref Byte[] app_buffer )
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetAppPreviewBufferCS(app_buffer);        
        }

        public uint SetWhiteBalance(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;


            return _BBCameraSetWhiteBalanceCS(m_nCameraHandle, (UInt32)param.wb_mode);
        }

        public uint SetContrast(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;


            return _BBCameraSetContrastCS(m_nCameraHandle, param.contrast);
        }

        public uint SetSaturation(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;


            return _BBCameraSetSaturationCS(m_nCameraHandle, param.saturation);
        }

        public uint SetBrightness(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraSetBrightnessCS(m_nCameraHandle, param.brightness);
        }

        public uint SetEffect(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;


            return _BBCameraSetEffectCS(m_nCameraHandle, (UInt32)param.ef_mode);
        }

        public uint SetFlip(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraSetFlipCS(m_nCameraHandle, (UInt32)param.fp_mode);
        }

        public uint SetStrobe(bool bEnable)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraSetStrobeCS(m_nCameraHandle, bEnable);
        }

        /// <summary>
        /// Sends fr_mode as the night mode value.
        /// </summary>
        public uint SetNightMode(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;


            return _BBCameraNightModeCS(m_nCameraHandle, (UInt32)param.fr_mode);
        }

        /// <summary>
        /// Uses only isSaveFile from the parameter block.
        /// </summary>
        public uint CameraStoreCaptureImage(ref CameraParameter param)
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraStoreCaptureImageCS(m_nCameraHandle, param.isSaveFile);
        }

        public uint CameraRestartPreviewFromCapture()
        {
            if (IsOpened() == false)
	            return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraRestartPreviewFromCaptureCS(m_nCameraHandle);
        }

        /// <summary>
        /// Start, stop, pause, resume and zoom in this raw-data group each call their own raw-data
        /// entry point rather than the preview one.
        /// </summary>
        public uint GetRawDataPreviewStop() 
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetRawDataStopCS(m_nCameraHandle);
        }

        /// <summary>
        /// Reads the same CameraParameter fields in the same order as PreviewStart.
        /// </summary>
        public uint GetRawDataPreviewStart(ref CameraParameter param)
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetRawDataStartCS(m_nCameraHandle, param.preview_x, param.preview_y, param.preview_width,
                param.preview_height, (UInt32)param.fp_mode, (UInt32)param.ef_mode, (UInt32)param.wb_mode, param.brightness,
                param.saturation, param.contrast, param.preview_zoom);
        }

        public uint GetRawDataPreviewPause()
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetRawDataPauseCS(m_nCameraHandle);
        }

        public uint GetRawDataPreviewResume()
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetRawDataResumeCS(m_nCameraHandle);
        }

        /// <summary>
        /// Like PreviewZoom, sends only preview_zoom.
        /// </summary>
        public uint GetRawDataPreviewZoom(ref CameraParameter param)
        {
            if (IsOpened() == false)
                return BB_CAMERA_CODE_ERR_INVALID_HANDLE;

            return _BBCameraGetRawDataZoomCS(m_nCameraHandle, param.preview_zoom);
        }

#endregion
    }
}
