/*
 * Hosts the main shell window. The constructor puts a Home layout control into the grid and
 * registers this window with the shared command dispatcher, a MainWindowNode helper and the
 * current-user info. Forms arrive through OpenFormInTab as AvalonDock anchorables, and each form
 * is tagged with an integer counter that is later used to select or close its tab. Closing the
 * window first closes every tab, and any tab can veto through m_isCancelClose. The window then
 * either hides to the tray or shuts down, depending on m_isReallyExit, which only the tray Exit
 * handler sets.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MahApps.Metro.Controls;
using VelsaTo.infrastructure;
using VelsaTo.Pages;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using System.Windows.Interop;
using VelsaTo.Notify;
using Xceed.Wpf.AvalonDock.Layout;
using System.Web;
using VelsaTo.Pages.Project;
using VelsaTo.Pages.Project.GardeRix;
using VelsaTo.Setting;
using VelsaTo.Pages.Tools;
using VelsaTo.Common.Services;
using Newtonsoft.Json;
using VelsaTo.Common.Helpers;

namespace VelsaTo
{
    /// <summary>
    /// MainWindow.xaml 的交互逻辑
    /// </summary>
    public partial class MainWindow : MetroWindow
    {
        /// <summary>
        /// While false, closing the window hides it instead of exiting. It is set by the tray Exit
        /// handler and reset to false when a tab vetoes a real exit.
        /// </summary>
        public bool m_isReallyExit = false; //判断是否真正退出

        //是否取消关闭
        private bool m_isCancelClose = false;

        //主程序消息管道
        public CmdDispatch m_dispatch;

        //最后一次的状态
        private WindowState lastWindowState = WindowState.Normal;

        /// <summary>
        /// Gets a back reference to this window in the constructor. It handles the lookup behind
        /// the input popup and clears temporary data when the window closes.
        /// </summary>
        public MainWindowNode mFun = null;

        //Home布局控件
        private Home home;

        //上次输入的值
        private string strPreInputValue = string.Empty;

        //Main窗口构造函数
        public MainWindow()
        {
            InitializeComponent();
            home = new Home();

            //将Home控件容器添加到布局容器
            mainGrid.Children.Add(home);
            
            m_dispatch = CmdDispatch.Instance;
            m_dispatch.MainWin = this;

            mFun = new MainWindowNode();
            mFun.mainWindow = this;

            // Lets other code refresh the title after the user changes. EnsureUser marshals itself
            // to the UI thread, so this delegate may be called from any thread.
            CurrentUserInfo.instance.EnsureUerInfo = EnsureUser;
        }

        /// <summary>
        /// Window关闭
        /// </summary>
        private void Window_Closed_1(object sender, EventArgs e)
        {
            // Runs only when Closing was not cancelled: temporary data is cleared first, then the
            // application is shut down.
            mFun.ClearTemp();
            Application.Current.Shutdown(); //终止程序
        }

        //主窗口加载
        private void MainWin_Loaded_1(object sender, RoutedEventArgs e)
        {
            // The title comes from the stored BaseSetting; a null or empty value keeps the title
            // set in XAML.
            string strTitle = SettingsService.Instance.GetSetting<BaseSetting>().Title;
            if (!string.IsNullOrEmpty(strTitle))
            {
                this.Title = strTitle;
            }
            
            EnsureUser();
            this.WindowState = WindowState.Maximized;
        }

        /// <summary>
        /// Window程序关闭
        /// </summary>
        private void Window_Closing_1(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Every open tab is closed in turn before deciding whether the window itself may
            // close.
            LayoutDocumentPane ldp = home.GetMainPanel();

            //判断现存是否存存在
            if (ldp.Children.Count > 0)
            {
                // Runs backwards because a closed tab leaves Children, which would shift later
                // items into the current index. With 3 tabs, i runs 2, 1, 0, and a tab that
                // refuses to close stays without disturbing lower indices.
                for (int i = ldp.Children.Count - 1; i >= 0; i--)
                {
                    // Reset before each tab, so the flag only reflects this tab's Closing handler,
                    // which sets it when the dispatcher refuses to clear the form.
                    m_isCancelClose = false;
                    ldp.Children[i].Close();
                    // Any tab's veto cancels the close; later tabs cannot clear it.
                    if (m_isCancelClose)
                        e.Cancel = true;
                }
            }

            // Without a real exit, the close always becomes a hide to the tray, and the current
            // state is saved for restoring. Tabs were already closed above, even on this path.
            if (!m_isReallyExit)
            {
                e.Cancel = true;
                lastWindowState = WindowState;
                Hide();
            }
            else if (e.Cancel)
            {
                // A vetoed real exit is downgraded, so the next plain close hides the window
                // again.
                m_isReallyExit = false;
            }
            else
            {
                Application.Current.Shutdown();
            }
        }

        private void MyNotifyIcon_TrayContextMenuOpen_1(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// Opens settings modally, owned by this window so it stays above it.
        /// </summary>
        private void HeadMenu_Config_Click_1(object sender, RoutedEventArgs e)
        {
            //打开配置窗口
            var setting = new Setting.WinSetting();
            setting.Owner = this;
            setting.ShowDialog();
        }

        //托盘显示
        private void miShow_Click_1(object sender, RoutedEventArgs e)
        {
            // Shows the window if it is hidden, puts back the state saved when hiding if it is
            // minimized, then brings it forward.
            if (!IsVisible)
                Show();
            if (WindowState == WindowState.Minimized)
            {
                WindowState = lastWindowState;
            }
            Activate();
        }

        //托盘用户退出
        private void miExit_Click(object sender, RoutedEventArgs e)
        {
            m_isReallyExit = true;
            RunAllProjectService.CloseProjectService();
            Close();
        }

        //主窗口激活
        private void MyNotifyIcon_TrayMouseDoubleClick_1(object sender, RoutedEventArgs e)
        {
            // Toggles the window. A hidden or minimized window is shown; otherwise Close runs,
            // which hides the window to the tray unless a real exit is pending.
            if (!IsVisible || WindowState == WindowState.Minimized)
            {
                Show();
                // Restores the saved state only when the window is minimized and that state was
                // not itself Minimized; otherwise the window is maximized. For example, if it was
                // hidden while Normal, WindowState is still Normal, so the else branch maximizes
                // it.
                if (WindowState == WindowState.Minimized && lastWindowState != WindowState.Minimized)
                {
                    WindowState = lastWindowState;
                }
                else
                {
                    WindowState = WindowState.Maximized;
                }
                Activate();
            }
            else
            {
                Close();
            }
        }

        //打开输入框
        private void btnInput_Click_1(object sender, RoutedEventArgs e)
        {
            // Selecting the existing text lets a new entry replace the previous one.
            popInput.IsOpen = true;
            txtPopInput.Focus();
            txtPopInput.SelectAll();
        }

        //输入确认
        private void btnPopOK_Click_1(object sender, RoutedEventArgs e)
        {
            //判断输入的信息
            string strDJBH = txtPopInput.Text.Trim();
            // Empty input after trimming shows an error before the cursor is changed.
            if (string.IsNullOrEmpty(strDJBH))
            {
                MessageHelper.instanse.Error("扫描", "请输入要查询的字符串");
                return;
            }

            string strThisDJBH = strDJBH;
            strPreInputValue = strDJBH;

            //光标等待
            Cursor = Cursors.Wait;

            //打开窗口
            string strMsg = string.Empty;
            // DoFindAndScanYW catches its own exceptions and reports through strMsg, so the cursor
            // is always restored afterwards.
            bool blResult = DoFindAndScanYW(strThisDJBH, ref strMsg);

            if (!blResult)
            {
                MessageHelper.instanse.Error("扫描", strMsg);
            }
            Cursor = Cursors.Arrow;
        }

        //查找是否存在业务
        private bool DoFindAndScanYW(string strDJBH, ref string strMsg)
        {
            // Turns both a false result from mFun and any thrown exception into false with a
            // message, so callers only check the return value.
            try
            {
                //一个业务唯一检索
                bool blResult = mFun.CanOpenTabScanByYWH(strDJBH);
                if (!blResult)
                {
                    strMsg = mFun.LastError;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                strMsg = "检索业务出现异常：" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Wraps a form in a non-floating anchorable, adds it to the Home pane and selects it. The
        /// form's Tag receives args.Counter, which EnsureToFront and CloseTabByTabCounter match
        /// later.
        /// </summary>
        public void OpenFormInTab(OpenWinArgs args)
        {
            string strTitle = args.Title;

            ContentControl winForm = args.UI;
            if (winForm != null) winForm.Tag = args.Counter; //附加自定义整数

            LayoutAnchorable layoutContent = new LayoutAnchorable();
            layoutContent.CanFloat = false;//canFloat；

            LayoutAnchorable la = layoutContent;
            la.Title = strTitle;

            if (winForm != null)
            {
                la.Content = winForm;
            }
            else
            {
                // With no UI, the tab shows a placeholder text instead of failing.
                la.Content = "未能获取表单";
            }

            //窗口关闭事件
            la.Closing += delegate(object sender, System.ComponentModel.CancelEventArgs e)
            {
                //判断是否关闭
                if (la.Content != null)
                {
                    // The dispatcher decides whether the form for this counter may go. A false
                    // result keeps the tab open and raises m_isCancelClose, so Window_Closing
                    // cancels the window close too.
                    if (!m_dispatch.DoClear(args.Counter))
                    {
                        e.Cancel = true;
                        m_isCancelClose = true;
                    }
                }
            };

            //加入控件
            LayoutDocumentPane ldp = home.GetMainPanel();
            ldp.Children.Add(la);
            la.IsSelected = true;

            //必须激活
            EnsureToFront();

        }

        /// <summary>
        /// 把窗体置顶
        /// </summary>
        public void EnsureToFront(int iKey = -1)
        {
            // Topmost is switched on and straight off to pull the window above other windows
            // without leaving it pinned. A window that is already Topmost is left as it is.
            this.Activate();
            if (!this.Topmost)
            {
                this.Topmost = true;
                this.Topmost = false;
            }

            if (this.WindowState == System.Windows.WindowState.Minimized)
            {
                this.WindowState = WindowState.Maximized;
            }

            //当主键值不小于零时，则找到当前窗口并激活
            if (iKey >= 0)
            {
                LayoutDocumentPane ldp = home.GetMainPanel();

                // Tags are compared as strings; a tab without a ContentControl or a Tag matches none.
                LayoutAnchorable la = ldp.Children.Where(o => o is LayoutAnchorable && ((o as LayoutAnchorable).Content as ContentControl)?.Tag?.ToString() == iKey.ToString()).FirstOrDefault() as LayoutAnchorable;

                if (la != null)
                {
                    la.IsSelected = true;
                }
            }

        }

        /// <summary>
        /// Closes the first tab whose content Tag converts to iCounter, which runs that tab's
        /// Closing handler and its dispatcher check. Convert.ToInt32 maps a null Tag, or content
        /// that is not a ContentControl, to 0.
        /// </summary>
        public void CloseTabByTabCounter(int iCounter)
        {


            LayoutDocumentPane ldp = home.GetMainPanel();

            LayoutContent lc = ldp.Children.Where(
                c => Convert.ToInt32(
                    (c.Content as ContentControl)?.Tag
                ) == iCounter
            ).FirstOrDefault();

            if (lc != null)
            {
                (lc as LayoutAnchorable).Close();
            }
        }


        public bool IsBusy
        {
            get
            {
                // The gdMask overlay is the only busy state. Wait and EndWait just toggle it, so
                // calls do not nest: one EndWait clears any number of Wait calls.
                return this.gdMask.Visibility == Visibility.Visible;
            }
        }

        public void Wait()
        {
            this.gdMask.Visibility = Visibility.Visible;
        }

        public void EndWait()
        {
            this.gdMask.Visibility = Visibility.Collapsed;
        }

        public void EnsureUser()
        {
            if (!this.Dispatcher.CheckAccess())
            {
                // Re-enters synchronously on the UI thread at Send priority when called from
                // another thread.
                this.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Send, new Action(EnsureUser));
            }
            else
            {
                // Reads App.json on every call, so a missing file gives empty version fields.
                // AppUser being null selects the not-logged-in title.
                AppInfo appInfo = AppInfo.GetInstance();

                if (CurrentUserInfo.instance.AppUser == null)
                {
                    
                    this.Title = string.Format("IHAP助手v{0}.{1}  【当前用户：未登陆】",appInfo.version,appInfo.inner_version);
                }
                else
                {
                    this.Title = string.Format("IHAP助手v{0}.{1}  【当前用户：{2}】",appInfo.version,appInfo.inner_version, CurrentUserInfo.instance.AppUser.UserName);
                }
            }

        }

        private void btnTookBox_Click(object sender, RoutedEventArgs e)
        {
            // Only the first flyout is toggled; if that item is not a Flyout, the click does
            // nothing.
            var bc = this.Flyouts.Items[0] as Flyout;
            if (bc == null)
            {
                return;
            }

            bc.IsOpen = !bc.IsOpen;
        }

        /// <summary>
        /// Flyout 打开 图片转PDF
        /// </summary>
        private void FlyoutItem_ImgToPDF(object sender, MouseButtonEventArgs e)
        {
            // Each tool item opens its window modally with no owner set.
            var f = new ImageToPDF();
            f.ShowDialog();

        }

        /// <summary>
        /// Flyout 打开 数据网签
        /// </summary>
        private void FlyoutItem_JYGWQ(object sender, MouseButtonEventArgs e)
        {
            var f = new JYGWQ_DEMO();
            f.ShowDialog();
        }

        /// <summary>
        /// BJCA 签名印章
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FlyoutItem_BJCA_SIGN(object sender, MouseButtonEventArgs e)
        {
            var f = new BJCA_Sign();
            f.ShowDialog();
        }


        /// <summary>
        /// PDF转图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FlyoutItem_PDFToImg(object sender, MouseButtonEventArgs e)
        {
            var f = new PDFToImage();
            f.ShowDialog();
        }

        /// <summary>
        /// Flyout 打开 成果认证签名账号匹配
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FlyoutItem_WELSANEX_RZBD(object sender, MouseButtonEventArgs e)
        {
            Form_GWQ_WELSANEX f = new Form_GWQ_WELSANEX();
            f.ShowDialog();
        }
    }
}
