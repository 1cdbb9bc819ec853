/*
 * Lets the user type a free-text answer in a rich text box and hands it back through RangeText.
 * Save stores the text and closes the window, while any other way of closing leaves RangeText
 * null, so the caller can tell the two apart.
 */
using System;
using System.Windows;
using System.Windows.Annotations;
using System.Windows.Controls;
using System.Windows.Documents;

namespace VelsaTo.Pages.Project.ZenriTix.MianQian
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
            RangeText = null;
        }

        private void InquiryAnswer_Loaded(object sender, RoutedEventArgs e)
        {
            this.txtAnswer.Document.Blocks.Clear();
            this.txtAnswer.AppendText("");
        }
        private void Btn_Save_Click(object sender, RoutedEventArgs e)
        {
            TextRange textRange = new TextRange(this.txtAnswer.Document.ContentStart, this.txtAnswer.Document.ContentEnd);
            RangeText = textRange.Text;
            // A FlowDocument's text ends with a paragraph break, so everything from the last
            // "\r\n" is cut: "a\r\nb\r\n" becomes "a\r\nb".
            int nPos = RangeText.LastIndexOf("\r\n");
            if (nPos != -1)
                RangeText = RangeText.Substring(0, nPos);
            this.Close();
        }
        private void Btn_Close_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }
    }
}
