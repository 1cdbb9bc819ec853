/*
 * Shows the material list for one DJBH and the files uploaded under the selected material, with
 * buttons to upload, view and delete files. YW does all the server work. LoadData fills dgSJCL
 * from YW.GetSJCL, and selecting a row stores its CLID in m_strPreCLID and loads that material's
 * files into ListBox_FileInfo. Upload, delete and the file-list refresh all act on m_strPreCLID,
 * so a row must be selected first. Long calls run inside a Progress_DJSJ dialog, and its
 * background action reports back through the Dispatcher.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.IO;
using System.Windows.Forms;
using VelsaTo.Pages.Upload.Work;
using VelsaTo.Pages.Upload.Page;
using VelsaTo.Notify;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using UserControl = System.Windows.Controls.UserControl;
using Button = System.Windows.Controls.Button;
using Cursors = System.Windows.Input.Cursors;

namespace VelsaTo.Pages.Upload
{
    /// <summary>
    /// Upload_DJSJ_File.xaml 的交互逻辑
    /// </summary>
    public partial class Upload_DJSJ_File : UserControl
    {

        /// <summary>
        /// Rows scanned by SetNavigatorState for their DJBH column; if this is null or empty, that
        /// step does nothing.
        /// </summary>
        private DataTable m_dtData;
      
        private bool isLoad = false;

        public UploadFileWork Work { get; set; }

        /// <summary>
        /// 业务处理类
        /// </summary>
        public YwWork_UploadFile YW { get; set; }
     
        /// <summary>
        /// 登记编号列表
        /// </summary>
        public List<string> DJBHList = new List<string>();


        #region 业务参数
        /// <summary>
        ///前面一个查看的材料ID
        /// </summary>      
        string m_strPreCLID
        {
            // CLID of the material last selected. LoadData empties it, which makes the next
            // selection reload its files and blocks upload until a row is chosen.
            get;
            set;
        }
        #endregion
        public Upload_DJSJ_File()
        {
            InitializeComponent();

          
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad)
                return;


            InitBusiness();
        }


        private void InitBusiness()
        {
            LoadData();

            SetNavigatorState();
        }


        /// <summary>
        /// 设置导航状态
        /// </summary>
        private void SetNavigatorState()
        {
            // With no rows, DJBHList keeps its previous contents, because the Clear below is never
            // reached.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
                return;


            string strDJBH = string.Empty;
            List<string> djbhlist = new List<string>();
            // Keeps the first-seen order and drops repeats; for example, rows with DJBH A, B, A
            // give the list A, B.
            foreach (DataRow row in m_dtData.Rows)
            {
                strDJBH = row["DJBH"].ToString();
                if (!djbhlist.Contains(strDJBH))
                {
                    djbhlist.Add(strDJBH);
                }
            }

            // The public list is refilled in place rather than replaced, so any code holding a
            // reference to it sees the new values.
            DJBHList.Clear();
            DJBHList.AddRange(djbhlist);


            if (djbhlist.Count < 2)
                return;


            djbhlist.Insert(0, "全部");

          
        }

        /// <summary>
        /// 加载数据
        /// </summary>
        private bool LoadData()
        {

            try
            {
                #region 加载列表

                // GetSJCL throws on a server error or on a short non-XML reply. The catch below
                // turns that into a notification and a false return.
                DataView dv = YW.GetSJCL();
                dgSJCL.ItemsSource = dv;

                dgSJCL.SelectedValuePath = "CLID";

                // Clearing the remembered CLID after a reload means that picking the same material
                // again still refreshes its files.
                m_strPreCLID = "";

                #endregion

                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.Error);
                MyLog.Log("加载收件材料列表出现异常", ex);
                return false;
            }


        }

        private void dgSJCL_SelectedCellsChanged(object sender, SelectedCellsChangedEventArgs e)
        {
            if (dgSJCL.SelectedIndex < 0 || dgSJCL.CurrentCell == null) // 确保任意一个单元格被选中
                return;

            // SelectedItem is a DataRowView because the grid is bound to the DataView returned by
            // GetSJCL.
            DataRowView drv = this.dgSJCL.SelectedItem as DataRowView;
            string strCLID = drv["CLID"].ToString();
            string strDJBH = drv["DJBH"].ToString();
            string strCLMC = drv["SJMC"].ToString();


            // Moving between cells of the same row raises this event again; comparing CLIDs avoids
            // fetching the same file list twice.
            if (m_strPreCLID == strCLID)
                return;

            m_strPreCLID = strCLID;

            this.Cursor = Cursors.Wait;

            List<UploadFileInfo> listFileInfo= YW.GetFilesInfo(strCLID);

            // Null means the fetch failed. The warning shows YW.LastError, and assigning null
            // below then empties the list.
            if (listFileInfo == null)
            {
                MessageHelper.instanse.Warning("提示", YW.LastError);
            }

            this.ListBox_FileInfo.ItemsSource = listFileInfo;

            this.Cursor = Cursors.Arrow;

        }
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;

            LoadData();
            // The file list belonged to the old selection, and LoadData has reset m_strPreCLID, so
            // the list is cleared to match.
            this.ListBox_FileInfo.ItemsSource = null;


            this.Cursor = Cursors.Arrow;
        }

        #region 上传扫描件
        private void btnUpload_Click(object sender, RoutedEventArgs e)
        {
            // An upload is attached to the material chosen in the grid, which is identified by
            // m_strPreCLID.
            if(string.IsNullOrEmpty(m_strPreCLID))
            {
                MessageHelper.instanse.Warning("提示", "请选择对应的收件材料后再上传文件！");
                return;
            }
            OpenFileDialog fileDialog = new OpenFileDialog();
            fileDialog.Filter = "PDF文件|*.pdf";

            if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {

                FileInfo fileInfo = new FileInfo(fileDialog.FileName);
                // 52428800 bytes is 50 × 1024 × 1024, the 50 MB limit named in the message.
                if (fileInfo.Length > 52428800)
                {
                    MessageHelper.instanse.Show("提示", "上传的文件不能超过50M!", NotificationImage.Notification);
                    return;
                }
                Progress_DJSJ progress = new Progress_DJSJ() { Message="文件上传中..." };
               
                // Runs on the thread-pool task that the progress window starts, so it must not
                // touch controls directly.
                Action action = new Action(() =>
              {
                  string path = YW.m_strHost + ApiUrl.SaveSJCL_UploadFile
                                                    + "?djbh=" + YW.DJBH
                                                    + "&clid=" + m_strPreCLID
                                                    + "&FilePath=" + fileDialog.FileName;

                  // An empty reply means success; any other text is shown as the reason for
                  // failure.
                  string msg = Common.Helpers.HttpHelper.HttpPostUploadFile(path, fileDialog.FileName);

                  // DialogResult can only be set on the UI thread. Setting it closes the progress
                  // window and makes ShowDialog return.
                  this.Dispatcher.BeginInvoke(new Action(() =>
                  {
                      if (string.IsNullOrEmpty(msg))
                      {
                          MessageHelper.instanse.Show("提示", "上传成功！", NotificationImage.Notification);
                          progress.DialogResult = true;

                      }
                      else
                      {
                          MessageHelper.instanse.Warning("提示", msg);

                          progress.DialogResult = false;

                      }
                  }));
              });

                progress.action = action;

                // Blocks until the action's callback sets DialogResult; only a true result
                // refreshes the list.
                bool? isSuccess= progress.ShowDialog();
                if(isSuccess==true)
                {
                    this.Cursor = Cursors.Wait;

                    List<UploadFileInfo> listFileInfo = YW.GetFilesInfo(m_strPreCLID);
                    if (listFileInfo == null)
                    {
                        MessageHelper.instanse.Warning("提示", YW.LastError);
                    }

                    this.ListBox_FileInfo.ItemsSource = listFileInfo;

                    this.Cursor = Cursors.Arrow;
                }

                
                
            }

        }

        #endregion

        #region 查看扫描件
        private void btnDownloadAndView_Click(object sender, RoutedEventArgs e)
        {
            // Each list item's button carries its UploadFileInfo in Tag; the cast throws if the
            // Tag holds anything else.
            UploadFileInfo fileInfo = (UploadFileInfo)((Button)sender).Tag;

            YW.GetFileAndOpen(fileInfo);
        }


        #endregion

        #region 删除文件
        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            UploadFileInfo fileInfo = (UploadFileInfo)((Button)sender).Tag;

            // Button2 (Cancel) is the default button, so pressing Enter does not delete the file.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前文件？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }

            this.Cursor = Cursors.Wait;
            // On failure, DelFile sets YW.LastError, which the warning shows. The list is
            // refreshed only after a successful delete.
            if (YW.DelFile(fileInfo))
            {
                MessageHelper.instanse.Show("提示", "删除成功！", NotificationImage.Notification);
                List<UploadFileInfo> listFileInfo = YW.GetFilesInfo(m_strPreCLID);
                if (listFileInfo == null)
                    MessageHelper.instanse.Warning("提示", YW.LastError);

                this.ListBox_FileInfo.ItemsSource = listFileInfo;
            }
            else
                MessageHelper.instanse.Warning("提示", YW.LastError);

            this.Cursor = Cursors.Arrow;
        }

        #endregion
    }
}
