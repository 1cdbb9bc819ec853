/*
 * Runs a liveness scan session around a UCJYScan_Living control and offers server calls to upload
 * and delete scan images. PreWork builds the control, links it back to this work through Node and
 * gives it the connectionid query value. SetKeyID, UIForm and DoClear all use that control, so
 * PreWork has to run first. The upload posts file metadata plus the file itself, and the three
 * delete methods each post a key to their endpoint. All four report server-side failures as a
 * false return.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Pages.Scan.DocCamera;
using SouthCameraScan;
using System.IO;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描工作 活体检测
    /// </summary>
    public class ScanWork_Living : LivingWorkBase
    {
        /// <summary>
        /// Null until PreWork. SetKeyID and DoClear dereference it, and UIForm returns it.
        /// </summary>
        protected UCJYScan_Living ucScan = null;

        /// <summary>
        /// Keeps KeyID and the control's WinKey in step; this throws if called before PreWork.
        /// </summary>
        public override void SetKeyID(int id)
        {
            this.KeyID = id;//调用公共方法
            this.ucScan.WinKey = id;
        }
        /// <summary>
        /// 预处理工作
        /// </summary>
        public override bool PreWork()
        {
            if (this.isRunning)
            {
                // Only one session at a time; the reason goes to m_strErrorMsg and no control is
                // built.
                m_strErrorMsg = "已经在执行扫描了，一次只能开展一个扫描工作";
                return false;
            }
            ucScan = new UCJYScan_Living(); //扫描前端
            // Node gives the control a reference back to this work object.
            this.ucScan.Node = this;
            this.ucScan.ConnectionID = m_QueryColl["connectionid"];
            return true;
        }
        /// <summary>
        /// 获取扫描控件
        /// </summary>
        /// <returns></returns>
        public override System.Windows.Controls.ContentControl UIForm()
        {
            return ucScan;
        }

        /// <summary>
        /// 清理工作
        /// </summary>
        /// <returns></returns>
        public override bool DoClear()
        {
            this.ucScan.Dispose();
            base.DoClear();
            return true;
        }

        /// <summary>
        /// 设置图像信息（有文件）
        /// </summary>
        /// <param name="imgInfo"></param>
        /// <returns></returns>
        private bool SetFileImageWithFile(SouthCameraScan.ImageInfo imgInfo)
        {
            // Deletion wins over upload: an ImageInfo with DeleteFlag set is removed on the server
            // by IMGID, and its file is not sent.
            if (imgInfo.DeleteFlag)
            {
                return DelFileImageWithImgid(imgInfo.IMGID);
            }
            return SaveFileImageWithFile(imgInfo);
        }

        /// <summary>
        /// 保存文件到服务
        /// </summary>
        /// <param name="imgInfo"></param>
        /// <returns></returns>
        public bool SaveFileImageWithFile(SouthCameraScan.ImageInfo imgInfo)
        {
            string url = HttpHelper.Origin + "/api/ClientAPI/SetScanPhoto2";
            string clid = imgInfo.CLID;
            string filePath = imgInfo.FilePath;
            string djbh = imgInfo.DJBH;
            string imgid = imgInfo.IMGID;
            string xh = imgInfo.XH.ToString();
            // FileInfo.Length throws FileNotFoundException when the file is missing, so FilePath
            // must exist locally before upload.
            FileInfo fi = new System.IO.FileInfo(filePath);
            string filesize = fi.Length.ToString();
            // When IMGID is null or empty, the CLID is sent as imgid. For example, an empty IMGID
            // with CLID A1 sends imgid=A1.
            string args = "djbh=" + djbh + "&clid=" + clid + "&FilePath=" + filePath
                + "&FileSize=" + filesize + "&xh=" + xh + "&imgid=" + (string.IsNullOrEmpty(imgid) ? clid : imgid) + "&UserName=" + m_strUser + "&UserID=" + m_strUserID;
            string ret = HttpHelper.HttpPostUpLoadImageInfoWithFile(url, args, filePath);
            // An empty reply means success. Any returned text is treated as an error, and the
            // method reports false without logging it.
            if (!string.IsNullOrEmpty(ret))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 通过图片ID删除文件
        /// </summary>
        /// <param name="strIMGID"></param>
        /// <returns></returns>
        public bool DelFileImageWithImgid(string strIMGID)
        {
            string url = HttpHelper.Origin + "/api/ClientAPI/DelScanPhoto2";
            var ret = HttpHelper.PostToApi(url, new { imgid = strIMGID });
            // State 0 marks a failed request; otherwise a non-empty Result holds the server's
            // error text. Only a non-zero State with an empty Result counts as deleted.
            if (ret.State == 0)
            {
                MyLog.Log("根据图片ID删除文件错误：" + ret.Message);
                return false;
            }
            var strResult = ret.Result;
            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据图片ID删除文件错误：" + strResult);
                return false;
            }
            return true;
        }

        /// <summary>
        /// 通过文件名删除文件
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <param name="strFileName"></param>
        /// <returns></returns>
        public bool DelFileImageWithFileName(string strDJBH, string strCLID, string strFileName)
        {
            string url = HttpHelper.Origin + "/api/ClientAPI/DelScanFileByName";
            // Identifies one file by DJBH, CLID and file name, and applies the same State and
            // Result rules as the IMGID delete.
            var ret = HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = strCLID, file_name = strFileName });
            if (ret.State == 0)
            {
                MyLog.Log("根据文件名删除文件错误：" + ret.Message);
                return false;
            }
            var strResult = ret.Result;
            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据文件名删除文件错误：" + strResult);
                return false;
            }
            return true;
        }

        /// <summary>
        /// 通过材料ID删除文件
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <returns></returns>
        public bool DelFileImageWithCLID(string strDJBH, string strCLID)
        {
            string url = HttpHelper.Origin + "/api/ClientAPI/DelScanFilesByCLID";
            // Deletes by CLID within the DJBH. The error log for a non-empty Result names the
            // CLID.
            var ret = HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = strCLID });
            if (ret.State == 0)
            {
                MyLog.Log("根据clid删除文件错误：" + ret.Message);
                return false;
            }
            var strResult = ret.Result;
            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("删除服务器clid[" + strCLID + "]出错->" + strResult);
                return false;
            }
            return true;
        }
    }
}
