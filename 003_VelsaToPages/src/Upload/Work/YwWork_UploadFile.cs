/*
 * Server calls behind the upload screen: listing the materials for DJBH, and listing, downloading
 * and deleting the files of one material. Every URL starts with m_strHost followed by an ApiUrl
 * path, so m_strHost and DJBH must be set before any call. GetSJCL reports failure by throwing,
 * while GetFilesInfo and DelFile return null or false and leave the reason in LastError.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Xml;
using System.Collections.Specialized;
using VelsaTo.Common.Helpers;
using VelsaTo.Common;
using System.Windows.Forms;
using Newtonsoft.Json;

namespace VelsaTo.Pages.Upload.Work
{
    public class YwWork_UploadFile
    {
        #region 服务协作参数

        /// <summary>
        /// 申请书登记主机地址
        /// </summary>
        public string m_strHost;
        public string m_strUser;
        public string m_strUserID;
        #endregion

        #region 业务配置参数
        public NameValueCollection QueryString { get; set; }

        #endregion



        public string DJBH { get; set; }
        public string LastError { get; set; }


        public YwWork_UploadFile(NameValueCollection QueryString)
        {
            this.QueryString = QueryString;
        }

        /// <summary>
        /// 获取收件材料
        /// </summary>      
        /// <returns>数据视图</returns>
        public DataView GetSJCL()
        {
            // ywlx comes from the query string and defaults to 0 when it is missing or empty; wjlx
            // is always 1. For example, DJBH X with no ywlx gives ?djbh=X&wjlx=1&ywlx=0.
            string strXMLPath = m_strHost + ApiUrl.GetSJCL +  "?djbh=" +  DJBH+"&wjlx=1&ywlx="+ (string.IsNullOrEmpty(QueryString["ywlx"])?"0": QueryString["ywlx"]);


            ResponseResult rr = HttpHelper.Get(strXMLPath);

            if(rr.State == ResponseResultState.error)
            {
                throw new ApplicationException("收件材料加载出错：" + rr.Message);
            }

            string strXMLData = rr.Result;
             

            #region  xml转dataview
            StringReader reader = new StringReader(strXMLData);
            DataSet ds = new DataSet();
            // A reply that does not start with '<' and is shorter than 20 characters is treated as
            // server error text. A longer non-XML reply goes on to ReadXml, which throws.
            if (!strXMLData.StartsWith("<") && strXMLData.Length < 20)
            {
                throw new ApplicationException("收件材料加载出错：" + strXMLData);
            }
            // DTDs are prohibited and no resolver is given, so external entities are not loaded;
            // the table structure is inferred from the data.
            ds.ReadXml(XmlReader.Create(reader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }), XmlReadMode.Auto);
            reader.Close();
            reader.Dispose();
            // Only the first table is used; a reply that produces no table throws here.
            DataTable table = ds.Tables[0];

            #endregion

            // Marks all rows as unchanged, so the view starts with no pending edits.
            table.AcceptChanges();


            return table.DefaultView;

            
        }

        /// <summary>
        /// 获取扫描文件
        /// </summary>
        /// <param name="Clid"></param>
        /// <returns></returns>
        public List<UploadFileInfo> GetFilesInfo(string Clid)
        {
            List<UploadFileInfo> fileInfos = new List<UploadFileInfo>();
            try
            {
                string url = m_strHost + ApiUrl.GetSJCL_FileInfoList;

                // The material ID is posted as the JSON field SJCLID.
                ResponseResult rr = HttpHelper.PostToApi(url, new { SJCLID = Clid });

                if (rr.State == ResponseResultState.error)
                {
                  
                    LastError =rr.Message;
                    MyLog.Log(LastError);
                    return null;
                }

                // The JSON result is read as a table. The column names below must exist in it, or
                // the catch returns null.
                DataTable table = JsonConvert.DeserializeObject<DataTable>(rr.Result);

                for (int i = 0; i < table.Rows.Count; i++)
                {
                    UploadFileInfo fileInfo = new UploadFileInfo
                    {
                        Clid = Clid,
                        Createtime = table.Rows[i]["MODIFY_TIME"].ToString(),
                        Id = table.Rows[i]["ID"].ToString(),
                        XH = table.Rows[i]["XH"].ToString(),
                        Size = MyString.ToInt(table.Rows[i]["FileSize"]),
                        File_Path = table.Rows[i]["file_path"].ToString(),

                    };
                    fileInfos.Add(fileInfo);
                }

                // Zero rows give an empty list, which callers can tell apart from the null that
                // signals failure.
                return fileInfos;
            }
            catch(Exception ex0)
            {
                MyLog.Log(ex0.Message);
                LastError = ex0.Message;
                return null;
            }
            
           
            
        }

        /// <summary>
        /// 获取文件并查看
        /// </summary>
        /// <param name="fileInfo"></param>
        public void GetFileAndOpen(UploadFileInfo fileInfo)
        {

            string strFileURL = m_strHost + ApiUrl.GetScanFile;

            //文件存放路径为\temp\收件材料\登记编号\收件材料ID
            string strBaseDir = Path.GetFullPath(System.AppDomain.CurrentDomain.BaseDirectory + "temp/收件材料/");
            // Files are cached under temp/收件材料/DJBH/Clid/ in the application folder, so a file
            // that was already downloaded opens from disk without a new download.
            string strFilePath = System.AppDomain.CurrentDomain.BaseDirectory + "temp/收件材料/" + DJBH + "/" + fileInfo.Clid + "/";

            string path = strFilePath + fileInfo.Name;
            string strFullDir = Path.GetFullPath(strFilePath);
            string strFullPath = Path.GetFullPath(path);
            // Both the folder and the file must resolve inside the base folder and be longer than
            // its path. For example, a Clid of ../../x resolves above temp and is rejected with a
            // warning.
            if (!strFullDir.StartsWith(strBaseDir, StringComparison.OrdinalIgnoreCase)
                || !strFullPath.StartsWith(strBaseDir, StringComparison.OrdinalIgnoreCase)
                || strFullPath.Length <= strBaseDir.Length)
            {
                Notify.MessageHelper.instanse.Warning("提示", "文件路径无效！");
                return;
            }

            if (!Directory.Exists(strFilePath))
                Directory.CreateDirectory(strFilePath);
            if (!File.Exists(path))
            {
                if (System.Windows.Forms.MessageBox.Show("是否下载当前文件并查看？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }

                Page.Progress_DJSJ progress = new Page.Progress_DJSJ { Message = "文件下载中，请稍等..." };

                Action action = new Action(() =>
               {

                   // Runs on the progress window's background task: the file ID is sent as imgid,
                   // and the response is written to path.
                   bool bSuccess =HttpHelper.GetFile(strFileURL ,"imgid="+ fileInfo.Id, path);


                   if (!bSuccess)
                   {
                       // The result goes back through the window's Dispatcher because DialogResult
                       // may only be set on that thread. A failure also shows
                       // HttpHelper.LastError.
                       progress.Dispatcher.BeginInvoke(new Action(() =>
                       {
                           progress.DialogResult = false;
                           Notify.MessageHelper.instanse.Warning("下载失败", HttpHelper.LastError);
                       }));


                   }
                   else
                       progress.Dispatcher.BeginInvoke(new Action(() =>
                       {
                           progress.DialogResult = true;
                       }));



               });
                progress.action = action;
                bool? bAns = progress.ShowDialog();

                // Only an explicit false stops here; true falls through to open the newly
                // downloaded file.
                if (bAns == false) return;

            }

            // Opens the file with the program registered for its extension.
            System.Diagnostics.Process.Start(path);

        }


        public bool DelFile(UploadFileInfo fileInfo)
        {
            string strFileURL = m_strHost + ApiUrl.DelScanFile;

            // The server deletes by file ID; a non-empty reply body counts as failure, the same as
            // an error state.
            ResponseResult rr = HttpHelper.PostToApi(strFileURL, new { id = fileInfo.Id });

            if (rr.State == ResponseResultState.error)
            {
                MyLog.Log("删除文件失败：" + rr.Message);
                LastError = "删除文件失败：" + rr.Message;

                return false;

            }



            string strRes = rr.Result;
            if (!string.IsNullOrEmpty(strRes))
            {

                MyLog.Log("删除文件失败：" + rr.Message);
                LastError = "删除文件失败：" + rr.Message;

                return false;

            }


            return true;
        }



    }
}
