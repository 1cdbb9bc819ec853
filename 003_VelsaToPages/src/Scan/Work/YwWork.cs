/*
 * Talks to the server for one scan business identified by DJBH. It loads the list of received
 * materials as a DataView, downloads the stored images of one material into a local folder as
 * ImageInfo entries, uploads new images with their metadata, deletes images by IMGID, file name or
 * CLID, and removes the local folders for the DJBH. The creating scan work sets the query
 * collection, DJBH and user fields before these calls. Failures either throw ApplicationException
 * (material list), leave a message in ErrorMsg and return null (downloads), or return false
 * (uploads and deletes).
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using SouthCameraScan;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Collections.Specialized;
using VelsaTo.Notify;

namespace VelsaTo.Pages.Scan.Work
{
    public class YwWork
    {
        public int KeyID;
        /// <summary>
        /// The user name and ID are sent as UserName and UserID with each upload.
        /// </summary>
        public string m_strUser;
        public string m_strUserID;
        /// <summary>
        /// GetFileImages sets this when it returns null after a failed request or an exception,
        /// holding the server message or the exception text. Nothing here resets it on success.
        /// </summary>
        public string ErrorMsg;//产出结果
        //透传所有收件参数
        public NameValueCollection m_QueryColl { get; set; }

        //单件标识
        public string DJBH { get; set; }

        //批量样品单件标识列表
        public List<string> DJBHList { get; set; }

        /// <summary>
        /// Keeps a reference to the caller's collection, so later changes to it are visible here.
        /// </summary>
        public YwWork(NameValueCollection query)
        {
            m_QueryColl = query;
        }

        /// <summary>
        /// 刷新数据
        /// </summary>
        /// <returns>返回数据表</returns>
        private DataView RefrashData()
        {
            return GetSJCL();
        }
        /// <summary>
        /// 获得收件材料
        /// </summary>
        /// <returns></returns>
        public virtual DataView GetSJCL()
        {
            // ywlx defaults to 0 when the query has none or it is empty. For example, DJBH X1 with
            // no ywlx requests ?djbh=X1&ywlx=0.
            string url = HttpHelper.Origin + ApiUrl.GetSJCL + "?djbh=" + this.DJBH + "&ywlx=" + (string.IsNullOrEmpty(m_QueryColl["ywlx"]) ? "0" : m_QueryColl["ywlx"]);
            var ret = HttpHelper.Get(url);
            if (ret.State == 0)
            {
                throw new ApplicationException("收件材料加载出错：" + ret.Message);
            }
            var strXml = ret.Result;
            System.IO.StringReader strReader = new StringReader(strXml);
            System.Data.DataSet dStest = new DataSet();
            // A reply that neither starts with < nor reaches 20 characters is taken as error text
            // from the server and thrown; anything else goes to the XML parser.
            if (!strXml.StartsWith("<") && strXml.Length < 20)
            {
                throw new ApplicationException("收件材料加载出错：" + strXml);
            }
            // DTD processing is prohibited and no resolver is set, so parsing fetches no external
            // entities or documents.
            dStest.ReadXml(System.Xml.XmlReader.Create(strReader, new System.Xml.XmlReaderSettings { DtdProcessing = System.Xml.DtdProcessing.Prohibit, XmlResolver = null }), XmlReadMode.Auto);
            strReader.Close();
            strReader.Dispose();
            // The first table of the parsed data set becomes the result. AcceptChanges marks the
            // loaded rows as unchanged before the default view is returned.
            System.Data.DataTable dt = dStest.Tables[0];
            dt.AcceptChanges();
            return dt.DefaultView;
        }

        /// <summary>
        /// 填充本地图片信息集合
        /// </summary>
        /// <param name="strDir">图片本地保存位置</param>
        /// <param name="strDJBH">单件标识</param>
        /// <param name="clid">材料标识</param>
        /// <returns></returns>
        public virtual List<ImageInfo> GetFileImages(string strDir, string strDJBH, string clid)
        {
            try
            {
                string url = HttpHelper.Origin + ApiUrl.GetScanFileList;
                // State 0 means the request failed: the message goes to ErrorMsg and the caller
                // gets null.
                var ret = HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = clid });
                if (ret.State == 0)
                {
                    ErrorMsg = ret.Message;
                    return null;
                }
                var strXml = ret.Result;
                // An empty reply skips this block and ends with null, the same value used for
                // failures.
                if (!string.IsNullOrEmpty(strXml))
                {
                    System.Data.DataSet dStest = new DataSet();
                    System.IO.StringReader strReader = new System.IO.StringReader(strXml);
                    dStest.ReadXml(System.Xml.XmlReader.Create(strReader, new System.Xml.XmlReaderSettings { DtdProcessing = System.Xml.DtdProcessing.Prohibit, XmlResolver = null }), XmlReadMode.Auto);
                    strReader.Close();
                    strReader.Dispose();
                    // XML with no table gives an empty list rather than null.
                    if (dStest.Tables.Count == 0) return new List<ImageInfo>();
                    System.Data.DataTable dt = dStest.Tables[0];
                    dt.AcceptChanges();
                    var listImages = new List<ImageInfo>();
                    if (dt.Rows.Count > 0)
                    {
                        string url2 = HttpHelper.Origin + ApiUrl.GetScanFile;
                        string imgid = string.Empty;
                        string localFileName = string.Empty;
                        string fn = string.Empty;
                        foreach (DataRow dr in dt.Rows)
                        {
                            imgid = dr["imgid"].ToString();
                            fn = dr["file_name"].ToString();
                            //获得本地图片文件名
                            localFileName = Path.Combine(strDir, fn);
                            if (!IsInsideDirectory(strDir, localFileName))
                            {
                                MyLog.Log("文件名无效：" + fn);
                                continue;
                            }
                            // Extensions are lower-cased before comparison, so IMG.JPG qualifies;
                            // other file types are skipped without a message.
                            string ext = Path.GetExtension(localFileName).ToLower();
                            if (ext == ".jpg" || ext == ".bmp" || ext == ".jpeg" || ext == ".tif" || ext == ".png" || ext == ".pdf")
                            {
                                //下载图片到本地目录
                                bool retgf = HttpHelper.GetFile(url2, "imgid=" + imgid, localFileName);
                                // A failed download shows a warning with HttpHelper.LastError and
                                // the file name, then continues, so the list can be shorter than
                                // the server's list.
                                if (!retgf)
                                {
                                    MessageHelper.instanse.Warning("失败", HttpHelper.LastError + "【" + fn + "】");
                                    continue;
                                }
                                // int.Parse throws on a missing or non-numeric xh. The catch below
                                // then turns the whole call into a null result with ErrorMsg set.
                                // Downloaded entries start with NeedUpLoad false.
                                ImageInfo imgInfo = new ImageInfo { DJBH = strDJBH, CLID = clid, NeedUpLoad = false, FilePath = localFileName, IMGID = imgid, XH = int.Parse(dr["xh"].ToString()) };
                                listImages.Add(imgInfo);
                            }
                        }
                    }
                    return listImages;
                }
            }
            catch (Exception ex)
            {
                ErrorMsg = "下载文件出现错误:" + ex.Message;
            }
            return null;
        }

        /// <summary>
        /// 判断路径是否位于指定目录内
        /// </summary>
        private static bool IsInsideDirectory(string baseDir, string path)
        {
            // Both paths are made absolute, an empty baseDir means the current directory, and root
            // gets a trailing separator. That separator stops C:\Scan from matching
            // C:\Scan2\a.jpg, and the comparison ignores case.
            string root = Path.GetFullPath(string.IsNullOrEmpty(baseDir) ? "." : baseDir);
            if (!root.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                root += Path.DirectorySeparatorChar;
            }
            string full = Path.GetFullPath(path);
            return full.StartsWith(root, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// 设置图像信息（有文件）
        /// </summary>
        /// <param name="imgInfo"></param>
        /// <returns></returns>
        private bool SetFileImageWithFile(ImageInfo imgInfo)
        {
            // Deletion wins over upload: a flagged ImageInfo is removed on the server by IMGID,
            // and its file is not sent.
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
        public bool SaveFileImageWithFile(ImageInfo imgInfo)
        {
            string url = HttpHelper.Origin + ApiUrl.SaveScanFile;
            string clid = imgInfo.CLID;
            string filePath = imgInfo.FilePath;
            string djbh = imgInfo.DJBH;
            // A missing IMGID is replaced by a new GUID in N format (32 hex digits, no hyphens).
            // It is written back into imgInfo, so the caller keeps the id that was sent.
            if (string.IsNullOrEmpty(imgInfo.IMGID)) imgInfo.IMGID = Guid.NewGuid().ToString("N");
            string imgid = imgInfo.IMGID;
            string xh = imgInfo.XH.ToString();
            // FileInfo.Length throws FileNotFoundException when the file is missing, so FilePath
            // must exist locally.
            FileInfo fi = new System.IO.FileInfo(filePath);
            string filesize = fi.Length.ToString();
            string args = "djbh=" + djbh + "&clid=" + clid + "&FilePath=" + filePath
                + "&FileSize=" + filesize + "&xh=" + xh + "&imgid=" + imgid + "&UserName=" + m_strUser + "&UserID=" + m_strUserID;
            string ret = HttpHelper.HttpPostUpLoadImageInfoWithFile(url, args, filePath);
            // An empty reply means success. Any returned text is logged and shown to the user as
            // an upload error, and the method returns false.
            if (!string.IsNullOrEmpty(ret))
            {
                MyLog.Log(ret);
                MessageHelper.instanse.Error("上传失败", ret);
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
            string url = HttpHelper.Origin + ApiUrl.DelScanFile;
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
            string url = HttpHelper.Origin + ApiUrl.DelScanFileByName;
            // Identifies one file by DJBH, CLID and file name, with the same State and Result
            // rules as the IMGID delete.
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
            string url = HttpHelper.Origin + ApiUrl.DelScanFilesByCLID;
            var ret = HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = strCLID });
            if (ret.State == 0)
            {
                MyLog.Log("根据clid删除文件错误：" + ret.Message);
                return false;
            }
            var strResult = ret.Result;
            // Here a non-empty Result returns false without writing a log entry.
            if (!string.IsNullOrEmpty(strResult))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// 清理下载的文件
        /// </summary>
        public void Clear()
        {
            try
            {
                // Removes the ScanTemp and temp folders for this DJBH under the application base
                // directory, including their contents. A missing folder is skipped, and any IO
                // error is logged instead of thrown.
                string tempDirctory = System.AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + DJBH;
                if (System.IO.Directory.Exists(tempDirctory))
                {
                    System.IO.Directory.Delete(tempDirctory, true);
                }
                tempDirctory = System.AppDomain.CurrentDomain.BaseDirectory + "\\temp\\" + DJBH;
                if (System.IO.Directory.Exists(tempDirctory))
                {
                    System.IO.Directory.Delete(tempDirctory, true);
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
            }
        }

    }
}
