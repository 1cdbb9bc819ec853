/*
 * Modal progress dialog that, once loaded, runs a caller-supplied action on a background task. The
 * action must close the dialog by setting DialogResult on the UI thread, and ShowDialog then
 * returns that value. With no action set, the dialog closes at once with false.
 */
using System;
using System.Threading.Tasks;
using System.Windows;

namespace VelsaTo.Pages.Upload.Page
{
    /// <summary>
    /// Progress_DJSJ.xaml 的交互逻辑
    /// </summary>
    public partial class Progress_DJSJ : Window
    {
        public Action action { get; set; }

        public string Message { get; set; }

        public Progress_DJSJ()
        {
            InitializeComponent();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            progressBar.Value = 0;
            label_msg.Content = Message;

            if (action == null)
            { 
                this.DialogResult = false;
                return;
            }

            Task.Factory.StartNew(this.action);
            
        }
    }
}
