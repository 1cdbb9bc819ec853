/*
 * A modal window that runs a supplied delegate on a task and closes itself with the outcome. On
 * Loaded it shows Message, then starts Func if it is set, otherwise Action, and otherwise closes
 * at once with false. The continuation posts the result back through the Dispatcher, because
 * DialogResult can only be set on the window's thread.
 */
using MahApps.Metro.Controls;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Tools
{
    /// <summary>
    /// WinProgress.xaml 的交互逻辑
    /// </summary>
    public partial class WinProgress : System.Windows.Window
    {
        #region 属性设置

        /// <summary>
        /// 外部Action方法
        /// </summary>
        public Action Action { get; set; }

        /// <summary>
        /// 外部带返回值的方法
        /// </summary>
        public Func<bool> Func { get; set; }

        /// <summary>
        /// 进度提示信息
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// LastError
        /// </summary>
        public string LastError { get; set; }

        #endregion 属性设置

        #region 构造函数

        public WinProgress()
        {
            this.InitializeComponent();
        }
        #endregion

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            progressBar.Value = 0;
            label_msg.Content = Message;

            // Func takes precedence, so Action is ignored when both are set.
            if (Func != null)
            {
                //带返回值的Func，将返回值传出
                System.Threading.Tasks.Task.Factory.StartNew<bool>(Func)
                    .ContinueWith(t =>
                    {
                        // The result is true only when the task ran to completion and returned
                        // true. A faulted or cancelled task closes the window with false.
                        this.Dispatcher.BeginInvoke(new Action(() => { this.DialogResult = t.Status == TaskStatus.RanToCompletion && t.Result; }));
                    });
            }
            else if (Action != null)
            {
                //不带返回值的Action，执行成功设置DialogResult为true
                System.Threading.Tasks.Task.Factory.StartNew(Action)
                    .ContinueWith(t =>
                    {
                        // The HasValue check keeps a result that the Action already set itself
                        // through the Dispatcher, such as the false set by PDFToImage on failure.
                        this.Dispatcher.BeginInvoke(new Action(() => { if (!this.DialogResult.HasValue) this.DialogResult = true; }));
                    });
            }
            else
            {
                // With no delegate supplied, the window closes immediately and ShowDialog returns
                // false.
                this.DialogResult = false;
            }
        }
    }
}
