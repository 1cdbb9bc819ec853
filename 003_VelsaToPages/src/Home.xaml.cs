/*
 * Hosts the main docking layout, in which work pages sit as tabs inside mainPanel. GetMainPanel
 * hands that pane to other code, and CloseTabByTabCounter lets a page close its own tab by the
 * sequence number stored in its Tag.
 */
using System;
using System.Linq;
using System.Windows.Controls;
using Xceed.Wpf.AvalonDock.Layout;

namespace VelsaTo.Pages
{
    /// <summary>
    /// 主窗口的停靠布局：工作页面作为标签页放在 mainPanel 中，标签页的 Tag 为其序号。
    /// </summary>
    public partial class Home : UserControl
    {
        public Home()
        {
            InitializeComponent();
        }

        public LayoutDocumentPane GetMainPanel()
        {
            return mainPanel;
        }

        /// <summary>
        /// 关闭序号为 iCounter 的标签页（页面完成工作后自行关闭时调用）
        /// </summary>
        public void CloseTabByTabCounter(int iCounter)
        {
            // Takes the first child whose content is a ContentControl with a non-null Tag that
            // converts to iCounter. Children without such a Tag are skipped, and when nothing
            // matches lc is null and no tab closes.
            LayoutContent lc = mainPanel.Children.FirstOrDefault(c => (c.Content as ContentControl)?.Tag is object tag && Convert.ToInt32(tag) == iCounter);
            lc?.Close();
        }
    }
}
