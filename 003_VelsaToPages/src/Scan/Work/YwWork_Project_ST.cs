/*
 * Talks to the scan-material web API for ROOM and XKZ requests. It loads the material list as a
 * DataView, downloads a material's existing images into a local folder as ImageInfo records,
 * uploads new or changed images, and deletes images by image ID, file name or material ID. Host
 * supplies the server base and QueryString the request parameters. The QueryString "type" key
 * picks the endpoint, so both must be set before any call that reads them. Failures surface three
 * ways: GetSJCL throws, GetFileImages returns null and sets ErrorMsg, and the save and delete
 * methods log and return false.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Windows.Forms;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using Newtonsoft.Json;
using SouthCameraScan;

namespace VelsaTo.Pages.Scan.Work
{
    /// <summary>
    /// 扫描，插入图片数据库表
    /// 扫描时，先修改状态为待上传
    /// </summary>
    public class YwWork_Project_ST
    {
        #region 字段
        public int KeyID;
        public string m_strUser;
        public string m_strUserID;
        /// <summary>
        /// Set by GetFileImages when it returns null after a failed call or an exception.
        /// </summary>
        public string ErrorMsg;
        #endregion

        #region 字段属性
        public string LastError { get; private set; }

        public string Token { get; set; }
        /// <summary>
        /// 窗口传过来的材料ID
        /// </summary>
        public string CurClid { get; set; }
        /// <summary>
        ///本次窗口传递过来的参数
        /// </summary>
        public NameValueCollection QueryString { get; set; }

        public string Host { get; set; }
        public string DJBH { get; set; }
        public List<string> DJBHList { get; set; }

        #endregion
        /// <summary>
        /// 刷新界面数据
        /// </summary>
        private DataView RefrashData()
        {
            // Only delegates, so every refresh makes a fresh GET and builds a new DataView.
            return this.GetSJCL();
        }
        #region 材料基础信息
        /// <summary>
        /// 获取收件材料
        /// </summary>
        /// <returns></returns>
        public virtual DataView GetSJCL()
        {
            string strUrl = Host;
            // Only ROOM and XKZ append an endpoint path; the whole QueryString is forwarded as the
            // query, so every parameter the window passed reaches the server.
            switch (QueryString["type"])
            {
                case "ROOM":
                    strUrl += ApiUrl.ST_ROOM_GETSJCL + "?" + MyString.CollectionToUrlString(QueryString);
                    break;
                case "XKZ":
                    strUrl += ApiUrl.ST_XKZ_GETSJCL + "?" + MyString.CollectionToUrlString(QueryString);
                    break;
            }

            ResponseResult result = HttpHelper.Get(strUrl);
            // State 0 marks a failed call; callers must catch the ApplicationException.
            if (result.State == 0)
            {
                //加载出错
                throw new ApplicationException(result.Message);
            }
            // The body is a JSON table; AcceptChanges marks the loaded rows unchanged so the view
            // starts with no pending edits.
            var dt = JsonConvert.DeserializeObject<DataTable>(result.Result);
            dt.AcceptChanges();
            return dt.DefaultView;
        }
        #endregion
        #region 文件/图片
        /// <summary>
        /// 从服务器上获取图片文件列表并创建文件
        /// </summary>
        /// <param name="strDir"></param>
        /// <param name="strDJBH"></param>
        /// <param name="clid"></param>
        /// <returns></returns>
        public virtual List<ImageInfo> GetFileImages(string strDir, string strDJBH, string clid)
        {
            try
            {
                ResponseResult result = null;

                string strUrl = Host;
                // XKZ reads the list with a GET keyed only by clid; every other type POSTs both
                // djbh and clid.
                switch (QueryString["type"])
                {
                    case "XKZ":
                        strUrl += ApiUrl.ST_XKZ_GETFILELIST + "?clid=" + clid;
                        result = HttpHelper.Get(strUrl);
                        break;
                    default:
                        strUrl += ApiUrl.GetScanFileList;
                        result = HttpHelper.PostToApi(strUrl, new { djbh = strDJBH, clid = clid });
                        break;
                }
                if (result.State == 0)
                {
                    ErrorMsg = result.Message;
                    return null;
                }
                //解析
                string strResult = result.Result;
                // An empty body falls through to return null without setting ErrorMsg, while an
                // XML body with no table yields an empty list, so callers can tell "nothing
                // returned" from "no files".
                if (!string.IsNullOrEmpty(strResult))
                {
                    DataSet ds = new DataSet();
                    StringReader strReader = new StringReader(strResult);
                    ds.ReadXml(strReader, XmlReadMode.Auto);
                    strReader.Close();
                    strReader.Dispose();
                    if (ds.Tables.Count == 0) return new List<ImageInfo>();
                    DataTable dt = ds.Tables[0];
                    dt.AcceptChanges();
                    List<ImageInfo> imgInfos = new List<ImageInfo>();
                    if (dt.Rows.Count > 0)
                    {
                        string strFileURL = Host + ApiUrl.GetScanFile;
                        string IMGID = string.Empty;
                        string FilePath = string.Empty;
                        string FileName = string.Empty;

                        foreach (DataRow row2 in dt.Rows)
                        {
                            IMGID = row2["imgid"].ToString();
                            // GetFileName drops any directory part of the server's file_name, so a
                            // row such as a/b/p1.jpg is saved as p1.jpg directly in strDir.
                            FileName = Path.GetFileName(row2["file_name"].ToString());
                            FilePath = Path.Combine(strDir, FileName);
                            string strEx = Path.GetExtension(FilePath).ToLower();
                            // Only these image extensions are downloaded, and other rows are
                            // skipped silently; the extension is lower-cased first, so P1.JPG
                            // qualifies.
                            if (strEx == ".jpg" || strEx == ".bmp" || strEx == ".jpeg" || strEx == ".tif" || strEx == ".png")
                            {
                                bool bFlag = HttpHelper.GetFile(strFileURL, "imgid=" + IMGID, FilePath);
                                if (!bFlag)
                                {
                                    // A failed download warns and skips that row, so the returned
                                    // list can be shorter than the table.
                                    MessageHelper.instanse.Warning("失败", HttpHelper.LastError + "【" + FileName + "】");
                                    continue;
                                }
                                // NeedUpLoad is false because these files came from the server. XH
                                // goes through int.Parse, so a non-numeric xh throws into the
                                // catch and the whole call returns null, discarding files already
                                // collected.
                                var imgInfo = new ImageInfo()
                                {
                                    DJBH = strDJBH,
                                    CLID = clid,
                                    NeedUpLoad = false,//不需要上传到服务器
                                    FilePath = FilePath,
                                    IMGID = IMGID,
                                    XH = int.Parse(row2["xh"].ToString())
                                };
                                imgInfos.Add(imgInfo);
                            }
                        }
                    }
                    return imgInfos;
                }
            }
            catch (Exception ex)
            {
                this.ErrorMsg = "下载文件出现错误:" + ex.Message;
            }
            return null;
        }
        /// <summary>
        /// 增加编辑删除文件(与数据库对应)
        /// </summary>
        /// <param name="imgInfo"></param>
        /// <returns></returns>
        private bool SetFileImageWithFile(ImageInfo imgInfo)
        {
            // DeleteFlag takes precedence: a flagged image is removed by IMGID and never uploaded.
            if (imgInfo.DeleteFlag)
            {
                return this.DelFileImageWithImgid(imgInfo.IMGID);
            }
            return this.SaveFileImageWithFile(imgInfo);
        }
        /// <summary>
        /// 保存（上传文件+接口），修改数据库中的图片数据
        /// </summary>
        public bool SaveFileImageWithFile(ImageInfo imgInfo)
        {
            string strURL = Host;
            switch (QueryString["type"])
            {
                case "ROOM":
                    strURL += ApiUrl.ST_ROOM_SAVESJCL;
                    break;
                case "XKZ":
                    strURL += ApiUrl.ST_XKZ_SAVESJCL;
                    break;
            }

            string clid = imgInfo.CLID;
            string FilePath = imgInfo.FilePath;
            string djbh = imgInfo.DJBH;
            // A new image gets a 32-character hex GUID written back onto imgInfo, so the caller
            // holds the same ID the server received.
            if (string.IsNullOrEmpty(imgInfo.IMGID))
            {
                imgInfo.IMGID = Guid.NewGuid().ToString("N");
            }
            string imgid = imgInfo.IMGID;
            string xh = imgInfo.XH.ToString();
            // FileInfo.Length throws if FilePath no longer exists, and nothing here catches it.
            FileInfo fileInfo = new FileInfo(FilePath);
            string fileSize = fileInfo.Length.ToString();

            // Appends clid, FilePath, FileSize, xh and imgid to the forwarded QueryString
            // parameters; e.g. a 20480-byte file with XH 3 adds &FileSize=20480&xh=3.
            string postRequest = MyString.CollectionToUrlString(QueryString) + "&clid=" + clid + "&FilePath=" + FilePath + "&FileSize=" + fileSize + "&xh=" + xh + "&imgid=" + imgid;

            string msg = HttpHelper.HttpPostUpLoadImageInfoWithFile(strURL, postRequest, FilePath);
            // The upload helper returns an empty string on success; any text is the error, which
            // is logged and shown.
            if (!string.IsNullOrEmpty(msg))
            {
                MyLog.Log(msg);
                MessageHelper.instanse.Error("上传失败", msg);
                return false;
            }
            return true;
        }
        /// <summary>
        /// 根据图片ID删除数据
        /// </summary>
        /// <param name="strIMGID"></param>
        /// <returns></returns>
        public bool DelFileImageWithImgid(string strIMGID)
        {
            string strURL = Host + ApiUrl.DelScanFile;
            ResponseResult result = HttpHelper.PostToApi(strURL, new { imgid = strIMGID });
            // Success needs both a non-zero State and an empty Result; any returned text is
            // treated as an error message.
            if (result.State == 0)
            {
                MyLog.Log("根据图片ID删除文件错误：" + result.Message);
                return false;
            }
            string strResult = result.Result;

            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据图片ID删除文件错误：" + strResult);
                return false;
            }
            return true;
        }
        /// <summary>
        /// 据文件名删除
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <param name="strFileName"></param>
        /// <returns></returns>
        public bool DelFileImageWithFileName(string strDJBH, string strCLID, string strFileName)
        {
            string strURL = Host + ApiUrl.DelScanFileByName;
            ResponseResult result = HttpHelper.PostToApi(strURL, new { djbh = strDJBH, clid = strCLID, file_name = strFileName });
            // Same success rule as DelFileImageWithImgid.
            if (result.State == 0)
            {
                MyLog.Log("根据文件名删除文件错误：" + result.Message);
                return false;
            }
            string strResult = result.Result;

            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据文件名删除文件错误：" + strResult);
                return false;
            }
            return true;
        }
        /// <summary>
        /// 据CLID删除
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <returns></returns>
        public bool DelFileImageWithCLID(string strDJBH, string strCLID)
        {
            string strURL = Host + ApiUrl.DelScanFilesByCLID;
            ResponseResult result = HttpHelper.PostToApi(strURL, new { djbh = strDJBH, clid = strCLID });
            if (result.State == 0)
            {
                MyLog.Log("根据clid删除文件错误：" + result.Message);
                return false;
            }
            string strResult = result.Result;

            // Unlike the other delete methods, a non-empty Result here returns false without
            // logging.
            if (!string.IsNullOrEmpty(strResult))
            {
                return false;
            }
            return true;
        }
        #endregion
        #region Clear
        public void Clear()
        {
            try
            {
                // Both the ScanTemp and temp folders for this DJBH are removed recursively; any IO
                // error is logged and swallowed, so Clear does not throw.
                string tempPath = AppDomain.CurrentDomain.BaseDirectory + @"\ScanTemp\" + this.DJBH;
                if (Directory.Exists(tempPath))
                {
                    Directory.Delete(tempPath, true);
                }
                tempPath = AppDomain.CurrentDomain.BaseDirectory + @"\temp\" + this.DJBH;
                if (Directory.Exists(tempPath))
                {
                    Directory.Delete(tempPath, true);
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
            }
        }
        #endregion
    }
}
