/*
 * A dialog that collects one free-text answer and returns it through RangeText, which the caller
 * reads when the window closes. RangeText stays null unless Save was pressed, so null means the
 * dialog was closed without saving.
 */
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;
using VelsaTo.Pages.Tools;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    /// <summary>
    /// InquiryAnswerUI.xaml 的交互逻辑
    /// </summary>
    public partial class InquiryAnswerUI : Window
    {
        public string RangeText
        {
            get;
            private set;
        }

        public InquiryAnswerUI()
        {
            InitializeComponent();
            RangeText = null;
        }

        private void InquiryAnswer_Loaded(object sender, RoutedEventArgs e)
        {
            txtAnswer.Document.Blocks.Clear();
            txtAnswer.AppendText("");
        }

        private void Btn_Save_Click(object sender, RoutedEventArgs e)
        {
            TextRange range = new TextRange(txtAnswer.Document.ContentStart, txtAnswer.Document.ContentEnd);
            // TextRange.Text ends each paragraph with CRLF, so cutting at the last CRLF removes
            // the final paragraph's terminator. For example, paragraphs a and b give a CRLF b
            // CRLF, which becomes a CRLF b.
            RangeText = range.Text;
            //去除最后一个换行符
            int lastIndex = RangeText.LastIndexOf("\r\n");
            if (lastIndex != -1)
            {
                RangeText = RangeText.Substring(0, lastIndex);
            }

            this.Close();
        }

        private void Btn_Close_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

    }
}
