/*
 * Reads the serial of a key through the AxIkeyControl ActiveX control and returns it as keytype 22
 * with an empty application name. The control is hosted on a WinForms Form that is never
 * displayed, created inside a synchronous Dispatcher.Invoke on the WPF UI thread. The callback
 * reports back through the captured key object and the isSucess field. The caller's KeyInfo is
 * always replaced, with an empty one when no serial comes back.
 */
using AxIKEYCONTROLLib;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using System;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Media.Animation;
using static DalteTia.LogModule;

namespace VelsaTo.Common.ReadKey
{
    public class Ikey1000ReaderImp : IKeyReader
    {
        private YWMessage m_lastError;

        public YWMessage LastError => m_lastError;

        public bool ReadKeyExt(ref KeyInfo keyInfo)
        {
            try
            {
                var key = new KeyInfo();
                System.Windows.Application.Current.Dispatcher.Invoke(() =>
                {
                    Form form = new Form();
                    AxIkeyControl axIkeyControl = new AxIkeyControl();
                    ((System.ComponentModel.ISupportInitialize)axIkeyControl).BeginInit();
                    form.Controls.Add(axIkeyControl);
                    ((System.ComponentModel.ISupportInitialize)axIkeyControl).EndInit();
                    string serialNumber = axIkeyControl.getSerialNumber();
                    // A null or empty serial is treated as no key being plugged in.
                    if (!string.IsNullOrEmpty(serialNumber))
                    {
                        string num = serialNumber;
                        string application = "";
                        key.num = num;
                        key.application = application;
                        key.keytype = "22";
                        form.Dispose();
                        isSucess = true;
                    }
                    else
                    {
                        m_lastError.Message = "请检查是否插key";
                        m_lastError.DetailMsg = m_lastError.Message;
                        m_lastError.Type = DalteTia.LogModule.消息类型.参数错误;
                        isSucess = false;
                    }
                    form.Dispose();
                });
                keyInfo = key;
                return isSucess;

            }
            catch (Exception ex)
            {
                m_lastError.Message = "读key出现异常：" + ex.Message;
                m_lastError.DetailMsg = ex.ToString();
                m_lastError.Type = DalteTia.LogModule.消息类型.一般错误;
                return false;
            }
        }

        /// <summary>
        /// Written inside the dispatcher callback and read after Invoke returns, so it carries the
        /// result out of the lambda.
        /// </summary>
        private bool isSucess = true;

    }
}
