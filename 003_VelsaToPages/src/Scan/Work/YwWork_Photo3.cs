/*
 * Handles the portrait-capture material of a record by calling a server API rooted at m_strHost.
 * The caller fills the public fields (host, record number, user) before use. GetSJCL gives a
 * one-row material list, GetFileImages downloads the stored photos into a local folder as
 * ImageInfo entries, SaveFileImageWithFile uploads one image with its file, and the two delete
 * methods remove images by id or by file name. Depending on the method, failures are reported
 * through m_strErrorMsg, the log or a message box. Clear removes the record's local temp folders.
 */
using SouthCameraScan;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Windows.Forms;

using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Common.Models;
using VelsaTo.Common;

namespace VelsaTo.Pages.Scan.Work
{
    public class YwWork_Photo3
    {
        #region =========变量区==========

        /// <summary>
        /// 查询串
        /// </summary>
        public NameValueCollection QueryCollection;

        /// <summary>
        /// 事项受理标识
        /// </summary>
        public string m_strDJBH;

        /// <summary>
        /// 在线管家接口地址
        /// </summary>
        public string m_strHost;

        /// <summary>
        /// 错误信息
        /// </summary>
        public string m_strErrorMsg;

        //--用户名--
        public string m_strUser;

        //--用户ID--
        public string m_strUserID;


        #endregion



        //--主键ID【接口设置】--
        public int KeyID { get; internal set; }

        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="query">查询字符串</param>
        public YwWork_Photo3(NameValueCollection query) : base()
        {
            // The query is kept for later; SaveFileImageWithFile reads its mode value.
            QueryCollection = query;
        }

        /// <summary>
        /// 获取事项材料
        /// </summary>
        /// <returns>返回材料集</returns>
        public DataView GetSJCL()
        {
            // Builds the material list in memory with no server call; the single row uses
            // m_strDJBH, so set that field first.
            DataTable table = new DataTable();

            table.Columns.Add("DJBH");
            table.Columns.Add("XM");
            table.Columns.Add("XM2");
            table.Columns.Add("LX");

            table.Rows.Add(new object[] { m_strDJBH, "人像采集", "人像采集", "" });

            return table.DefaultView;
        }

        /// <summary>
        /// 获取文件型影像列表
        /// </summary>
        /// <param name="strDir">影像保存目录</param>
        /// <param name="strDJBH">事项受理编码</param>
        /// <param name="clid">材料ID</param>
        /// <param name="strLx">字符的拆分名</param>
        /// <returns>返回影像集</returns>
        public List<ImageInfo> GetFileImages(string strDir, string strDJBH, string clid, string strLx = "")
        {
            try
            {
                string urlTemp =
                    m_strHost + ApiUrl.GetScanPhotoList;
 
                // State 0 means the call itself failed; its message becomes the error and null is
                // returned.
                var responseResult = HttpHelper.PostToApi(urlTemp, new { strDJBH, clid, strLx });

                if (responseResult.State == 0)
                {
                    m_strErrorMsg = responseResult.Message;
                    return null;
                }

                //1 获取影像基础列表
                var strReturn = responseResult.Result;

                // An empty result falls through to the final return null without setting an error
                // message.
                if (!string.IsNullOrEmpty(strReturn))
                {
                    DataSet dsTemp = new DataSet();
                    StringReader stream = new StringReader(strReturn);
                    // The result is read as XML; the first table is expected to hold imgid,
                    // picturename and xh columns.
                    dsTemp.ReadXml(stream, XmlReadMode.Auto);
                    stream.Close();
                    stream.Dispose();

                    // A response with no table yields an empty list rather than null.
                    if (dsTemp.Tables.Count == 0) return new List<ImageInfo>();
                    DataTable dtTEMP = dsTemp.Tables[0];
                    dtTEMP.AcceptChanges();

                    var lstFileInfos = new List<ImageInfo>();

                    if (dtTEMP.Rows.Count > 0)
                    {
                        string urlTemp1 = m_strHost + ApiUrl.GetScanPhoto;

                        string strTemp_IMGID = string.Empty;
                        string strTemp_FilePath = string.Empty;
                        string strFile = string.Empty;

                        foreach (DataRow row in dtTEMP.Rows)
                        {
                            strTemp_IMGID = row["imgid"].ToString();
                            strFile = row["picturename"].ToString();
                            // picturename comes from the server, so the combined path is checked
                            // to stay under strDir; a name such as ..\x.jpg resolves outside it.
                            strTemp_FilePath = System.IO.Path.Combine(strDir,strFile);
                            if (!IsInsideDirectory(strDir, strTemp_FilePath))
                            {
                                // This throw lands in the catch below, so one bad name discards
                                // the whole list and the method returns null.
                                throw new InvalidDataException("影像文件名无效：" + strFile);
                            }
                            // A failed download is skipped, so no entry points at a missing file.
                            if (!HttpHelper.GetFile(urlTemp1, "imgid=" + strTemp_IMGID, strTemp_FilePath))
                            {
                                continue;
                            }

                            // xh must parse as an int; a non-numeric value throws and, through the
                            // catch, the method returns null.
                            ImageInfo imgInfo = new ImageInfo
                            {
                                DJBH = strDJBH,
                                CLID = clid,
                                NeedUpLoad = false,
                                FilePath = strTemp_FilePath,
                                IMGID = strTemp_IMGID,
                                XH = int.Parse(row["xh"].ToString())
                            };

                            lstFileInfos.Add(imgInfo);
                        }
                    }

                    return lstFileInfos;
                }
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "下载扫描出材料出现错误->" + ex.Message;
            }

            return null;
        }

