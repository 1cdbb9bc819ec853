/*
 * A client for the person-picture and scan-image endpoints of one business record. The caller sets
 * m_strHost, m_strDJBH, m_strUser and m_strUserID before use, and every URL is m_strHost plus an
 * ApiUrl path. GetFileImages downloads a material's image list into a directory, and GetFileImage
 * fetches one image by id. SetFileImageWithFile sends an ImageInfo either to the upload or to the
 * delete by image id, depending on DeleteFlag. Failures come back as false or null, with the
 * reason in m_strErrorMsg where a method sets it. GetSJCL and Clear let their errors reach the
 * caller.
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
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SouthCameraScan;

namespace VelsaTo.Pages.Scan.Work
{
    public class YwWork_Photo2
    {
        #region 公共
        public NameValueCollection m_QueryColl;
        public string m_strDJBH;
        public string m_strHost;

        /// <summary>
        /// Set on failure by the person-picture and list methods, and not cleared on success. The
        /// upload and the delete methods leave it untouched.
        /// </summary>
        public string m_strErrorMsg;
        public string m_strUser;
        public string m_strUserID;
        #endregion

        //传入业务关键ID
        public int KeyID { get; internal set; }

        #region 构造函数

        public YwWork_Photo2(NameValueCollection query)
        {
            this.m_QueryColl = query;
        }
        #endregion

        /// <summary>
        /// 获取扫描材料 目录
        /// </summary>
        /// <returns></returns>
        public DataView GetSJCL()
        {
            var url = m_strHost + ApiUrl.GetPersonPictureList + "?djbh=" + m_strDJBH;
            var res = HttpHelper.Get(url);
            // A State of 0 marks a failed request, which is thrown as an ApplicationException.
            if (res.State == 0)
            {
                throw new ApplicationException("申请人加载出错：" + res.Message);
            }

            var data = res.Result;

            DataSet res_ds = new DataSet();
            // Non-XML text shorter than 20 characters is treated as a server error and thrown, so
            // a reply of "no data" throws here.
            if (!data.StartsWith("<") && data.Length < 20)
            {
                throw new ApplicationException("申请人加载出错：" + data);
            }

            StringReader read = new StringReader(data);
            // DTD processing is prohibited, so a reply with a DTD throws instead of being parsed.
            res_ds.ReadXml(XmlReader.Create(read, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit }), XmlReadMode.Auto);
            read.Close();
            read.Dispose();

            // Only the first table is returned. AcceptChanges gives later edits made through the
            // view a clean baseline.
            DataTable dt = res_ds.Tables[0];
            dt.AcceptChanges();
            return dt.DefaultView;
        }

        public bool SePersonPicture(YW_PERSONPICTURES clxx, string type = "add")
        {
            var url = m_strHost + ApiUrl.SavePersonPicture;
            // type defaults to "add" and is passed on unchanged. Only a State of 0 counts as
            // failure here, so any text in Result is ignored.
            var res = HttpHelper.PostToApi(url, new { djbh=m_strDJBH, imgid=clxx.imgid,picturename = clxx.picturename,type=type});
            if (res.State == 0)
            {
                m_strErrorMsg=res.Message;
                return false;
            }
            return true;
        }

        public bool DeletePersonPicture(string strDJBH, string strIMGID)
        {
            var url = m_strHost + ApiUrl.DelPersonPicture;
            // Only a State of 0 counts as failure. The Result body is not inspected.
            var res = HttpHelper.PostToApi(url, new {djbh=strDJBH,imgid=strIMGID});
            if (res.State == 0)
            {
                m_strErrorMsg=res.Message;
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
                // Each row needs imgid, sxh and xm columns. A missing column throws, and the catch
                // stores the message.
                foreach (DataRow dr in dtData.Rows)
                {
                    var p = new
                    {
                        imgid = dr["imgid"].ToString(),
                        sxh = dr["sxh"].ToString(),
                        xm = dr["xm"].ToString()
                    };
                    list.Add(p);
                }
                // The list is sent as a JSON array string in the data field, for example
                // [{"imgid":"7","sxh":"1","xm":"A"}] for a single row.
                strData = JsonConvert.SerializeObject(list);

                var url = m_strHost + ApiUrl.SavePersonPictureList;
                var res = HttpHelper.PostToApi(url, new{djbh=m_strDJBH,data=strData});
                if (res.State == 0)
                {
                    m_strErrorMsg = res.Message;
                    return false;
                }
            
                return true;
            }
            catch (Exception exp)
            {
                m_strErrorMsg = "保存人员出现错误：" + exp.Message;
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
        public List<SouthCameraScan.ImageInfo> GetFileImages(string strDir, string strDJBH, string clid, string strLx = "")
        {
            try
            {
                string url = m_strHost + ApiUrl.GetScanPhotoList;
                // A State of 0 returns null and stores the reason. An empty Result falls through
                // to the final return null without setting a message.
                var res = HttpHelper.PostToApi(url, new { djbh = strDJBH, clid = clid, lx = strLx });
                if (res.State == 0)
                {
                    m_strErrorMsg = res.Message;
                    return null;
                }
                var v_imginfo = res.Result;
                if (!string.IsNullOrEmpty(v_imginfo))
                {
                    DataSet v_DataSet = new DataSet();
                    StringReader read = new StringReader(v_imginfo);
                    v_DataSet.ReadXml(XmlReader.Create(read, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit }), XmlReadMode.Auto);
                    read.Close();
                    read.Dispose();

                    // A reply with no table yields an empty list, which callers can tell apart
                    // from the null returned on failure.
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
                            strFileName = dr["picturename"].ToString();
                            strFile = Path.Combine(strDir, strFileName);
                            // A picturename that is rooted or climbs with ".." resolves outside
                            // strDir, because Path.Combine keeps a rooted second part as it is.
                            // Such rows are logged and skipped.
                            if (!IsInDirectory(strDir, strFile))
                            {
                                MyLog.Log("扫描件文件名无效：" + strFileName);
                                continue;
                            }
                            // A failed download is skipped, so no entry is added for a file that
                            // was not written.
                            bool flag = HttpHelper.GetFile(v_url, "imgid=" + strIMGID, strFile);
                            if (!flag)
                            {
                                continue;
                            }
                            // XH comes from the row's xh column, and a non-numeric value throws.
                            // The catch then returns null, and files already downloaded stay on
                            // disk with no entries.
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
        /// Runs a case-insensitive prefix test on full paths, and an empty strDir means the current
        /// directory. The separator appended to the base keeps "C:\scan2\a.jpg" from matching the
        /// base "C:\scan".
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

        /// <summary>
        /// Downloads one image by id into strDir and wraps it as a one-item list. A failed download
        /// returns an empty list, and an exception returns null.
        /// </summary>
        public List<SouthCameraScan.ImageInfo> GetFileImage(string strDir, string strDJBH, string IMGID,string fileName)
        {
            try
            {
                List<SouthCameraScan.ImageInfo> v_ListInfo = new List<SouthCameraScan.ImageInfo>();

                string url = m_strHost + ApiUrl.GetScanPhoto;
                string strIMGID = string.Empty;
                string strFile = string.Empty;
                string strFileName=string.Empty;

                strIMGID = IMGID;
                // An empty fileName falls back to the id plus .JPG, so IMGID "105" is saved as
                // "105.JPG". A null fileName is not "", so Path.Combine throws and the method ends
                // in the catch.
                strFileName = fileName == "" ? IMGID + ".JPG" : fileName;
                strFile = Path.Combine(strDir, strFileName);
                bool flag = HttpHelper.GetFile(url, "imgid=" + strIMGID, strFile);
                if (!flag)
                {
                    return v_ListInfo;
                }
                
                // CLID is filled with the image id and XH is fixed at 1, because no list row
                // supplies these values.
                SouthCameraScan.ImageInfo v_info = new SouthCameraScan.ImageInfo()
                {
                    DJBH = strDJBH,
                    CLID = IMGID,
                    NeedUpLoad = false,
                    FilePath = strFile,
                    IMGID = strIMGID,
                    XH = 1
                };
                v_ListInfo.Add(v_info);
                return v_ListInfo;
            }
            catch (Exception exp)
            {
                this.m_strErrorMsg = "下载扫描出材料出现错误->" + exp.Message;
            }
            return null;
        }


        /// <summary>
        /// DeleteFlag chooses the call: when it is set, the image is deleted by id; when it is
        /// clear, the file is uploaded.
        /// </summary>
        private bool SetFileImageWithFile(SouthCameraScan.ImageInfo imgInfo)
        {
            if (imgInfo.DeleteFlag)
            {
                return DelFileImageWithImgid(imgInfo.IMGID);
            }
            else
            {
                return SaveFileImageWithFile(imgInfo);
            }
        }

        public bool SaveFileImageWithFile(SouthCameraScan.ImageInfo imgInfo)
        {
            string url = m_strHost + ApiUrl.SaveScanPhoto2;

            string clid = imgInfo.CLID;
            string strFilePath = imgInfo.FilePath;
            string strDJBH = imgInfo.DJBH;
            string strIMGID = imgInfo.IMGID;
            string strxh = imgInfo.XH.ToString();
            // FileInfo.Length throws FileNotFoundException for a missing file, and this method
            // does not catch it.
            FileInfo v_FileInfo = new FileInfo(strFilePath);
            string strFileSize = v_FileInfo.Length.ToString();

            //在这地方进行整合操作
            string parms = "djbh=" + strDJBH + "&clid=" + clid + "&FilePath=" + strFilePath + "&FileSize=" + strFileSize +
                           "&xh=" + strxh + "&imgid=" + (String.IsNullOrEmpty(strIMGID) ? clid : strIMGID) + "&UserName=" + m_strUser + "&UserID=" + m_strUserID;
            // An empty IMGID sends clid as the imgid, so IMGID "" with CLID "c1" posts imgid=c1. A
            // non-empty reply means failure and returns false, without logging or storing the
            // text.
            string data = HttpHelper.HttpPostUpLoadImageInfoWithFile(url, parms, strFilePath);

            if (!string.IsNullOrEmpty(data))
            {
                return false;
            }

            return true;
        }

        public bool DelFileImageWithImgid(string strIMGID)
        {
            string url = m_strHost + ApiUrl.DelScanPhoto2;

            // There are two failure checks: State 0 for a failed request, then a non-empty Result
            // holding the server's error text. Both are logged and not stored in m_strErrorMsg.
            var res = HttpHelper.PostToApi(url, new { imgid = strIMGID });
            if (res.State == 0)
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
            #region 删除材料扫描目录
            // The folders are named by m_strDJBH under the base directory. If it is null or empty,
            // the path is the ScanTemp folder itself and all of it is deleted. There is no
            // try/catch here, so an IO error such as a locked file reaches the caller.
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

        #endregion
    }
}
