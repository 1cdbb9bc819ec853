/*
 * A WPF viewer for one XPS file at a time. Opening a file first detaches and closes any current
 * document, so at most one XpsDocument stays open.
 */
using System.IO;
using System.Windows.Controls;
using System.Windows.Xps.Packaging;

namespace VelsaTo.Pages.Print
{
    /// <summary>
    /// XPS 文档查看（可打印）
    /// </summary>
    public partial class XpsPrint : UserControl
    {
        private XpsDocument m_doc = null;

        public XpsPrint()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 显示 XPS 文件；空文件名时关闭当前文档，释放文件以便改写
        /// </summary>
        public void OpenWordFile(string strXpsFile)
        {
            // The viewer is detached before the package is closed. For a null or empty name the
            // method stops after this cleanup, leaving the viewer empty.
            docViewer.Document = null;
            m_doc?.Close();
            m_doc = null;
            if (string.IsNullOrEmpty(strXpsFile)) return;
            m_doc = new XpsDocument(strXpsFile, FileAccess.Read);
            docViewer.Document = m_doc.GetFixedDocumentSequence();
        }
    }
}
