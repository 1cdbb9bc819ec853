/*
 * Shows a short-lived, colored toast in the bottom-right corner of the screen and logs the same
 * text. Show writes the log line on the calling thread, then queues Popup onto the WPF dispatcher.
 * Popup builds a borderless, non-activating window that closes when clicked or after ShowSeconds.
 * The enum's extra names share values with the main kinds, so they pick the same color.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Threading;
using VelsaTo.Common;

namespace VelsaTo.Notify
{
    /// <summary>
    /// 提示的种类；其他写法是同一种类的别名
    /// </summary>
    public enum NotificationImage
    {
        Info,
        Success,
        Warning,
        Error,
        Notification,
        Tips,
        INFO = Info,
        Information = Info,
        information = Info,
        warning = Warning,
        ERROR = Error,
        Erro = Error,
        error = Error
    }

    /// <summary>
    /// 屏幕右下角的提示，几秒后自行关闭；同时写入日志
    /// </summary>
    public class MessageHelper
    {
        public static MessageHelper instanse { get; } = new MessageHelper();

        private const int ShowSeconds = 4;

        private MessageHelper() { }

        public void Info(string strTitle, string strMsg) => Show(strTitle, strMsg, NotificationImage.Info);

        public void Warning(string strTitle, string strMsg) => Show(strTitle, strMsg, NotificationImage.Warning);

        public void Error(string strTitle, string strMsg) => Show(strTitle, strMsg, NotificationImage.Error);

        public void Show(string strTitle, string strMsg, NotificationImage image = NotificationImage.Info)
        {
            MyLog.Log(string.Format("[{0}] {1}：{2}", image, strTitle, strMsg));
            // With no running WPF Application, only the log entry is written. BeginInvoke lets
            // callers on worker threads show toasts without blocking.
            Application.Current?.Dispatcher.BeginInvoke(new Action(() => Popup(strTitle, strMsg, image)));
        }

        private void Popup(string strTitle, string strMsg, NotificationImage image)
        {
            // Error is Firebrick, Warning DarkOrange and Success SeaGreen. Info, Notification,
            // Tips and every alias of Info fall back to SteelBlue.
            Brush brush = image == NotificationImage.Error ? Brushes.Firebrick
                : image == NotificationImage.Warning ? Brushes.DarkOrange
                : image == NotificationImage.Success ? Brushes.SeaGreen : Brushes.SteelBlue;
            var panel = new StackPanel { Margin = new Thickness(12) };
            panel.Children.Add(new TextBlock { Text = strTitle, FontWeight = FontWeights.Bold, Foreground = Brushes.White });
            panel.Children.Add(new TextBlock { Text = strMsg, TextWrapping = TextWrapping.Wrap, Foreground = Brushes.White, Margin = new Thickness(0, 6, 0, 0) });
            var win = new Window
            {
                Title = strTitle, Content = panel, Background = brush, Width = 320, SizeToContent = SizeToContent.Height,
                WindowStyle = WindowStyle.None, ResizeMode = ResizeMode.NoResize, ShowInTaskbar = false, Topmost = true, ShowActivated = false
            };
            // The position is set in Loaded because ActualWidth and ActualHeight are known only
            // after SizeToContent has measured the text. For example, a 1920x1040 work area and a
            // 320x90 window give Left 1590 and Top 940.
            win.Loaded += (s, e) =>
            {
                win.Left = SystemParameters.WorkArea.Right - win.ActualWidth - 10;
                win.Top = SystemParameters.WorkArea.Bottom - win.ActualHeight - 10;
            };
            win.MouseLeftButtonUp += (s, e) => win.Close();
            var timer = new DispatcherTimer { Interval = TimeSpan.FromSeconds(ShowSeconds) };
            timer.Tick += (s, e) => { timer.Stop(); win.Close(); };
            win.Show();
            timer.Start();
        }
    }
}
