/*
 * Prints a Cell report named by the CellName query parameter. PreWork downloads the .cll file from
 * the calling host into the temp directory and records it for deletion. UIForm hosts an AxCell
 * control in a WPF tab and opens and prints the file on the host's first load. DoClear deletes the
 * downloaded file before releasing the running-type mark.
 */
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using AxCELL50Lib;
using SolvaBex;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;

namespace VelsaTo.Pages.Print
{
    /// <summary>
    /// 打印 Cell 报表（cmd=print，CellName/FILE 为 .cll）：从主机下载报表，在标签页中打开并打印
    /// </summary>
    public class CllPrintWorker : PrintWorkBase
    {
        private string m_strCllFile;

        /// <summary>同一报表共用一个标签页，另一报表替换它</summary>
        protected override void ExtractQuery()
        {
            base.ExtractQuery();
            // Replaces the DJBH key set by the base, so tabs are keyed by report name; a missing
            // CellName gives an empty key.
            m_strKeyWorld = m_QueryColl["CellName"] ?? string.Empty;
        }

        public override bool PreWork()
        {
            string strCellName = m_QueryColl["CellName"];
            if (string.IsNullOrEmpty(strCellName))
            {
                m_strErrorMsg = "没有指定要打印的报表文件";
                return false;
            }
            // On failure Download returns null and puts the reason into m_strErrorMsg, which is
            // readable through ErrorMsg.
            m_strCllFile = PrintFile.Download(m_strHost, ApiUrl.CllFile, OriginQueryString, m_strFileDir, strCellName, out m_strErrorMsg);
            if (m_strCllFile == null) return false;
            m_lsFilesToClear.Add(m_strCllFile);
            return true;
        }

        public override ContentControl UIForm()
        {
            AxCell cell = new AxCell();
            WindowsFormsHost host = new WindowsFormsHost() { Child = cell };
            // Cell 控件创建后才接受调用：宿主首次加载时打开并打印（切换标签页再次加载时不重复打印）
            System.Windows.RoutedEventHandler print = null;
            print = (sender, e) =>
            {
                host.Loaded -= print;
                // IsAskSave is set to false before the file is opened.
                CellOperation operation = new CellOperation() { IsAskSave = false };
                operation.MyCell = cell;
                if (operation.FileOpen(m_strCllFile))
                    operation.FilePrint();
                else
                    MessageHelper.instanse.Error("打印", "打开报表出错：" + operation.LastError);
            };
            host.Loaded += print;
            return new UserControl() { Content = host };
        }

        public override bool DoClear()
        {
            // Files are deleted before base.DoClear removes this type from the running set.
            ClearUpFiles();
            return base.DoClear();
        }
    }
}
