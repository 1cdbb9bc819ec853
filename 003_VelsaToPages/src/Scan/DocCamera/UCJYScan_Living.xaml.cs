/*
 * Hosts a CameraScan_JY_Detection control and closes its own tab once that control reports a
 * login. On the first Loaded event, a thread-pool task passes ConnectionID and the Node's Host to
 * SetArgs, then checks IsLogin once a second. When IsLogin turns true, work queued on the UI
 * thread minimizes and hides the main window and asks the enclosing Home to close the tab keyed by
 * WinKey. ConnectionID, Node and WinKey must be set before the control loads.
 */
using VelsaTo.Camera;
using VelsaTo.Pages.Scan.Work;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using Xceed.Wpf.AvalonDock;

namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// UCJYScan_Living.xaml 的交互逻辑
    /// </summary>
    public partial class UCJYScan_Living : UserControl
    {
        CameraScan_JY_Detection m_scan;

        #region 变量

        string m_strErrorMsg = string.Empty;

        private string m_strDJBH = "";

        private List<string> m_lsDJBHs = new List<string>();

        private ScanWork_Living m_cls = null;

        private string m_strPreCLID = string.Empty;

        private string m_strPreDJBH = string.Empty;

        /// <summary>
        /// WPF can raise Loaded more than once, for example when the control is re-added to the
        /// visual tree. This flag keeps a second polling task from starting.
        /// </summary>
        private bool m_bPollStarted = false;

        #endregion 变量

        #region 属性

        public string ConnectionID
        {
            get { return m_strDJBH; }
            set { m_strDJBH = value; }
        }

        public List<string> DJBHList
        {
            get { return m_lsDJBHs; }
            set { m_lsDJBHs = value; }
        }

        public ScanWork_Living Node { set { m_cls = value; } }

        public int WinKey { get; set; }

        #endregion 属性

        #region 初始化页面

        public UCJYScan_Living()
        {
            InitializeComponent();

            m_scan = new CameraScan_JY_Detection();
            host.Child = m_scan;
        }

        #endregion 初始化页面

        #region Dispose
        public void Dispose()
        {
            this.m_scan.Dispose();
        }
        #endregion


        #region 页面事件

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (m_bPollStarted)
                return;
            m_bPollStarted = true;
            Task.Factory.StartNew(() =>
            {
                m_scan.SetArgs(this.ConnectionID, this.m_cls.Host);
                // The loop has no cancellation and ends only when IsLogin becomes true.
                while (true)
                {
                    if (m_scan.IsLogin)
                    {
                        // Window and tab changes must run on the UI thread, so they are queued
                        // here, and the loop breaks right after so they are queued just once.
                        this.Dispatcher.BeginInvoke(new Action(() =>
                        {
                            // Requires the parent chain DockingManager, Grid, Home; in any other
                            // layout these casts throw.
                            Home h = (Home)((Grid)(((DockingManager)this.Parent).Parent)).Parent;
                            Window win = Application.Current.MainWindow;
                            win.WindowState = WindowState.Minimized;
                            win.Hide();
                            h.CloseTabByTabCounter(this.WinKey);
                        }));
                        break;
                    }
                    else
                    {
                        Thread.Sleep(1000);
                    }
                }
            });
        }



        #endregion 页面事件
    }
}
