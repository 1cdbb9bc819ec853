/*
 * Reads an ID card through an ActiveX card-reader control that ReadIDCardInfoExt builds anew for
 * every read, inside a form that is never shown, on the WPF dispatcher thread. OpenDevice and
 * CloseDevice only report success. ReadIDCardInfo reads nothing. ReadIDCardInfoExt copies the
 * control's fields into a new IDCardInfo when the read returns 1, and turns the negative codes and
 * any exception into a message in m_lastError.
 */
using AxWidControlLib;
using DalteTia;
using static DalteTia.LogModule;
using System;
using System.Windows;
using System.Windows.Forms;

namespace VelsaTo.Common.IDCard
{
    /// <summary>
    /// 通用身份证读取设备
    /// </summary>
    public class CommCardReader : IIDCardService
    {
        /// <summary>
        /// Last failure message, written by ReadIDCardInfoExt (also from inside the dispatcher
        /// lambda) and exposed by both LastError views.
        /// </summary>
        DalteTia.LogModule.YWMessage m_lastError;

        /// <summary>
        /// Public view returning only the text, while the explicit interface view below hands back
        /// the whole message object.
        /// </summary>
        public string LastError
        {
            get
            {
                return m_lastError.Message;
            }
        }

        DalteTia.LogModule.YWMessage IIDCardService.LastError
        {
            get
            {
                return m_lastError;
            }
        }

        /// <summary>
        /// 关闭设备
        /// </summary>
        /// <returns></returns>
        public bool CloseDevice()
        {
            // The control lives only for one read, so there is no device to release here.
            return true;
        }

        /// <summary>
        /// 打开设备
        /// </summary>
        /// <returns></returns>
        public bool OpenDevice()
        {
            return true;
        }

        /// <summary>
        /// Returns false and leaves info untouched; card data from this reader comes only through
        /// ReadIDCardInfoExt.
        /// </summary>
        public bool ReadIDCardInfo(ref IDCardInfo info)
        {
            return false;
        }

        public bool ReadIDCardInfoExt(ref IDCardInfo cardInfo)
        {
            // Set inside the lambda; Dispatcher.Invoke blocks until the lambda finishes, so the
            // value is final by the check below.
            bool bSuccess = false;
            try
            {
                IDCardInfo Info = null;
                // ActiveX controls need the STA UI thread, hence the marshal onto the dispatcher.
                System.Windows.Application.Current.Dispatcher.Invoke(() =>
                {
                    Form widForm = new Form();
                    AxWidControl widControl = new AxWidControl();
                    widControl.Name = "widControl";
                    ((System.ComponentModel.ISupportInitialize)(widControl)).BeginInit();
                    widForm.Controls.Add(widControl);
                    ((System.ComponentModel.ISupportInitialize)(widControl)).EndInit();

                    // Return 1 is success and -1 to -4 map to messages below; any other value
                    // leaves bSuccess false without changing m_lastError, so LastError may still
                    // show an older message.
                    int flag = widControl.ReadCard(1001, AppDomain.CurrentDomain.BaseDirectory);
                    if (flag == 1)
                    {
                        IDCardInfo widInfo = new IDCardInfo();
                        widInfo.Name = widControl.GetName();
                        widInfo.Gender = widControl.GetSex();
                        widInfo.Address = widControl.GetAddress();
                        widInfo.Folk = widControl.GetFolk();
                        widInfo.Code = widControl.GetCode();
                        // Parts are joined with "-" and not padded, e.g. year "1990", month "1",
                        // day "2" give "1990-1-2".
                        widInfo.BirthDay = widControl.GetBirthYear() + "-" + widControl.GetBirthMonth() + "-" + widControl.GetBirthDay();
                        widInfo.Agency = widControl.GetAgency();
                        // Assumes the control wrote photo.bmp into the base directory passed to
                        // ReadCard; the file is not checked.
                        widInfo.PhotoPath = AppDomain.CurrentDomain.BaseDirectory + @"photo.bmp";
                        widInfo.ExpireStart = widControl.GetValidBegin();
                        widInfo.ExpireEnd = widControl.GetValidEnd();
                        Info = widInfo;
                        bSuccess = true;
                    }
                    if (flag == -1)
                        m_lastError.Message = "端口初始化失败！";
                    if (flag == -2)
                        m_lastError.Message = "请重新将卡片放到读卡器上！";
                    if (flag == -3)
                        m_lastError.Message = "读取数据失败！";
                    if (flag == -4)
                        m_lastError.Message = "生成照片文件失败，请检查设定路径和磁盘空间！";
                });
                // cardInfo is replaced only on success; on failure the caller's object stays as
                // passed in.
                if (bSuccess)
                {
                    cardInfo = Info;
                }
            }
            catch (Exception ex)
            {
                // The exception text is prefixed for the user and the full exception is logged.
                m_lastError.Message = "读卡出现异常：" + ex.Message;
                MyLog.Log(ex);
            }

            return bSuccess;
        }
    }
}
