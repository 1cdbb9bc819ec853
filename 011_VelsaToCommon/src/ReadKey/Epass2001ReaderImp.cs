/*
 * Reads the serial and application name of a key through the AxBrabeNex.AxEvbeMex ActiveX control.
 * The control is hosted on a WinForms Form that is never displayed, and that Form is created on
 * the WPF UI thread. The results are copied into a local KeyInfo that always replaces the
 * caller's, even when no key is found. The outcome leaves the dispatcher callback through the
 * isSucess field.
 */
using VelsaTo.Common;
using VelsaTo.Common.Models;
using System;
using System.Windows;
using System.Windows.Forms;
using static DalteTia.LogModule;

namespace VelsaTo.Common.ReadKey
{
    public class Epass2001ReaderImp : IKeyReader
    {
        private YWMessage m_lastError;

        public YWMessage LastError => m_lastError;

        /// <summary>
        /// Reads the first plugged-in key through the EvbeMex ActiveX control and returns
        /// keytype 4 with its serial and application name.
        /// </summary>
        public bool ReadKeyExt(ref KeyInfo keyInfo)
        {
            try
            {
                var key = new KeyInfo();
                 // Invoke runs the callback synchronously on the application's UI thread, so key
                 // and isSucess are set before the lines after it read them. A null
                 // Application.Current ends up in the catch.
                 System.Windows.Application.Current.Dispatcher.Invoke(() =>
                {
                    Form form = new Form();
                    AxBrabeNex.AxEvbeMex axSouthEpass = new AxBrabeNex.AxEvbeMex();
                    ((System.ComponentModel.ISupportInitialize)axSouthEpass).BeginInit();
                    form.Controls.Add(axSouthEpass);
                    ((System.ComponentModel.ISupportInitialize)axSouthEpass).EndInit();
                    axSouthEpass.CheckKeyInfo();
                    int keyCount = axSouthEpass.GetKeyCount(0);
                    if (keyCount > 0)
                    {
                        string serialNumber = axSouthEpass.GetSerialNumber(0);
                        string keySouthApplication = axSouthEpass.GetKeySouthApplication(0);
                        key.num = serialNumber;
                        key.application = keySouthApplication;
                        key.keytype = "4";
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

        private bool isSucess = true;

    }
}
