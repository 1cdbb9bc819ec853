/*
 * A WPF user control that drives a document camera to capture page images for a table of
 * materials, keeps the images per case and per material in LocalPathFileManageWPF managers, and
 * syncs them with a backend through m_cls.YW. On load it hosts the camera control and the image
 * editor, wires the editor's save and delete callbacks and the node's upload check, and then loads
 * the material table. Selecting a row picks the manager for that row's DJBH, downloads that
 * material's images the first time, and refreshes the thumbnails through SetIndexValue and
 * OpenPic. Captured, imported, edited or deleted images are only flagged locally with NeedUpLoad
 * and DeleteFlag; the upload methods later send deletions first and then saves. Node and DJBH must
 * be set before the control loads, because loading dereferences m_cls.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Camera;
using PhotoSprite;
using SouthCameraScan;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.IO;

namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// UCJYScan.xaml 的交互逻辑
    /// 
    /// </summary>
    public partial class UCJYScan : UserControl
    {

        /// <summary>
        /// The upload, download and import methods set this; each click handler clears it before
        /// the call and shows it afterward, so an empty value after a true result means no per-file
        /// errors were collected.
        /// </summary>
        public string ErrorMsg { get; private set; } = string.Empty;

        /// <summary>
        /// Holds one file manager per case number. HasFileNotUpload and UploadAllImages walk every
        /// manager in this list, so a manager created for a selected row has to be added here to be
        /// checked or uploaded.
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();

        /// <summary>
        /// The manager of the case whose material is selected. Most methods dereference it without
        /// a null check, so SetArgs or a row selection must have set it first.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;

        public int KeyID;

        /// <summary>
        /// Case number used to name the temporary scan folder that InitBusiness deletes; it must be
        /// set before the control loads.
        /// </summary>
        public string DJBH = "";

        /// <summary>
        /// SetNavigatorState refills this with the distinct DJBH values of the material table, in
        /// first-seen order, and InitBusiness creates a manager for each entry.
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Write-only. The node supplies the YW service used for the material table, downloads,
        /// deletions and uploads, and on load it receives HasFileNotUpload as its CheckUpload
        /// callback.
        /// </summary>
        public ScanWork Node
        {
            set { m_cls = value; }
        }

        /// <summary>
        /// 当前业务流程节点实例
        /// </summary>
        private ScanWork m_cls = null;

        /// <summary>
        /// 表示上一次材料列表的选择索引（非普通Index索引，而是箭头索引）
        /// </summary>
        private int m_iCurSelIndex = -1;

        /// <summary>
        /// Receives the previous m_iCurSelIndex each time SetIndexValue runs.
        /// </summary>
        private int m_iLastSelIndex = -1;

        /// <summary>
        /// CLID of the selected row; together with m_curPFM it is the key for image lists, folders
        /// and new file numbers.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;

        /// <summary>
        /// Parsed from the selected row's YS column; an empty YS keeps the previous value.
        /// </summary>
        private int m_iCurSelCLYS = 0;

        /// <summary>
        /// Material table from GetSJCL; the selection code reads its CLID, DJBH and YS columns.
        /// </summary>
        private DataTable m_dtData;
        /// <summary>
        /// 申请的全部ITEM和noused（0）的全部item
        /// </summary>
        private DataTable m_dtBackUp;


        /// <summary>
        /// Images of the selected material as returned by m_curPFM.GetImageList. AddNavigate shows
        /// this list, and new photos are appended to it.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();


        /// <summary>
        /// Image editor hosted in ImgSpriteHost; its save and delete callbacks route to
        /// ImageEndEdit and DelImages.
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();
        public UCJYScan()
        {
            InitializeComponent();
            // cbx_CameraMode_SelectionChanged parses the selected item's text back into the enum,
            // so the item text must stay equal to the enum names.
            foreach (string size in Enum.GetNames(typeof(图片尺寸))) cbx_CameraMode.Items.Add(new ComboBoxItem { Content = size }); // 拍照模式：按名称切换
            // Opens the clicked thumbnail in the editor tab.
            m_imgList.ItemClick += m_imgList_CellClick;
        }


        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Loaded can fire again whenever the control re-enters the visual tree; this guard
                // keeps the hosts, callbacks and InitBusiness from being set up twice.
                if (isLoad) return;
                // The camera control is created only while the host is empty.
                if (CameraHost.Child == null) CameraHost.Child = camera.GetCameraControl();

                ImgSpriteHost.Child = m_aximage;
                m_aximage.AfterImageSaved = new ImgSprite.ImageSavedHandler(ImageEndEdit);
                m_aximage.ImageDelete = new ImgSprite.ImageDeleteHandler(DelImages);

                // Throws a NullReferenceException when Node was never set; the catch below reports
                // it as a start failure.
                m_cls.CheckUpload = new ScanWork.Event(HasFileNotUpload);

                InitBusiness();

                isLoad = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("启动失败", "请检查捷宇高拍仪仪器驱动是否安装正确！" + ex.Message);
                MyLog.Log(ex);
                // Set in the failure path too, so a later Loaded event does not retry the start.
                isLoad = true;
            }
        }

        /// <summary>
        /// Editor save callback. preCLID lets the editor name the material the image was opened
        /// under, otherwise the current selection is used. When the manager says the file is not
        /// new, the edited file is copied into the manager's local folder under its own name, the
        /// entry is pointed at the copy and the source is deleted; in either case the image is
        /// flagged for upload and reselected.
        /// </summary>
        private bool ImageEndEdit(string strFileName,string preCLID = "")
        {
            ImageInfo tmpInfo = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_curPFM.IsNew(strFileName))
            {
                // Only the folder of the manager's path is kept: an edited file "3.jpg" ends up as
                // "<local folder>\3.jpg" whatever file name GetLocalFilePath produced.
                string desPath = m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName));
                desPath = Path.Combine(Path.GetDirectoryName(desPath), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, desPath, true);
                tmpInfo.FilePath = desPath;
                FileLib.DeleteFile(strFileName);
            }
            tmpInfo.NeedUpLoad = true;
            // Selecting the saved file makes OpenPic reopen it in the editor instead of a blank
            // page.
            m_imgList.SelectedFileName = tmpInfo.FilePath;

            OpenPic();
            return true;
        }

        /// <summary>
        /// oValue[0] is the material table and oValue[1] the manager that becomes m_curPFM. Both
        /// are cast with as, so a wrong type yields null and the FileType assignment throws.
        /// </summary>
        public void SetArgs(object[] oValue)
        {
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";

            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }

        private bool isLoad = false;
        /// <summary>
        /// 初始化业务列表
        /// </summary>
        private void InitBusiness()
        {
            // With DJBH "A1" this is "<base>\ScanTemp\A1\". The folder is deleted recursively so
            // every session starts without leftover scans.
            string dir_temp = AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + DJBH + "\\";
            if (System.IO.Directory.Exists(dir_temp))
            {
                System.IO.Directory.Delete(dir_temp, true);
            }
            // LoadData fills m_dtData before SetNavigatorState derives DJBHList from it.
            LoadData();
            SetNavigatorState();

            if (DJBHList.Count > 0)
            {
                // One manager per case; the SetArgs loop then leaves m_curPFM pointing at the last
                // manager in the list.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));//将关联业务添加到文档管理器列表中
                foreach (LocalPathFileManageWPF o in m_lsPFM)
                    SetArgs(new object[] { m_dtData, o });
            }

        }

        /// <summary>
        /// 显示导航
        /// </summary>
        private void SetNavigatorState()
        {
            // An empty or missing table leaves DJBHList as it was.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            
            string strDJBH = string.Empty;
            List<string> ls = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                strDJBH = dr["DJBH"].ToString();

                // Duplicates are skipped and first-seen order kept: rows with DJBH A, B, A give
                // [A, B].
                if (!ls.Contains(strDJBH))  ls.Add(strDJBH);
            }
            
            DJBHList.Clear();
            DJBHList.AddRange(ls);

            if (ls.Count < 2) return;
            
            ls.Insert(0, "全部");
            
        }
        /// <summary>
        /// 删除图片
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // The default button is Cancel (Button2), so pressing Enter does not delete.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iCount = m_imgList.CellsCount;
                    // An empty thumbnail list returns false without marking anything.
                    if (iCount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    string strFileName = string.Empty;
                    ImageInfo tmpInfo = null;
                    string[] strFilePath = m_imgList.SelectedFileNames;
                    if (strFilePath == null || strFilePath.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }

                    // Nothing is removed from disk or server here; each selected entry only gets
                    // DeleteFlag and NeedUpLoad, and the upload methods do the server delete and
                    // drop the entry.
                    foreach (string str in strFilePath)
                    {
                        // Lookup is under the current material; a null result throws on the next
                        // line and lands in the catch.
                        tmpInfo = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, str);
                        tmpInfo.DeleteFlag = true;
                        tmpInfo.NeedUpLoad = true;
                    }
                    // Clearing the selection makes OpenPic show a blank editor page.
                    m_imgList.SelectedFileName = "";
                    OpenPic();
                    return true;
                }
                catch (Exception e)
                {
                    MessageHelper.instanse.Error("异常", e.Message);
                    return true;
                }
            }
            else
                return false;

        }
        private void OpenAndShowCLID()
        {

            // 0 means a row is selected and the material is opened; 1 means nothing is selected
            // and the method returns with all state unchanged.
            int iValid = -1;
            if(this.dgSJCL.SelectedIndex >= 0)
            {
                iValid = 0;
            }
            else{
                iValid = 1;
            }
            switch (iValid)
            {// 0:表示有效； 1:表示跳过当前步骤
                case 1:
                    {
                        return;
                    }
                case 0:
                   {
                        string clid;
                        string djbh;
                        {
                            DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                            clid = drv["CLID"].ToString();
                            djbh = drv["DJBH"].ToString();

                            // Re-selecting the material already open skips the download and list
                            // refresh; both the material ID and the DJBH must match.
                            if (m_strPreCLID.Equals(clid) && m_strPreDJBH.Equals(djbh))
                            {
                                return;
                            }
                            // YS is passed on as text; SetIndexValue parses it only when it is not
                            // empty.
                            string value = drv["YS"].ToString();


                            // Switches the file manager to the case the row belongs to; a case
                            // with no manager yet gets one here.
                            m_curPFM = m_lsPFM.Find(o => o.DJBH == djbh);
                            if (m_curPFM == null)
                            {
                                // SetArgs makes the new manager m_curPFM, and adding it to m_lsPFM
                                // puts it in reach of the pending check and the upload of all
                                // images.
                                SetArgs(new object[] { m_dtData, new LocalPathFileManageWPF(djbh) });
                                m_lsPFM.Add(m_curPFM);
                            }
                            // A failed download shows ErrorMsg, but the selection still goes ahead
                            // with whatever images exist locally.
                            bool isSuccess = DownLoadImages(djbh, clid);
                            if (!isSuccess)
                            {
                                MessageHelper.instanse.Error("扫描", ErrorMsg);
                            }
                            m_curPFM.CLID = clid;
                            // Recorded together with m_strPreDJBH below so that reselecting the
                            // same row returns early next time.
                            m_strPreCLID = clid;
                            SetIndexValue(new object[] { dgSJCL.SelectedIndex, clid, value });

                        }

                        m_strPreDJBH = djbh;
                        // The toolbar is enabled only after a row has been opened.
                        ScanEnable(true);
                        break;
                    }
            }
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, System.Windows.Controls.SelectedCellsChangedEventArgs e)
        {
            // The handler runs synchronously on the UI thread, including any download, so the wait
            // cursor covers the whole call.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 在设置索引值时加载  扫描 并且显示相应材料
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            //刷新图片列表
            m_iLastSelIndex = m_iCurSelIndex;
            // The row index from dgSJCL; a YS value that is not numeric makes Convert.ToInt32
            // throw a FormatException below.
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            string value = oValue[2].ToString();
            if (!string.IsNullOrEmpty(value)) m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            // Replaces ImageList with the manager's list for the selected material before the list
            // is redrawn.
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();
        }

        /// <summary>
        /// 打开图片
        /// </summary>
        /// <returns></returns>
        private bool OpenPic()
        {
            try
            {
                string strFileDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                // 刷新列表
                AddNavigate(strFileDir);


                // The editor is refreshed only while the second tab, index 1, is shown; on the
                // camera tab only the thumbnail list and counts change.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    // Opens the selected file when there is one; otherwise the editor gets a new
                    // blank page.
                    if (m_imgList.CellsCount > 0 && !string.IsNullOrEmpty(m_imgList.SelectedFileName))
                    {
                        m_aximage.OpenPic(m_imgList.SelectedFileName, m_strCurSelCLID);
                    }
                    else
                    {
                        m_aximage.New();
                    }
                }
                return true;
            }
            catch (Exception e)
            {
                MessageHelper.instanse.Show("异常", "打开图片失败：" + e.Message, NotificationImage.Error);
                return false;
            }
        }


        /// <summary>
        /// 查看，并刷新列表
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate(string strFileDir)
        {
            // Redraws the thumbnails from ImageList; the strFileDir argument is not read.
            m_imgList.AddFiles(ImageList);

            if (ImageList.Count > 0)
            {
                // Counts pending work among flagged entries: three images where two carry
                // NeedUpLoad and one of those also DeleteFlag give "1张待传,1张待删". An empty ImageList
                // leaves the label text as it was.
                int needAdd = 0;
                int needDel = 0;
                foreach (ImageInfo oImageInfo in ImageList)
                {
                    if (oImageInfo.NeedUpLoad)
                    {
                        if (oImageInfo.DeleteFlag)
                        {
                            needDel ++;
                        }
                        else
                        {
                            needAdd ++;
                        }
                    }
                }
                if (needAdd > 0 || needDel > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", needAdd, needDel);
                else
                    lblDiscription.Text = "";
            }
            
        }


        /// <summary>
        /// 退出时检查是否有影像没上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Returns true at the first flagged entry of any material of any manager; pending
            // deletions count as well, because they also carry NeedUpLoad.
            foreach (LocalPathFileManageWPF PFM in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dicImage = PFM.DicImageList;
                List<ImageInfo> lstImageInfo = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> kvp in dicImage)
                {
                    lstImageInfo = kvp.Value;
                    foreach (ImageInfo item in lstImageInfo)
                    {
                        if (item.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// 上传所有影像
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // The permission check comes before any server call.
                if (m_cls.IsForbidden())
                {
                    ErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string msg = string.Empty;
                foreach (LocalPathFileManageWPF PFM in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dicImage = PFM.DicImageList;
                    List<ImageInfo> lstImageInfo = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> kvp in dicImage)
                    {
                        lstImageInfo = kvp.Value;
                        //第一步：处理需要删除的影像
                        for (int i = lstImageInfo.Count - 1; i >= 0; i--)
                        {
                            // Both loops walk backward so that RemoveAt(i) shifts only items that
                            // were already visited.
                            if (lstImageInfo[i].NeedUpLoad && lstImageInfo[i].DeleteFlag)
                            {
                                // Entries without an IMGID are deleted by file name; a failed
                                // delete keeps the entry with its flags, so the next upload
                                // retries it, and is reported through ErrorMsg.
                                bool deleted = string.IsNullOrEmpty(lstImageInfo[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(PFM.DJBH, lstImageInfo[i].CLID, Path.GetFileName(lstImageInfo[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lstImageInfo[i].IMGID);
                                if (deleted)
                                {
                                    lstImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    msg += Environment.NewLine + "文件[" + Path.GetFileName(lstImageInfo[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        //处理需要上传的影像
                        for (int i = lstImageInfo.Count - 1; i >= 0; i--)
                        {
                            // A successful save clears NeedUpLoad and hands the entry to the
                            // manager's download set; a failed save keeps the flag, so the next
                            // upload retries it.
                            if (lstImageInfo[i].NeedUpLoad && !lstImageInfo[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(lstImageInfo[i]))
                                {
                                    lstImageInfo[i].NeedUpLoad = false;
                                    // Every exception inside the loops falls to the outer catch, so
                                    // one exception stops the rest of the batch and reports
                                    // failure for the whole call.
                                    PFM.MoveImageInfo2Download(lstImageInfo[i]);
                                }
                                else
                                {
                                    msg += Environment.NewLine + "文件[" + Path.GetFileName(lstImageInfo[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }

                }
                // Clearing the selection makes the OpenPic call in the click handler show a blank
                // page after the upload.
                m_imgList.SelectedFileName = "";
                // As in UploadSelectedImages, per-file errors go to ErrorMsg and the click handler
                // shows them instead of "全部上传完成".
                ErrorMsg = msg;
                return true;
            }
            catch (Exception e)
            {
                ErrorMsg = "文件上传出现异常->" + e.Message;
                MyLog.Log("文件上传出现异常", e);
                return false;

            }
        }

        /// <summary>
        /// 只上传选中材料
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // SelectedValue is the row's CLID, because LoadData sets SelectedValuePath to "CLID".
            if (dgSJCL.SelectedValue == null)
            {
                ErrorMsg = "请选择要上传的材料";
                return false;
            }
            string str = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(str))
            {
                ErrorMsg = "请选择要上传的材料";
                return false;
            }
            try
            {
                if (m_cls.IsForbidden())
                {
                    ErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                  
                    return false;
                }
                string msg = string.Empty;
                // Only the current manager and the selected material are touched. When the
                // dictionary has no entry for the CLID nothing is sent, ErrorMsg stays empty and
                // the handler reports completion.
                Dictionary<string, List<ImageInfo>> dicImage = m_curPFM.DicImageList;
                string djbh = m_curPFM.DJBH;

                if (dicImage.ContainsKey(str))
                {
                    List<ImageInfo> lstImageInfo = dicImage[str];
                    string filename = string.Empty;
                    //第一步：处理需要删除的影像
                    for (int i = lstImageInfo.Count - 1; i >= 0; i--)
                    {

                        if (lstImageInfo[i].NeedUpLoad && lstImageInfo[i].DeleteFlag)
                        {
                            filename = Path.GetFileName(lstImageInfo[i].FilePath);
                            if (string.IsNullOrEmpty(lstImageInfo[i].IMGID))
                            {
                                //上传时还没有生成随机ID，所以这里根据文件名删除
                                if (m_cls.YW.DelFileImageWithFileName(djbh, lstImageInfo[i].CLID, filename))
                                {
                                    lstImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    msg += Environment.NewLine + "文件[" + filename + "]删除出错。";
                                }
                            }
                            else
                            {

                                // Entries that already have an IMGID are deleted by that ID.
                                if (m_cls.YW.DelFileImageWithImgid(lstImageInfo[i].IMGID))
                                {
                                    lstImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    msg += Environment.NewLine + "文件[" + filename + "]删除出错。";
                                }
                            }
                        }
                    }
                    //处理需要上传的影像
                    for (int i = lstImageInfo.Count - 1; i >= 0; i--)
                    {
                        

                        if (lstImageInfo[i].NeedUpLoad && !lstImageInfo[i].DeleteFlag)
                        {
                            // Same handling as UploadAllImages: success clears the flag and moves
                            // the entry, failure appends to msg and keeps the flag.
                            if (m_cls.YW.SaveFileImageWithFile(lstImageInfo[i]))
                            {
                                lstImageInfo[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lstImageInfo[i]);
                            }
                            else
                            {
                                msg += Environment.NewLine + "文件[" + Path.GetFileName(lstImageInfo[i].FilePath) + "]上传出错。";
                            }
                        }
                    }
                }

                // Returns true even when msg holds per-file errors; the click handler then shows
                // ErrorMsg instead of "上传完成", so partial failures surface through ErrorMsg.
                ErrorMsg = msg;
                return true;

            }
            catch (Exception e)
            {
                // The CLID is included in the message and the log entry.
                ErrorMsg = "文件[" + str + "]上传出现异常->" + e.Message;
                MyLog.Log("文件[" + str + "]上传出现异常", e);
                return false;
            }
        }

        /// <summary>
        /// 第一次打开对应业务材料时下载当前业务对应的影像文件列表
        /// </summary>
        /// <param name="strCLID">材料id</param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID)
        {
            try
            {
                // Existence of the material's download folder is the only test for "already
                // downloaded", so the server is asked only when the folder is missing.
                string strFileDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (System.IO.Directory.Exists(strFileDir))
                {
                    return true;
                }

                // The service is given the folder for the files. A null result means failure and
                // its ErrorMsg is copied; an empty list leaves the dictionary unchanged and still
                // returns true.
                List<ImageInfo> lstImageInfo = m_cls.YW.GetFileImages(strFileDir, m_curPFM.DJBH, strCLID);
                
                
                if (lstImageInfo != null)
                {
                    if (lstImageInfo.Count > 0)
                    {
                        // Downloaded entries are appended to an existing list for the material, or
                        // become its list when the material has none yet.
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lstImageInfo);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lstImageInfo;
                        }
                    }
                }
                else
                {
                    ErrorMsg = m_cls.YW.ErrorMsg;
                    return false;
                }
                return true;
            }
            catch (Exception e)
            {
                ErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + e.Message;
                return false;
            }
        }

        /// <summary>
        /// 从本地硬盘选择扫描件并且上传
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            try
            {
                // A selected row and a current manager are required before a dialog is shown.
                if (dgSJCL.SelectedItem == null)
                {
                    ErrorMsg = "请在材料列表选择目标材料。";
                    return false;
                }
                if (m_curPFM == null)
                {
                    ErrorMsg = "未能获取当前的目录管理类。";
                    return false;
                }
                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                // Lowercase names still find the CLID and DJBH columns, because DataTable column
                // lookup ignores case when only one column matches.
                string clid = drv["clid"].ToString();
                string djbh = drv["djbh"].ToString();

                if (string.IsNullOrEmpty(clid))
                {
                    ErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
                dlg.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures);
                dlg.RestoreDirectory = true;
                dlg.Filter = "所有图文文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf";
                dlg.Multiselect = true;
                dlg.FilterIndex = 1;
                // Cancelling the dialog still returns true, so the handler only refreshes the
                // view.
                if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strArrFileSlectedNames = dlg.FileNames;

                    string srcFile = string.Empty;
                    string desFile = string.Empty;
                    List<ImageInfo> lstImageInfo = m_curPFM.GetImageList(clid);

                    for (int i = 0; i < strArrFileSlectedNames.Length; i++)
                    {
                        // The number is queried for every file and becomes both the file name and
                        // XH: number 5 with source "a.png" gives "5.png" in the material's local
                        // folder.
                        int maxXh = m_curPFM.GetMaxXH(clid);
                        srcFile = strArrFileSlectedNames[i];

                        //取得本地文件的目标位置
                        desFile = Path.Combine(m_curPFM.GetLocalFileDir(clid), maxXh + Path.GetExtension(srcFile));

                        // An existing file at the target path is overwritten.
                        FileLib.CopyFile(srcFile, desFile, true);
                        //生成缩略图
                        string extType = MyIO.GetPostfixStr(srcFile).ToLower();
                        // Thumbnails are made only for non-PDF files, next to the copy as
                        // "<number>_thumb.jpg", and only when none exists yet; PDFs also skip the
                        // copy check below.
                        if (extType != ".pdf")
                        {
                            string strThumb = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(desFile), System.IO.Path.GetFileNameWithoutExtension(desFile) + "_thumb.jpg");

                            // A missing copy is reported and the file is skipped without being
                            // recorded.
                            if (!File.Exists(desFile))
                            {
                                System.Windows.MessageBox.Show("本地上传失败："+ desFile);
                                continue;
                            }
                            if (!File.Exists(strThumb))
                            {
                                if(File.Exists(desFile))
                                    ImageProcess.MakeThumbnail(desFile,strThumb, 200, 0, ThumbnailMode.ScaleHeight);
                            }
                        }
                        //保存到ImageInfo
                        ImageInfo oImageInfo = new ImageInfo();
                        oImageInfo.DJBH = djbh;
                        oImageInfo.CLID = clid;
                        oImageInfo.FilePath = desFile;
                        oImageInfo.XH = maxXh;
                        oImageInfo.NeedUpLoad = true;
                        // The entry is added to the list GetImageList returned, flagged for
                        // upload, with the case taken from the selected row.
                        lstImageInfo.Add(oImageInfo);
                    }
                }
                return true;
            }
            catch (Exception e)
            {
                ErrorMsg = "选择本地文件出现异常->" + e.Message;
                MyLog.Log("选择本地文件出现异常", e);

                return false;
            }
        }

        /// <summary>
        /// Material and case of the last opened row; OpenAndShowCLID compares both to skip
        /// reloading the same material.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;

        #region 控件事件

        /// <summary>
        /// 捷宇SDK封装
        /// </summary>
        ScanCamera_Doccamera camera = new ScanCamera_Doccamera();


        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Capture requires a connected camera.
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                string destPath = m_curPFM.GetLocalFileDir(m_strCurSelCLID);
                string strFileDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                // The next sequence number names the file through GetFilePath.
                string maxXh = m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();

                string strFileName = m_curPFM.GetFilePath(destPath, maxXh);
                
                // An existing file with that number is never overwritten; the capture is refused
                // and logged instead.
                if (File.Exists(strFileName))
                {
                    MessageHelper.instanse.Show("异常", "拍照出现异常：生成的图片序号已经存在！", NotificationImage.Error);
                    MyLog.Log("拍照出现异常：生成的图片序号已经存在！" + strFileName);
                    return;
                }

                // Creates the folders of the target path so the camera can write the file.
                FileLib.CreateDirectory(strFileName);//预先创建文件路径
                bool flag = camera.TakePhoto(strFileName);
                // A failed capture returns without a message and without adding an entry.
                if (!flag)
                    return;
                ImageInfo m_curInfo = new ImageInfo();
                m_curInfo.CLID = m_strCurSelCLID;
                m_curInfo.FilePath = strFileName;
                m_curInfo.XH = int.Parse(maxXh);
                m_curInfo.NeedUpLoad = true;
                // The photo is added to ImageList flagged for upload, and OpenPic redraws the
                // list.
                this.ImageList.Add(m_curInfo);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        private void m_imgList_CellClick()
        {
            // Clicking a thumbnail always switches to the view tab.
            tabCamAndView.SelectedIndex = 1;
            int iSelIndex = m_imgList.SelectedIndex;

            string strFilePath = m_imgList.SelectedFileName;
            string postFix = MyIO.GetPostfixStr(strFilePath).ToLower();
            // PDF files are not opened in the editor; they can only be selected and deleted.
            if (postFix == ".pdf")
            {
                MessageHelper.instanse.Warning("提示", "pdf文件暂时无法查看，如要删除请选择后点击左边删除图片进行删除。");
            }
            else
            {
                m_aximage.OpenPic(strFilePath, m_strCurSelCLID);
            }
        }



        private bool LoadData()
        {
            try
            {
                // Any exception while loading is shown and logged, and it disables the toolbar.
                RefrashData();
                // UploadSelectedImages relies on this path to read the CLID from SelectedValue.
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.Error);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                ScanEnable(false);
                return false;
            }
        }

        private void ScanEnable(bool bEnable)
        {
            toolBar_Menu.IsEnabled = bEnable;
        }

        private bool RefrashData()
        {
            // The backup is a copy of the table taken at load time, and the grid is bound to the
            // view itself.
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();

            dgSJCL.ItemsSource = dv;

            // An empty table disables the toolbar; a later row selection enables it again.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }




        #endregion

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            // Restarts the camera with a null configuration argument, while the mode change passes
            // camera.config.
            camera.Restart(null);
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            ErrorMsg = string.Empty;

            // A false result and per-file errors are both shown as information messages here,
            // while the upload of all images shows them as errors.
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", ErrorMsg);
            }
            else
            {
                OpenPic();
                if (string.IsNullOrEmpty(ErrorMsg))
                    MessageHelper.instanse.Info("扫描", "当前材料上传完成");
                else
                    MessageHelper.instanse.Info("上传", ErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            ErrorMsg = string.Empty;
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", ErrorMsg);
            }
            else
            {
                OpenPic();
                if (string.IsNullOrEmpty(ErrorMsg))
                    MessageHelper.instanse.Info("扫描", "全部上传完成");
                else
                    MessageHelper.instanse.Error("上传", ErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            ErrorMsg = string.Empty;
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", ErrorMsg);
            }
            else
            {
                OpenPic();
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            if (!camera.isConnected)
            {
                MessageHelper.instanse.Info("提示", "请先打开摄像头再设置属性！");
            }
            else
                camera.SetProperty();

        }
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FormConfig_DocCamera f = new FormConfig_DocCamera();
                f.ShowDialog();

            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("打开捷宇高拍仪属性设置异常", ex);
            }
        }

        /// <summary>
        /// Returns true even when cleanup throws; the exception is only logged. It releases the
        /// camera, clears the editor and calls DelCurYWScanDir on every manager.
        /// </summary>
        public bool Dispose()
        {
            try
            {
                camera.Dispose();
                m_aximage.Clear();



                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return true;
            }
            
        }


        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // LoadData shows its own message on failure; the message here shows ErrorMsg, which
            // LoadData does not set.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", ErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        public bool DoTakeSnap()
        {
            // Returns true without taking a picture.
            return true;
        }
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.Wait;
                // The button stays disabled while Switch runs, and both the success and the
                // failure paths enable it again and restore the cursor.
                this.btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换摄像头异常", ex);
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
        }

        private void cbx_CameraMode_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // The selected item's text is parsed back into the enum and the camera is
                // restarted with the changed config; a null selection throws and ends in the
                // catch.
                this.camera.config.ImageSize = (图片尺寸)Enum.Parse(typeof(图片尺寸), (this.cbx_CameraMode.SelectedItem as ComboBoxItem).Content.ToString());
                camera.Restart(camera.config);
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换拍照模式异常（捷宇）", ex);
            }
        }
    }
}
