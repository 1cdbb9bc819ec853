/*
 * Drives a document camera control with a main and a secondary stream, chosen by the parity of
 * CameraIndex: even selects the main stream, odd the secondary. For the secondary stream, the
 * start call depends on whether the configured secondary type is single-lens. Open and Switch both
 * start the chosen stream and then apply the same image flags and optional adjustments from the
 * "Camera" configuration. Close frees the living-body memory and stops both streams, and Switch
 * calls it before advancing CameraIndex by one. TakePhoto saves in the configured format and then
 * confirms that a file with that base name exists.
 */
using System;
using System.Windows.Forms;
using AxDOCCAMERAOCXLib;
using VelsaTo.Camera.Config;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Common;
using System.IO;

namespace VelsaTo.Camera
{
    /// <summary>
    /// 捷宇视频类
    /// </summary>
    public class ScanCamera_Doccamera : ScanCamera
    {
        /// <summary>
        /// 摄像头控件
        /// </summary>
        public AxDoccameraOcx m_camera;
        /// <summary>
        /// 摄像头配置
        /// </summary>
        public CameraConfig_Doccamera config;


        /// <summary>
        /// 初始化捷宇拍摄控件
        /// </summary>
        public ScanCamera_Doccamera()
        {
            m_camera = new AxDoccameraOcx();
            config = MySetting.Get<CameraConfig_Doccamera>(new CameraConfig_Doccamera(), "Camera");
        }
        /// <summary>
        /// 释放摄像头资源
        /// </summary>
        /// <returns></returns>
        public override bool Close()
        {
            m_camera.bUnInitLivingBody();//摄像头关闭——释放活体检测内存
            m_camera.bStopPlay4();// 关红外摄像头
            bool bStatus = m_camera.bStopPlay();// 关普通摄像头
            isConnected = false;
            // Reports true whatever the stop calls return, and marks the camera disconnected.
            return true;
        }
        /// <summary>
        /// 释放控件资源
        /// </summary>
        /// <returns></returns>
        public override bool Dispose()
        {
            Close();
            // After this the control itself is disposed, so a later Open would act on a disposed
            // control.
            m_camera.Dispose();
            return true;
        }
        public override Control GetCameraControl()
        {
            return m_camera;
        }
        /// <summary>
        /// 重启摄像头
        /// </summary>
        /// <param name="config">配置文件_可为空</param>
        /// <returns></returns>
        public override bool Restart(object config)
        {
            Close();
            // The device is stopped before the config is swapped. A non-null argument must be a
            // CameraConfig_Doccamera, or the cast throws outside any try.
            if (config == null )
            {
                this.config = MySetting.Get<CameraConfig_Doccamera>(new CameraConfig_Doccamera(), "Camera");
            }
            else
            {
                this.config = (CameraConfig_Doccamera)config;
            }
            return Open();
        }
        public override bool Init()
        {
            // There is nothing to prepare, so Open can be called directly after construction.
            return true;
        }

