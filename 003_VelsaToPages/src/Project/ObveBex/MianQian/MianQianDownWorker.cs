/*
 * Downloads server-held files for one DJBH into a local folder and adds each saved path to
 * m_lsFilesToClear. The constructor points Host at HttpHelper.Origin and appends a subfolder to
 * the base directory. DoClear calls ClearUpFiles before the base clear, and DoWork does nothing
 * and returns true.
 */
using VelsaTo.Common.Helpers;
using VelsaTo.Pages.Project.ObveBex.MianQian.Serivces;

namespace VelsaTo.Pages.Project.ObveBex.MianQian
{
    public class MianQianDownWorker : PrintWorkBase
    {
        public MianQianDownWorker()
        {
            m_strFileDir += "\\Xps\\MC";
            this.QueryString = new System.Collections.Specialized.NameValueCollection();
            // Files come from the server the calling page came from.
            Host = HttpHelper.Origin;
        }

        /// <summary>
        /// 做点什么清除一下
        /// </summary>
        /// <returns></returns>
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
        /// 下载文档
        /// </summary>
        /// <param name="djbh"></param>
        /// <param name="clId"></param>
        /// <param name="m_strFileDir"></param>
        /// <param name="fileName"></param>
        /// <param name="fileType"></param>
        /// <param name="responseResult"></param>
        /// <returns></returns>
        public bool DownloadFile(string djbh, string clId, string m_strFileDir, string fileName, string fileType, ref string responseResult)
        {
            // The directory used here is the m_strFileDir parameter, which hides the field set in
            // the constructor. Files land in dir\djbh\fileName.fileType, so djbh A1, fileName f
            // and fileType pdf give dir\A1\f.pdf.
            string url = Host + ApiUrl.DownloadFile + $"?djbh={djbh}&formid={clId}&fileType={fileType}";

            string downFilename = fileName + "." + fileType;
            if (!System.IO.Directory.Exists(System.IO.Path.Combine(m_strFileDir, djbh)))
            {
                System.IO.Directory.CreateDirectory(System.IO.Path.Combine(m_strFileDir, djbh));
            }
            string savePath = System.IO.Path.Combine(m_strFileDir, djbh, downFilename);
            if (System.IO.File.Exists(savePath))
            {
                MyIO.FileDel(savePath);
            }
            System.Threading.Thread.Sleep(2000);

            // On failure, HttpHelper.LastError goes back through responseResult and the path is
            // not registered. On success, responseResult carries the saved path.
            bool resResult = HttpHelper.GetFile(url, string.Empty, savePath);
            if (!resResult)
            {
                responseResult = "文件下载失败:" + HttpHelper.LastError;
                return false;
            }

            //清除下载的文件
            m_lsFilesToClear.Add(savePath);

            responseResult = savePath;
            return true;
        }



    }
}
