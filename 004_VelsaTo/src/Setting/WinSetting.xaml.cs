/*
 * Code-behind for the settings window. The constructor builds one SettingViewModel, binds the
 * window to it and hands the same instance to page_Specified. Saving pushes both sub-pages' values
 * in before the view model persists them. Other handlers toggle auto-start, switch the update
 * channel and launch the updater, run device test tasks synchronously and open scanner test
 * dialogs, and check the BMF start path before a BMF test run.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Controls;
using System.Windows.Input;
using MahApps.Metro.Controls;
using Microsoft.Win32;
using VelsaTo.Server.WorkTask;
using VelsaTo.Common;
using VelsaTo.Setting;
using VelsaTo.Notify;
using VelsaTo.Server.Task;
using System.Diagnostics;
using VelsaTo.Pages.Scan;
using VelsaTo.Pages.Scan.Comm;
using VelsaTo.Pages.Scan.CSMQ;
using VelsaTo.Pages.Scan.Eloam;
using VelsaTo.Pages.Scan.DocCamera;
using VelsaTo.Pages.Scan.ACMQ;
using VelsaTo.Pages.Scan.RTXScan;
using VelsaTo.Server.Project;

namespace VelsaTo.Setting
{
    /// <summary>
    /// WinSetting.xaml 的交互逻辑
    /// </summary>
    public partial class WinSetting : MetroWindow
    {
        /// <summary>
        /// Created once in the constructor and shared by the window's bindings and page_Specified.
        /// </summary>
        SettingViewModel m_viewModel = null;
        public WinSetting()
        {
            InitializeComponent();

            //绑定配置变量
            m_viewModel = new SettingViewModel();
            this.DataContext = m_viewModel;
            // page_Specified gets the same instance, so values it saves end up in what DoSave
            // persists.
            page_Specified.viewModel = m_viewModel;
        }

        private void Window_Loaded_1(object sender, RoutedEventArgs e)
        {
            // Checked and Unchecked share one handler, which reads IsChecked itself, so one method
            // covers both directions.
            cboxAutoRun.Checked += new RoutedEventHandler(cboxAutoRun_Checked_1);
            cboxAutoRun.Unchecked += new RoutedEventHandler(cboxAutoRun_Checked_1);

            AppInfo model = AppInfo.GetInstance();
            // += appends to the text the label already holds, so the version follows that existing
            // text.
            lable_vesion.Content += model.version + "." + model.inner_version;
            lable_service.Content += model.service;
           
            // The checkbox only shows the stored value here; it is written back only when the
            // update button is clicked.
            cboxBeta.IsChecked = model.beta;
        }

        private void CloseCommand(object sender, ExecutedRoutedEventArgs e)
        {
            this.Close();
        }
        private void SaveCommand(object sender, ExecutedRoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;

            // The sub-pages save first so their edits reach the view model before DoSave writes
            // it; reversing the order would persist stale values.
            page_Specified.Save();
            page_Record.Save();

            bool bRet = m_viewModel.DoSave();
            if (!bRet)
            {
                // LastError carries the view model's reason for the failed save.
                MessageHelper.instanse.Error("保存失败", m_viewModel.LastError);
            }
            else
            {
                MessageHelper.instanse.Info("配置", "保存成功！");
            }

            this.Cursor = Cursors.Arrow;
        }
        private void CheckUpdateCommand(object sender, ExecutedRoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.Cursor = Cursors.Arrow;
        }
        private void cboxAutoRun_Checked_1(object sender, RoutedEventArgs e)
        {
            string error = string.Empty;

            // Passes the new checkbox state; on failure SetAutoStart fills error through the ref
            // parameter.
            bool bRet = m_viewModel.Base.SetAutoStart(ref error, cboxAutoRun.IsChecked.Value);
            if (!bRet)
            {
                MessageHelper.instanse.Error("设置", error);
            }

        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            //提示是否退出系统
            try
            {
                AppInfo info = AppInfo.GetInstance();
                // An indeterminate (null) state counts as false.
                info.beta = cboxBeta.IsChecked ?? false;
                // Keeps everything before the first '?' and appends the flag, e.g. "a?beta=False"
                // with the box checked becomes "a?beta=True" (bool.ToString gives True/False).
                info.update = info.update.Split('?')[0] + "?beta=" + info.beta.ToString();
                // Saved before the confirmation, so the beta choice persists even if the user
                // cancels.
                info.Save();
                if (System.Windows.Forms.MessageBox.Show("当前程序会关闭，请先保存相应操作，是否继续？", "是否检测升级", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.OK)
                {
                    // Disabled so the updater cannot be started again while the app shuts down.
                    btn_updata.IsEnabled = false;
                    string exeFullPath = System.AppDomain.CurrentDomain.BaseDirectory + @"\VelsaTo.Update.exe";
                    Process.Start(exeFullPath);
                    //主窗体退出
                    var win = (MainWindow)Application.Current.MainWindow;
                    // Sets the main window's exit flag before closing it.
                    win.m_isReallyExit = true;
                    win.Close();
                }
            }
            catch (Exception err)
            {
                System.Windows.Forms.MessageBox.Show("错误：" + err.Message, "错误", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                // The error is shown to the user first, then logged.
                MyLog.Log(err);
            }
        }

        private void BtnTest_CA_Click(object sender, RoutedEventArgs e)
        {
            // Work runs on the UI thread, so the window is unresponsive until the key read
            // finishes; the result is then shown as JSON.
            IBackgroundTask task = new ReadKeyTask("");
            task.Work(null);
            MessageBox.Show(task.GetJsonResult(), "测试结果");
        }

        private void BtnTest_IDCARD_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Same synchronous pattern; the cursor is restored before the result dialog appears.
            IBackgroundTask task = new ReadCardTask("","0");
            task.Work(null);
            this.Cursor = Cursors.Arrow;
            MessageBox.Show(task.GetJsonResult(), "测试结果");
        }

        private void BtnTest_SCAN_Click(object sender, RoutedEventArgs e)
        {
            object val = combScanType.SelectedValue;
            // Dispatches on the selected item's text; each match opens a modal test dialog and
            // returns when it closes.
            switch (val.ToString())
            {
                case "良田":
                    Test_EloamScan test = new Test_EloamScan();
                    test.ShowDialog();
                    break;
                case "捷宇":
                    Test_UCJYScan test_UCJY = new Test_UCJYScan();
                    test_UCJY.ShowDialog();
                    break;
                case "通用摄像头":
                    Test_CommScan test_comm = new Test_CommScan();
                    test_comm.ShowDialog();
                    break;
                case "长沙面签":
                    TEST_CSMQScan test_cssmq = new TEST_CSMQScan();
                    test_cssmq.ShowDialog();
                    break;
                case "安成":
                    TEST_ACMQScan test_acmq = new TEST_ACMQScan();
                    test_acmq.ShowDialog();
                    break;
                case "睿拓信":
                    TEST_RTXScan test_RTXScan = new TEST_RTXScan();
                    test_RTXScan.ShowDialog();
                    break;
                default:
                    // Any other type text is reported instead of opening a dialog.
                    MessageHelper.instanse.Show("提示", "未找到类型为【" + val + "】的测试模块！");
                    break;
            }
        }
        private void btnTest_BMF_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // CheckBMFPath has already shown why the path is bad, so only the cursor needs
            // restoring.
            if (!CheckBMFPath())
            {
                this.Cursor = Cursors.Arrow;
                return;
            }
            string BuildCode = txtBLDCODE.Text;
            ServerForBMF2018 bmf = new ServerForBMF2018();
            // Runs in test mode with the build code from the text box; whatever text
            // StartBMFProcess leaves in error is shown, even when empty.
            bmf.bTest = true;
            bmf.BuildCode = BuildCode;
            string error = "";
            bmf.StartBMFProcess(ref error);
            this.Cursor = Cursors.Arrow;
            MessageBox.Show(error);

        }


        private void btnCheck_BMF_Click(object sender, RoutedEventArgs e)
        {
            CheckBMFPath();
        }

        /// <summary>
        /// Returns true only when the path is non-empty and the file exists; the two failures get
        /// different messages.
        /// </summary>
        private bool CheckBMFPath()
        {
            string path = txtBMFStartPath.Text;
            if (string.IsNullOrEmpty(path))
            {
                MessageBox.Show("请设置BMF启动路径！");
                return false;
            }
            else if (!File.Exists(path))
            {
                MessageBox.Show("没有找到启动文件，请在助手重新设置BMF启动路径！");
                return false;
            }
            return true;
        }


    }
}