        /// <summary>
        /// 打开摄像头，设置摄像头参数
        /// </summary>
        /// <returns>成功返回true</returns>
        public override bool Open()
        {
            try
            {
                bool bStatus = false;
                // Main playback is stopped before a stream is chosen, so a reopen starts from a
                // stopped state.
                m_camera.bStopPlay();

                //OpenCamera
                short camRotate = config.GetCamRotate(CameraIndex % 2);
                // Parity picks the stream, so CameraIndex 2 opens the main stream and 3 the
                // secondary. Resolution entries are per stream here: ResultionIndex[0] for main,
                // [1] for secondary.
                if (CameraIndex % 2 == 0)
                {
                    m_camera.vSetResolutionEx(1, (short)config.ResultionIndex[0]);
                    bStatus = m_camera.bStartPlayRotate(camRotate);
                    short ImageSize = (short)config.ImageSize;
                    // Only the start call's result decides bStatus and the return value.
                    bool isOk = m_camera.bSetMode(ImageSize);


                }
                else if (CameraIndex % 2 == 1)
                {
                    if (config.CameraType_S == 捷宇摄像头类型_副.单目)
                    {
                        m_camera.vSetResolutionEx(2, (short)config.ResultionIndex[1]);
                        bStatus = m_camera.bStartPlay2(camRotate);
                    }
                    else
                    {
                        m_camera.vSetResolution((short)config.ResultionIndex[1]);
                        bStatus = m_camera.bStartPlay6(camRotate);
                    }
                }
                else
                {
                    // This branch is reached only for a negative CameraIndex, because the C#
                    // remainder keeps the sign: -1 % 2 is -1, so no stream starts and Open returns
                    // false.
                    bStatus = false;
                }
                // These settings are applied after the start call, even when that call failed.
                m_camera.vSetSkewFlag(config.AutoSkew);
                m_camera.vSetDelHBFlag(config.DelHB);
                m_camera.vSetRemoveGBFlag(config.RemoveBG);
                if (config.SetBrightness) m_camera.vSetBrightness(config.BrightnessPercent);
                if (config.SetImgQuality) m_camera.vSetImageQuality(config.ImgQualityPercent);
                if (config.SetContrast) m_camera.vSetContrast(config.ContrastPercent);
                if (config.SetExposure) m_camera.vSetExposure(config.ExposurePercent);
                isConnected = bStatus;
                return bStatus;
                
            }
            catch (Exception ex)
            {
                // On an exception, isConnected keeps its previous value and false is returned.
                MyLog.Log(ex);
                return false;
            }


        }
        public override bool TakePhoto(string strFileName)
        {
            // The save calls take the folder and the base name separately. For C:\scans\a.jpg,
            // dirpath becomes C:\scans\ and filename becomes a, and the check below looks for a.*
            // in that folder.
            string dirpath = Path.GetDirectoryName(strFileName);
            if (!dirpath.EndsWith("\\"))
            {
                dirpath += "\\";
            }
            //拍照前，判断文件夹是否存在
            if (!Directory.Exists(dirpath))
            {
                Directory.CreateDirectory(dirpath);//不存在则创建
            }
            // The extension is dropped and the save call chooses its own, so the check below looks
            // for the base name with any extension.
            string filename = Path.GetFileNameWithoutExtension(strFileName);
            bool isOk = false;
            // Colour saves a JPG, black-and-white a TIF, and grey uses the grey save call; any
            // other value falls back to JPG.
            switch (config.SaveType)
            {
                case 保存格式.彩色:
                    //保存拍摄的图像  
                   isOk = m_camera.bSaveJPG(dirpath, filename);
                    break;
                case 保存格式.黑白:
                    //保存拍摄的图像  
                    isOk = m_camera.bSaveTIF(dirpath, filename);
                    break;
                case 保存格式.灰度:
                    //保存拍摄的图像  
                    isOk = m_camera.bSaveGray(dirpath, filename);
                    break;
                default:
                    //保存拍摄的图像  
                    isOk = m_camera.bSaveJPG(dirpath, filename);
                    break;
            }
            if (!isOk)
            {
                MyLog.Log("[ScanCamera_Doccamera]拍照出现错误");
                return false;
            }
            //判断文件是否存在
            if (Directory.GetFiles(dirpath, filename + ".*").Length == 0)
            {
                MyLog.Log("[ScanCamera_Doccamera]拍照出现未知错误,请重新拍摄");
                return false;
            }
            return isOk;
        }
        /// <summary>
        /// 打开设置
        /// </summary>
        public override void SetProperty()
        {
            m_camera.displayVideoPara();
        }
        /// <summary>
        /// 切换摄像头
        /// </summary>
        /// <returns></returns>
        public override bool Switch()
        {
            // Close runs first, so the living-body memory is freed and both streams are stopped
            // before the index changes.
            Close();
            try
            {
                bool bStatus = false;
                // Each call flips the stream by parity: 0 goes to 1 (secondary), 1 goes to 2
                // (main). The index keeps rising and is not rolled back if the start fails.
                CameraIndex++;
                // Rotation is looked up per stream as 0 or 1, not by the raw index; CameraIndex 3
                // uses the secondary stream's rotation.
                short camRotate = config.GetCamRotate(CameraIndex % 2);
                m_camera.bStopPlay();
                if (CameraIndex % 2 == 0)
                {
                    ////切换主摄像头
                    m_camera.vSetResolutionEx(1, (short)config.ResultionIndex[0]);
                    // Unlike Open, the main stream starts with rotation only when the configured
                    // value is above 0, and the ImageSize mode is not applied here.
                    if (camRotate > 0)
                    {
                        bStatus = m_camera.bStartPlayRotate(camRotate);
                    }
                    else
                    {
                        bStatus = m_camera.bStartPlay();
                    }
                }
                else
                {
                    //切换副摄像头
                    if (config.CameraType_S == 捷宇摄像头类型_副.单目)
                    {
                        m_camera.vSetResolutionEx(2, (short)config.ResultionIndex[1]);
                        bStatus = m_camera.bStartPlay2(camRotate);
                    }
                    else
                    {
                        m_camera.vSetResolution((short)config.ResultionIndex[1]);
                        bStatus = m_camera.bStartPlay6(camRotate);
                    }
                }

                m_camera.vSetSkewFlag(config.AutoSkew);
                m_camera.vSetDelHBFlag(config.DelHB);
                m_camera.vSetRemoveGBFlag(config.RemoveBG);
                if (config.SetBrightness) m_camera.vSetBrightness(config.BrightnessPercent);
                if (config.SetImgQuality) m_camera.vSetImageQuality(config.ImgQualityPercent);
                if (config.SetContrast) m_camera.vSetContrast(config.ContrastPercent);
                if (config.SetExposure) m_camera.vSetExposure(config.ExposurePercent);
                isConnected = bStatus;
                // Switch returns whether the stream started.
                return bStatus;
            }
            catch (Exception ex)
            {
                // On failure an error dialog is shown, the exception is logged, and the camera is
                // marked disconnected, while CameraIndex stays advanced.
                MessageHelper.instanse.Error("异常", "切换摄像头异常："+ex.Message);
                MyLog.Log(ex);
                isConnected = false;
                return false;
            }

        }
    }
}
