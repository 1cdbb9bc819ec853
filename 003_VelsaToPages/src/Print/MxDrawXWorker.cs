/*
 * Shows a house CAD drawing identified by the FWID query parameter. PreWork downloads the drawing
 * from the host's CAD API into the temp directory. UIForm hosts an AxMxDrawX control in a WPF tab
 * and opens the drawing on the host's first load, showing an error if opening fails. DoClear
 * deletes the download and then releases the running-type mark.
 */
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using AxMxDrawXLib;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;

namespace VelsaTo.Pages.Print
{
    /// <summary>
    /// 查看房屋 CAD 图（cmd=cad，FWID 房屋ID）：从主机下载图纸，在标签页中用 MxDraw 控件打开
    /// </summary>
    public class MxDrawXWorker : PrintWorkBase
    {
        private string m_strDwgFile;

        /// <summary>同一房屋共用一个标签页，另一房屋替换它</summary>
        protected override void ExtractQuery()
        {
            base.ExtractQuery();
            // Keys the tab by house ID instead of DJBH; a missing FWID gives an empty key.
            m_strKeyWorld = m_QueryColl["FWID"] ?? string.Empty;
        }

        public override bool PreWork()
        {
            string strFWID = m_QueryColl["FWID"];
            if (string.IsNullOrEmpty(strFWID))
            {
                m_strErrorMsg = "没有指定房屋ID(FWID)";
                return false;
            }
            // The local name is the house ID plus .dwg, so FWID 1024 is saved as temp\1024.dwg. A
            // null result means the download failed, and m_strErrorMsg says why.
            m_strDwgFile = PrintFile.Download(m_strHost, ApiUrl.CADFileByFWID, OriginQueryString, m_strFileDir, strFWID + ".dwg", out m_strErrorMsg);
            if (m_strDwgFile == null) return false;
            // Recorded so that DoClear deletes it when the tab closes.
            m_lsFilesToClear.Add(m_strDwgFile);
            return true;
        }

        public override ContentControl UIForm()
        {
            AxMxDrawX draw = new AxMxDrawX();
            WindowsFormsHost host = new WindowsFormsHost() { Child = draw };
            // MxDraw 控件创建后才接受调用：宿主首次加载时打开图纸（切换标签页再次加载时不重复打开）
            System.Windows.RoutedEventHandler open = null;
            open = (sender, e) =>
            {
                host.Loaded -= open;
                if (!draw.OpenDwgFile(m_strDwgFile))
                    MessageHelper.instanse.Error("CAD", "打开图纸[" + m_strDwgFile + "]失败");
            };
            host.Loaded += open;
            return new UserControl() { Content = host };
        }

        public override bool DoClear()
        {
            ClearUpFiles();
            return base.DoClear();
        }
    }
}
