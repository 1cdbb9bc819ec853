/*
 * Downloads XPS files for a registration into a per-registration folder under the work directory
 * and records each path so DoClear can remove them later; DoWork itself does nothing.
 */
using System.Collections.Specialized;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using System.IO;

namespace VelsaTo.Pages.Project.GalneBex.MianQian
{
    public class MianQianDownWorker : PrintWorkBase
    {

        public MianQianDownWorker()
            : base()
        {
            this.m_strFileDir += @"\Xps\MC";
            QueryString = new NameValueCollection();
            // Files come from the server the calling page came from.
            Host = HttpHelper.Origin;
        }
       
        public override bool DoClear()
        {
            ClearUpFiles();
            base.DoClear();
            return true;
        }

        public override bool DoWork()
        {
            return true;
        }
        /// <summary>
        /// 下载XPS
        /// </summary>
        /// <param name="djbh"></param>
        /// <param name="clId"></param>
        /// <returns></returns>
        public string DownloadFile(string djbh, string clId)
        {
            string url = Host + ApiUrl.CS_MC_GetXPS + "?djbh="+djbh+"&formid=" + clId;
            string filenName = clId + ".xps";
            // Files land at <dir>\Xps\MC\<djbh>\<clId>.xps, so the same form for the same
            // registration always goes to one path.
            string filePath = Path.Combine(m_strFileDir, djbh, filenName);
            // If the download fails a wait notice is shown, yet the path is still recorded for
            // clearing and returned.
            if (!HttpHelper.GetFile(url, string.Empty, filePath))
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("提示", "签章材料正在获取中，请稍后...", VelsaTo.Notify.NotificationImage.INFO);
            }
            m_lsFilesToClear.Add(filePath);
            return filePath;
        }
    }
}