        /// <summary>
        /// Compares full paths after normalising them. The base gets a trailing separator so that
        /// C:\scan does not accept C:\scan2\a.jpg. An empty strDir means the current directory, and
        /// the comparison ignores case.
        /// </summary>
        private static bool IsInsideDirectory(string strDir, string strPath)
        {
            string strBase = Path.GetFullPath(string.IsNullOrEmpty(strDir) ? "." : strDir);
            if (!strBase.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                strBase += Path.DirectorySeparatorChar;
            }
            string strFull = Path.GetFullPath(strPath);
            return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// 根据文件保存影像
        /// </summary>
        public bool SaveFileImageWithFile(ImageInfo imgInfo)
        {
            string strUrl =
                m_strHost + ApiUrl.SaveScanPhoto;

            string strTemp_clid = imgInfo.CLID;
            string strTemp_FilePath = imgInfo.FilePath;
            string strTemp_djbh = imgInfo.DJBH;
            string strTemp_imgid = imgInfo.IMGID;
            string strTemp_xh = imgInfo.XH.ToString();

            //创建上传文件信息对象
            FileInfo filetemp = new FileInfo(strTemp_FilePath);

            // FileInfo.Length throws when the file is missing, and nothing here catches it.
            string strTemp_filesize = filetemp.Length.ToString();

            string strPostData = "djbh=" + strTemp_djbh + "&clid=" + strTemp_clid + "&FilePath=" + strTemp_FilePath + "&FileSize=" + strTemp_filesize + " &xh=" + strTemp_xh + "&imgid=" + strTemp_imgid + "&UserName=" + m_strUser + "&UserID=" + m_strUserID + "&mode=" + QueryCollection["mode"];

            // The upload helper returns an empty string on success; any text is taken as an error,
            // logged and shown to the user.
            string strReturn = HttpHelper.HttpPostUpLoadImageInfoWithFile(strUrl, strPostData, strTemp_FilePath);

            if (!string.IsNullOrEmpty(strReturn))
            {
                MyLog.Log(strReturn);
                MessageHelper.instanse.Error("上传失败", strReturn);
                return false;
            }

            return true;
        }

        /// <summary>
        /// 根据图片ID删除文件影像
        /// </summary>
        /// <param name="strIMGID">图片ID</param>
        /// <returns>是否删除成功</returns>
        public bool DelFileImageWithImgid(string strIMGID)
        {
            string strUrl =
                m_strHost + ApiUrl.DelScanPhoto;

            // Success needs both a non-zero State and an empty Result; any returned text is logged
            // as the reason for failure.
            var responseResult = HttpHelper.PostToApi(strUrl, new { strIMGID });

            if (responseResult.State == 0)
            {
                MyLog.Log("根据图片ID删除文件错误：" + responseResult.Message);
                return false;
            }

            var strResult = responseResult.Result;

            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据图片ID删除文件错误：" + strResult);
                return false;
            }

            return true;
        }

        public bool DelFileImageWithFileName(string strDJBH, string strCLID, string strFileName)
        {
            string strUrl = m_strHost + ApiUrl.DelScanFileByName;

            // Same success rule as the delete by id: a non-zero State and an empty Result.
            var responseResult = HttpHelper.PostToApi(strUrl, new { strDJBH, strCLID, strFileName } );

            if (responseResult.State == 0)
            {
                MyLog.Log("根据文件名删除文件错误：" + responseResult.Message);
                return false;
            }

            var strResult = responseResult.Result;

            if (!string.IsNullOrEmpty(strResult))
            {
                MyLog.Log("根据文件名删除文件错误：" + strResult);
                return false;
            }

            return true;
        }


        /// <summary>
        /// Deletes the ScanTemp and temp subfolders named after m_strDJBH under the application
        /// folder, with all their contents. With an empty m_strDJBH, the paths point at the
        /// ScanTemp and temp folders themselves. Errors are logged, not thrown.
        /// </summary>
        public void Clear()
        {
            try
            {
                //1 删除目录
                string strTemp = AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + this.m_strDJBH;
                if (Directory.Exists(strTemp))
                {
                    Directory.Delete(strTemp, true);
                }

                strTemp = AppDomain.CurrentDomain.BaseDirectory + "\\temp\\" + this.m_strDJBH;
                if (Directory.Exists(strTemp))
                {
                    Directory.Delete(strTemp, true);
                }
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
            }
        }


    }
}
