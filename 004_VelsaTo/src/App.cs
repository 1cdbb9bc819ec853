/*
 * Handles process startup and later activations. OnStartup builds the main window, clears temp
 * folders through window.mFun, and forces the device-configuration dialog when AppInfo reports
 * none. If a launch argument exists, it stores that URI's origin query value in AppInfo and passes
 * the URI to window.mFun.Process. Activate repeats the configuration check, can start the updater
 * and close the main window, and then processes the message. OnExit clears temp folders again.
 * Activate and OnExit use the window field, which OnStartup sets, so OnStartup must run first.
 */
using System;
using System.Diagnostics;
using System.Windows;
using MahApps.Metro.Controls;
using MahApps.Metro.Controls.Dialogs;
using System.Windows.Interop;
using VelsaTo;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.infrastructure;
using VelsaTo.Notify;
using VelsaTo.Setting;
using System.Net.NetworkInformation;
using Hardcodet.Wpf.TaskbarNotification;
using System.Web;
using VelsaTo.Common;

namespace VelsaTo
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public partial class App : Application
    {
        #region Fileds

        private MainWindow window;
        AppInfo info = null;
        #endregion

        #region Methods

        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);
            window = new MainWindow();
            window.mFun.ClearTemp();
            
            info = AppInfo.GetInstance();

            if (!info.HasDeviceConfig())
            {
                window.Show();
                window.Activate();
                WinSetting win = new WinSetting();
                win.Owner = window;
                MessageBox.Show("首次启动，请先配置外接设备！");
                win.ShowDialog();
            }

            if (e.Args.Length > 0)
            {
                // Throws UriFormatException for an argument that is not an absolute URI, and
                // nothing here catches it.
                var uri = new Uri(e.Args[0]);
                // ParseQueryString returns null for an absent key, so info.service is saved as
                // null when the URI has no origin parameter.
                info.service = HttpUtility.ParseQueryString(uri.Query)["origin"];
                info.Save();
                window.mFun.Process(e.Args[0]);
            }
            
        }

        public void Activate(string strMsg)
        {
            CheckStatus();
            window.mFun.Process(strMsg);
        }

        private void CheckStatus()
        {
            // Reloads AppInfo on each activation, so configuration saved since startup is seen
            // here.
            info = AppInfo.GetInstance();
            if (!info.HasDeviceConfig())
            {
                window.Show();
                window.Activate();
                MessageBox.Show(window, "首次启动，请先配置外接设备！");
                WinSetting win = new WinSetting();
                win.Owner = window;
                win.ShowDialog();
            }
            //客户端升级
            if (info.HasUpdate())
            {
                try
                {
                    var ss = System.Windows.Forms.MessageBox.Show("当前助手程序检测到升级补丁，需要升级后才能继续使用！", "程序升级",
                        System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Asterisk);

                    if (ss == System.Windows.Forms.DialogResult.OK)
                    {
                        string path = AppDomain.CurrentDomain.BaseDirectory + "\\VelsaTo.Update.exe";
                        Process.Start(path);
                        var win = (MainWindow)System.Windows.Application.Current.MainWindow;
                        win.m_isReallyExit = true;
                        win.Close();
                    }
                }
                catch (Exception e)
                {
                    System.Windows.Forms.MessageBox.Show("错误：" + e.Message, "错误", System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Exclamation);
                }
            }
        }

        protected override void OnExit(ExitEventArgs e)
        {
            window.mFun.ClearTemp();
            base.OnExit(e);            
        }


        #endregion

    }
}
