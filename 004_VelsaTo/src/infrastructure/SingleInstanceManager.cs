/*
 * Keeps one running copy of the WPF App by hosting it inside the Visual Basic single-instance
 * application base. The first launch builds the App, wires its startup, exit and
 * unhandled-exception handlers, and blocks in Run until the App exits. On startup the local server
 * starts when enabled and the project services are launched; on exit the server is stopped. Later
 * launches are routed to OnStartupNextInstance in the first process, which passes their first
 * command-line argument to the App and brings its window forward.
 */
using System;
using System.Windows;
using Microsoft.VisualBasic.ApplicationServices;
using System.Windows.Threading;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.Common.Services;
using VelsaTo.Notify;
using VelsaTo.Server;

namespace VelsaTo.infrastructure
{
    public class SingleInstanceManager : WindowsFormsApplicationBase
    {
        private App singleApp;
        public SingleInstanceManager()
        {
            // Makes the base route later launches to OnStartupNextInstance instead of running them
            // as separate copies.
            this.IsSingleInstance = true;

        }

        protected override bool OnStartup(Microsoft.VisualBasic.ApplicationServices.StartupEventArgs e)
        {
            try
            {
                this.singleApp = new App();

                //绑定事件
                this.singleApp.Startup += new System.Windows.StartupEventHandler(this.singleApp_Startup);
                this.singleApp.Exit += new ExitEventHandler(this.singleApp_Exit);
                this.singleApp.DispatcherUnhandledException += singleApp_DispatcherUnhandledException;

                // Run blocks here for the whole life of the WPF application.
                this.singleApp.Run();

            }
            catch (Exception ex)
            {
                MyLog.Log("启动程序出现异常", ex);
                throw ex;
            }


            // Returning false keeps the base from starting its own Windows Forms message loop,
            // since the WPF App has already run and exited by this point.
            return false;       //不启动主窗口
        }

        void singleApp_DispatcherUnhandledException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e)
        {
            MyLog.Log("启动程序出现异常", e.Exception);
            // COM errors are treated as driver problems: they are shown as a warning and marked
            // handled so the app keeps running, while other exceptions are rethrown.
            if (e.Exception is System.Runtime.InteropServices.COMException)
            {
                MessageHelper.instanse.Warning("驱动异常","请安装正确的硬件驱动！"+ e.Exception.Message);
                e.Handled = true;
            }
            else
            {
                throw e.Exception;
            }
        }


        private void singleApp_Startup(object sender, System.Windows.StartupEventArgs e)
        {
            StartupLocalServer();
        }
        private bool StartupLocalServer()
        {
            try
            {
                ServerSetting objServerSetting = SettingsService.Instance.GetSetting<ServerSetting>();
                // The server starts only when the setting asks for it and it is not already
                // running; the project services start either way, unless reading the settings
                // throws.
                if (objServerSetting.StartServer)
                {
                    var localServer = LocalServer.Instance;
                    if (!localServer.IsRunning)
                        localServer.StartServer();
                }

                RunAllProjectService.Run();

                return true;
            }
            catch (Exception ex)
            {
                DalteTia.MessageShow.WriteLog(new DalteTia.LogModule.YWMessage()
                {
                    Message = "启动本地服务出现异常：" + ex.Message,
                    DetailMsg = ex.ToString(),
                    Type = DalteTia.LogModule.消息类型.Exception
                });
                return false;
            }
        }

        private void singleApp_Exit(object sender, ExitEventArgs e)
        {
            ShutdownLocalServer();
        }

        private bool ShutdownLocalServer()
        {
            try
            {
                LocalServer.Instance.StopServer();
                return true;
            }
            catch (Exception ex)
            {
                DalteTia.MessageShow.WriteLog(new DalteTia.LogModule.YWMessage()
                {
                    Message = "关闭本地服务出现异常：" + ex.Message,
                    DetailMsg = ex.ToString(),
                    Type = DalteTia.LogModule.消息类型.Exception
                });
                return false;
            }
        }

        protected override void OnStartupNextInstance(StartupNextInstanceEventArgs eventArgs)
        {
            // A second launch before the main window exists shuts the App down with exit code 0.
            if (this.singleApp.MainWindow == null)
            {
                this.singleApp.Shutdown(0);
            }
            else
            {
                base.OnStartupNextInstance(eventArgs);

                //处理命令行参数
                if (eventArgs.CommandLine.Count > 0)
                {
                    // Only the first argument is forwarded to the App.
                    this.singleApp.Activate(eventArgs.CommandLine[0]);
                }
                else
                {
                    MyLog.Log("非首次启动，输入的字符串为空");
                }

                this.singleApp.MainWindow.Activate();
            }
        }
    }
}
