/*
 * Downloads files for a registration number into a per-record folder and records each saved path
 * so that DoClear can delete it; DoWork does nothing and returns true.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using System.Collections.Specialized;
using System.IO;
using System.Threading;

namespace VelsaTo.Pages.Project.ZenriTix.MianQian
{
    public class MianQianDownWorker : PrintWorkBase
    {
        public MianQianDownWorker()
        {
            // Appends to the folder inherited from PrintWorkBase; DownloadFile takes its folder
            // through a parameter of the same name, which hides this field.
            m_strFileDir += @"\Xps\MC";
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

        /// <param name="responseResult">成功则返回文件名，失败返回失败原因</param>
        public bool DownloadFile(string djbh, string clId, string m_strFileDir, string fileName, string fileType, ref string responseResult)
        {
            // Example: djbh D, clId 7, folder C:\t, name f and type pdf fetch
            // '...?djbh=D&formid=7&fileType=pdf' into C:\t\D\f.pdf, replacing any file already
            // there; the call blocks for two seconds before downloading.
            string webUri = Host + ApiUrl.XX_DownloadFile + string.Format("?djbh={0}&formid={1}&fileType={2}", djbh, clId, fileType);
            string fileFullName = fileName + "." + fileType;

            if (!Directory.Exists(Path.Combine(m_strFileDir, djbh)))
            {
                Directory.CreateDirectory(Path.Combine(m_strFileDir, djbh));
            }

            string filePath = Path.Combine(m_strFileDir, djbh, fileFullName);
            if (File.Exists(filePath))
            {
                MyIO.FileDel(filePath);
            }

            Thread.Sleep(2000);
            bool success = HttpHelper.GetFile(webUri, string.Empty, filePath);

            if (!success)
            {
                responseResult = "文件下载失败:" + HttpHelper.LastError;
                return false;
            }
            else
            {
                // Only saved files are tracked for DoClear; on failure responseResult holds the
                // error text instead of a path.
                m_lsFilesToClear.Add(filePath);
                responseResult = filePath;
                return true;
            }
        }
    }
}
