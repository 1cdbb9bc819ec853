/*
 * Collects a free-text answer in a rich text box and hands it back through RangeText. Pressing
 * save copies the document text, trims its final line break and closes the window. Closing any
 * other way leaves RangeText null, which the caller reads as no answer.
 */
using VelsaTo.Common;
using VelsaTo.Common.Windows;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.GalneBex.MianQian.Serivces;
using VelsaTo.Server;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Threading;


namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    /// <summary>
    /// InquiryAnswerUI.xaml 的交互逻辑
    /// </summary>
    public partial class InquiryAnswerUI : Window
    {
        public string RangeText { get; private set; }
        public InquiryAnswerUI()
        {
            InitializeComponent();
            this.RangeText = null;
        }

        private void InquiryAnswer_Loaded(object sender, RoutedEventArgs e)
        {
            this.txtAnswer.Document.Blocks.Clear();
            this.txtAnswer.AppendText("");
        }

        private void btnToSave(object sender, RoutedEventArgs e)
        {
            TextRange lText = new TextRange(this.txtAnswer.Document.ContentStart, this.txtAnswer.Document.ContentEnd);
            this.RangeText = lText.Text;
            // The document's text ends with a line break, so cutting at the last "\r\n" drops it:
            // "yes\r\n" becomes "yes", while "a\r\nb\r\n" keeps its inner break as "a\r\nb".
            var indexstr = this.RangeText.LastIndexOf("\r\n");
            if(indexstr != -1)
                this.RangeText = this.RangeText.Substring(0, indexstr);

            this.Close();

        }
        private void btnToClose(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
