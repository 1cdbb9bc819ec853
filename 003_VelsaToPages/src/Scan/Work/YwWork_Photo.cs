/*
 * A client for the server endpoints that list, upload, download and delete person pictures and
 * scan images for one business record. The caller fills the public fields first. Every URL is
 * m_strHost plus an ApiUrl path, m_strDJBH identifies the record, and m_strUser, m_strUserID and
 * the query's "mode" value are sent with uploads. Several methods return false or null and leave
 * the reason in m_strErrorMsg. The upload shows an error dialog, the deletes only log, and GetSJCL
 * throws. GetFileImages downloads files into a local directory, and Clear removes the record's
 * temp folders.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Xml;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SouthCameraScan;

namespace VelsaTo.Pages.Scan.Work
{
    public class YwWork_Photo
    {
        #region 公共
        /// <summary>
        /// Only the "mode" entry of this collection is read, when an image is uploaded.
        /// </summary>
        public NameValueCollection QueryCollection;
        public string m_strDJBH;
        public string m_strHost;

        /// <summary>
        /// Holds the text of the last failure from the methods that set it. It is not cleared on
        /// success.
        /// </summary>
        public string m_strErrorMsg;
        public string m_strUser;
        public string m_strUserID;
        #endregion

        //传入业务关键ID
        public int KeyID { get; internal set; }

        #region 构造函数

        public YwWork_Photo(NameValueCollection query)
        {
            this.QueryCollection = query;
        }
        #endregion

        /// <summary>
        /// 获取扫描材料 目录
        /// </summary>
        /// <returns></returns>
        public DataView GetSJCL()
        {
            var url = m_strHost + ApiUrl.GetSqrList + "?djbh=" + m_strDJBH;
            var res = HttpHelper.Get(url);
            // A State of 0 from the helper marks a failed request, which is thrown as an
            // ApplicationException rather than returned.
            if (res.State == 0)
            {
               throw new ApplicationException("申请人加载出错：" + res.Message);
            }

            var data = res.Result;

            DataSet res_ds = new DataSet();
            // A reply that does not start with "<" and is shorter than 20 characters is treated as
            // server error text, so a 9-character message throws here. Longer non-XML text goes on
            // to ReadXml, which throws an XmlException.
            if (!data.StartsWith("<") && data.Length < 20)
            {
                throw new ApplicationException("申请人加载出错：" + data);
            }

            StringReader read = new StringReader(data);
            // DTD processing is prohibited, so a reply that contains a DTD raises an XmlException
            // instead of being processed.
            res_ds.ReadXml(XmlReader.Create(read, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit }), XmlReadMode.Auto);
            read.Close();
            read.Dispose();

            // Only the first table of the reply is used. AcceptChanges marks its rows unchanged,
            // so later edits made through the returned view count as changes against the loaded
            // data.
            DataTable dt = res_ds.Tables[0];
            dt.AcceptChanges();
            return dt.DefaultView;
        }

        public bool SePersonPicture(YW_PERSONPICTURES clxx)
        {
            var url = m_strHost + ApiUrl.SavePersonPicture;
            // The values are joined into a form body as they are. An empty reply body means
            // success, and any text in the reply is kept as the error.
            var content = string.Format("djbh={0}&imgid={1}&picturename={2}",m_strDJBH, clxx.imgid, clxx.picturename);
            var data = HttpHelper.HttpPost(url, content);
            if (!string.IsNullOrEmpty(data))
            {
                this.m_strErrorMsg = data;
                return false;
            }
            return true;
        }

        public bool DeletePersonPicture(string strDJBH, string strIMGID)
        {
            var url = m_strHost + ApiUrl.DelPersonPicture;
            var content = string.Format("djbh={0}&imgid={1}", strDJBH, strIMGID);
            var data = HttpHelper.HttpPost(url, content);
            if (!string.IsNullOrEmpty(data))
            {
                this.m_strErrorMsg = data;
                return false;
            }
            return true;
        }

        public bool SavePersonPictureList(DataTable dtData)
        {
            try
            {
                string strData = string.Empty;
                var list = new List<object>();
                // Each row must have imgid, sxh and xm columns. A missing column throws, and the
                // catch stores the message.
                foreach(DataRow dr in dtData.Rows)
                {
                    var p = new
                    {
                        imgid = dr["imgid"].ToString(),
                        sxh = dr["sxh"].ToString(),
                        xm = dr["xm"].ToString()
                    };
                    list.Add(p);
                }
                strData = JsonConvert.SerializeObject(list);
                JArray array = (JArray)JsonConvert.DeserializeObject(strData);

                var url = m_strHost + ApiUrl.SavePersonPictureList;
                // All rows go to the server as one JSON array in the data field, for example
                // [{"imgid":"7","sxh":"1","xm":"A"}] for a single row.
                var content = "djbh=" + m_strDJBH + "&data=" + strData;
                var data = HttpHelper.HttpPost(url, content);
                if (!string.IsNullOrEmpty(data))
                {
                    this.m_strErrorMsg = data;
                    return false;
                }

                return true;
            }
            catch (Exception exp)
            {
                this.m_strErrorMsg = "保存人员出现错误：" + exp.Message;
                return false;
            }
        }
        

   

        #region 扫描上传下载API

        /// <summary>
        /// 下载扫描件
        /// </summary>
        /// <param name="strDir">保存扫描件的目录</param>
        /// <param name="strDJBH">业务单位编号</param>
        /// <returns></returns>
        public List<SouthCameraScan.ImageInfo> GetFileImages(string strDir, string strDJBH,string clid, string strLx="")
        {
            try
            {
                string url = m_strHost + ApiUrl.GetScanPhotoList;
                // Requests the image list for one material id (clid), optionally filtered by lx. A
                // failed request returns null and stores the reason.
                var res= HttpHelper.PostToApi(url, new {djbh=strDJBH,clid=clid,lx=strLx});
                if (res.State == 0)
                {
                    m_strErrorMsg = res.Message;
                    return null;
                }
                var v_imginfo = res.Result;
                // An empty Result skips this block and reaches the final return null, leaving
                // m_strErrorMsg as it was.
                if (!string.IsNullOrEmpty(v_imginfo))
                {
                    DataSet v_DataSet = new DataSet();
                    StringReader read = new StringReader(v_imginfo);
                    v_DataSet.ReadXml(XmlReader.Create(read, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit }), XmlReadMode.Auto);
                    read.Close();
                    read.Dispose();

                    // A reply with no table yields an empty list, not null, so callers can tell
                    // "no images" apart from a failure.
                    if (v_DataSet.Tables.Count == 0) return new List<SouthCameraScan.ImageInfo>();
                    DataTable v_ResDT = v_DataSet.Tables[0];
                    v_ResDT.AcceptChanges();

                    List<SouthCameraScan.ImageInfo> v_ListInfo = new List<SouthCameraScan.ImageInfo>();

                    if (v_ResDT.Rows.Count > 0)
                    {
                        string v_url = m_strHost + ApiUrl.GetScanPhoto;
                        string strIMGID = string.Empty;
                        string strFile = string.Empty;

                        string strFileName = "";
                        foreach (DataRow dr in v_ResDT.Rows)
                        {
                            strIMGID = dr["imgid"].ToString();
                            strFileName= dr["picturename"].ToString();
                            strFile = Path.Combine(strDir, strFileName);
                            // Path.Combine returns the second part alone when it is rooted, and
                            // ".." segments can climb out of the folder. A name such as "..\a.jpg"
                            // or "C:\x.jpg" therefore resolves outside strDir, and the row is
                            // logged and skipped.
                            if (!IsInDirectory(strDir, strFile))
                            {
                                MyLog.Log("扫描件文件名无效：" + strFileName);
                                continue;
                            }
                            // A failed download is logged and skipped, so no entry points at a
                            // missing file.
                            bool flag = HttpHelper.GetFile(v_url, "imgid=" + strIMGID, strFile);
                            if (!flag)
                            {
                                MyLog.Log("扫描件下载失败：" + strFileName);
                                continue;
                            }
                            // NeedUpLoad is false because the file was just fetched from the
                            // server. XH is parsed from the row, and a non-numeric xh throws,
                            // which drops the whole list so the method returns null.
                            SouthCameraScan.ImageInfo v_info = new SouthCameraScan.ImageInfo()
                            {
                                DJBH = strDJBH,
                                CLID = clid,
                                NeedUpLoad = false,
                                FilePath = strFile,
                                IMGID = strIMGID,
                                XH = int.Parse(dr["xh"].ToString())
                            };
                            v_ListInfo.Add(v_info);
                        }
                    }

                    return v_ListInfo;
                }
            }
            catch (Exception exp)
            {
                this.m_strErrorMsg = "下载扫描出材料出现错误->" + exp.Message;
            }


            return null;
        }

        /// <summary>
        /// Compares full paths case-insensitively, and an empty strDir means the current directory.
        /// The trailing separator matters: with base "C:\scan\", the file "C:\scan2\a.jpg" fails
        /// the prefix test, although it would pass against a bare "C:\scan".
        /// </summary>
        private static bool IsInDirectory(string strDir, string strFile)
        {
            string baseDir = Path.GetFullPath(string.IsNullOrEmpty(strDir) ? "." : strDir);
            if (!baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                baseDir += Path.DirectorySeparatorChar;
            }
            return Path.GetFullPath(strFile).StartsWith(baseDir, StringComparison.OrdinalIgnoreCase);
        }

        public bool SaveFileImageWithFile(SouthCameraScan.ImageInfo imgInfo)
        {
            string url = m_strHost + ApiUrl.SaveScanPhoto;


            string strDJBH = imgInfo.DJBH;
            string clid = imgInfo.CLID;
            string strFilePath = imgInfo.FilePath;
            // FileInfo.Length throws FileNotFoundException when the file is missing, and nothing
            // in this method catches it.
            FileInfo v_FileInfo = new FileInfo(strFilePath);
            string strFileSize = v_FileInfo.Length.ToString();
            string strIMGID= imgInfo.IMGID;
            string strxh= imgInfo.XH.ToString();

            //在这地方进行整合操作
            string parms = "djbh=" + strDJBH + "&clid=" + clid + "&FilePath=" + strFilePath + "&FileSize=" + strFileSize +
                           " &xh=" + strxh + "&imgid=" + strIMGID + " &UserName=" + m_strUser + "&UserID=" + m_strUserID+"&mode="+ QueryCollection["mode"];
            // The file is sent together with the metadata. QueryCollection["mode"] is null when
            // the key is absent, and then nothing follows mode=. A non-empty reply is the error,
            // which is logged and shown in a dialog but not stored in m_strErrorMsg.
            string data = HttpHelper.HttpPostUpLoadImageInfoWithFile(url, parms, strFilePath);

            if (!string.IsNullOrEmpty(data))
            {
                MyLog.Log(data);
                MessageHelper.instanse.Error("上传失败", data);
                return false;
            }
            return true;
        }

        public bool DelFileImageWithImgid(string strIMGID)
        {
            string url = m_strHost + ApiUrl.DelScanPhoto;

            // Failure is either a failed request (State 0) or a non-empty Result carrying the
            // server's error text. Both cases are only logged.
            var res = HttpHelper.PostToApi(url,new { imgid= strIMGID });
            if(res.State==0)
            {
                MyLog.Log("根据图片ID删除文件错误：" + res.Message);
                return false;
            }

            var err = res.Result;
            if (!string.IsNullOrEmpty(err))
            {
                MyLog.Log("根据图片ID删除文件错误：" + err);
                return false;
            }

            return true;
        }

        public bool DelFileImageWithFileName(string strDJBH, string strCLID, string strFileName)
        {
            string url = m_strHost + ApiUrl.DelScanFileByName;

            // Selects the image by record, material id and file name. It applies the same two
            // failure checks as the delete by image id.
            var res= HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = strCLID, filename = strFileName });
            if (res.State == 0)
            {
                MyLog.Log("根据文件名删除文件错误：" + res.Message);
                return false;
            }

            var err = res.Result;
            if (!string.IsNullOrEmpty(err))
            {
                MyLog.Log("根据文件名删除文件错误：" + err);
                return false;
            }

            return true;
        }
        #endregion

        #region 清空临时目录

        public void Clear()
        {
            try
            {
            #region 删除材料扫描目录
            // Both folders are named by m_strDJBH under the application base directory. If
            // m_strDJBH is null or empty, the path is the ScanTemp folder itself, and the whole
            // folder is deleted.
            string strpath = AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + m_strDJBH;
            if (Directory.Exists(strpath))
            {
                Directory.Delete(strpath, true);
            }
            #endregion
            #region 删除照片临时目录
            strpath = AppDomain.CurrentDomain.BaseDirectory + "\\temp\\" + m_strDJBH;
            if (Directory.Exists(strpath))
            {
                Directory.Delete(strpath, true);
            }
            #endregion
            }
            catch (Exception e)
            {
                // Any IO failure, such as a file still in use, is logged here and not rethrown.
                MyLog.Log(e);
            }
        }

        #endregion
    }
}
