/*
 * Runs a document-camera scanning panel. The material grid is filled from YW.GetSJCL, and
 * selecting a row picks the LocalPathFileManageWPF for that row's DJBH, then loads that material's
 * images into the thumbnail list and the ImgSprite editor. Photos are written to the manager's
 * local folder under the next free sequence number and flagged NeedUpLoad. Edits and deletions
 * arrive as ImgSprite callbacks and only update ImageInfo flags. Uploading sends the selected
 * material's non-deleted images through YW and then refreshes the uploaded-file list. The
 * constructor must set Node before calling UserControl_Loaded, because loading hooks Dispose onto
 * that node.
 */
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Pages.Upload;
using VelsaTo.Pages.Upload.Work;
using PhotoSprite;
using SouthCameraScan;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using FrmMsg = System.Windows.Forms.MessageBox;
using StatusBarOperate = SouthCameraScan.StatusBarOperate;
namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// UCJYScan_Project_XX_DZQZ.xaml 的交互逻辑
    /// </summary>
    public partial class UCJYScan_Project_XX_DZQZ : UserControl
    {
        /// <summary>
        /// Cleared before each upload, and shown as the message text when a manual reload fails.
        /// </summary>
        public string ErrorMsg { get; private set; } = string.Empty;
        public int KeyID;
        /// <summary>
        /// Table behind the material grid; it is replaced on each refresh and read by
        /// SetNavigatorState to build DJBHList.
        /// </summary>
        private DataTable m_dtData = null;
        private DataTable m_dtBackUp = null;

        /// <summary>
        /// Holds one file manager per DJBH, built in Init and extended in OpenAndShowCLID. Dispose
        /// walks this list to delete scan folders, and HasFileNotUpload walks it to find pending
        /// images.
        /// </summary>
        List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager of the selected row; photo, edit, delete, upload and OpenPic all go through it,
        /// so it must be non-null before they run.
        /// </summary>
        LocalPathFileManageWPF m_curPFM = null;
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH = "";
        /// <summary>
        /// 登记部号列表
        /// </summary>
        public List<string> DJBHList = new List<string>();
        public YwWork_Project_XX YW;
        private string m_strCurSelCLID = string.Empty;//当前选择材料类ID
        /// <summary>
        /// Images of the current CLID that OpenPic pushes into the thumbnail list; it is replaced
        /// on each material selection and appended to by each photo.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        // 图像处理控件
        public ImgSprite m_aximage = new ImgSprite();

        //摄像头
        ScanCamera_Doccamera camera = new ScanCamera_Doccamera();
        /// <summary>
        /// Last opened CLID/DJBH pair, used to ignore a repeated selection; the PDF list buttons
        /// also use m_strPreCLID as their target material.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        public UCJYScan_Project_XX_DZQZ(YwWork_Project_XX yw, ScanWork_Project node)
        {
            InitializeComponent();
            // Each item's content is an enum name, so cbx_CameraMode_SelectionChanged can turn the
            // chosen item back into a 图片尺寸 value with Enum.Parse.
            foreach (string size in Enum.GetNames(typeof(图片尺寸))) cbx_CameraMode.Items.Add(new ComboBoxItem { Content = size }); // 拍照模式：按名称切换
            m_imgList.ItemClick += (m_imgList_CellClick);
            YW = yw;
            DJBH = yw.Djbh; // Init 只清理本业务的 ScanTemp 目录
            // Must come before UserControl_Loaded, which assigns m_cls.Dispose; with the order
            // reversed, m_cls would still be null there.
            Node = node;
            this.UserControl_Loaded();
        }
        private ScanWork_Project m_cls { get; set; }
        /// <summary>
        /// Write-only; stores the work node that receives this control's Dispose delegate.
        /// </summary>
        public ScanWork_Project Node
        {
            set
            {
                m_cls = value;
            }
        }
        #region 事件函数
        #region -1.加载摄像头控件
        bool isLoad = false;
        public void UserControl_Loaded()
        {
            try
            {
                // isLoad is set on both success and failure, so a failed load is not retried and
                // later calls return at once.
                if (isLoad) return;
                if (CameraHost.Child == null) CameraHost.Child = camera.GetCameraControl();

                ImgSpriteHost.Child = m_aximage;
                m_aximage.AfterImageSaved = new ImgSprite.ImageSavedHandler(ImageEndEdit);
                m_aximage.ImageDelete = new ImgSprite.ImageDeleteHandler(DelImages);
                // The work node calls this delegate to release the camera and remove the scan
                // folders.
                m_cls.Dispose = new ScanWork_Project.Event(Dispose);
                Init();
                isLoad = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("启动失败", "请检查捷宇高拍仪仪器驱动是否安装正确！" + ex.Message);
                MyLog.Log(ex);
                isLoad = true;
            }
        }
        /// <summary>
        /// Callback from ImgSprite after an image is saved. It finds the ImageInfo under preCLID,
        /// or under the current CLID when preCLID is empty, and marks it for upload. It then
        /// reselects the file and redraws, and it returns true on every path that completes.
        /// </summary>
        private bool ImageEndEdit(string strFileName, string preCLID = "")
        {
            ImageInfo ii = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? this.m_strCurSelCLID : preCLID, strFileName);
            if (!m_curPFM.IsNew(strFileName))
            {
                // For a file that is not new, the saved copy is moved into the folder where the
                // manager keeps that file name, keeping the name, and the entry is repointed to
                // it.
                string strTarget = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                DalteTia.FileLib.CopyFile(strFileName, strTarget, true);
                ii.FilePath = strTarget;
                DalteTia.FileLib.DeleteFile(strFileName);
            }
            ii.NeedUpLoad = true;
            // Selecting the file makes OpenPic reopen it in the editor when the viewer tab is
            // active.
            m_imgList.SelectedFileName = ii.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// oValue[0] is the grid table and oValue[1] the manager to make current; the editor takes
        /// that manager's DJBH and the type "SCAN".
        /// </summary>
        public void SetArgs(object[] oValue)
        {
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }

        /// <summary>
        /// Order matters: LoadData fills m_dtData, SetNavigatorState reads it to fill DJBHList, and
        /// the managers are built from that list.
        /// </summary>
        private void Init()
        {
            //清理临时目录
            string tempPath = System.AppDomain.CurrentDomain.BaseDirectory + "\\ScanTemp\\" + DJBH + "\\";
            if (System.IO.Directory.Exists(tempPath))
            {
                System.IO.Directory.Delete(tempPath, true);
            }
            //加载默认业务
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                // SetArgs runs once per manager, so the last one stays current. For example, with
                // DJBHList [A, B], m_curPFM and m_aximage.DJBH end up as B.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (var item in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, item });
                }
            }
        }
        /// <summary>
        /// 设置查询条件状态
        /// </summary>
        private void SetNavigatorState()
        {
            // Collects the distinct DJBH values in row order. For example, rows A, B, A give
            // DJBHList [A, B].
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string tmpDJBH = string.Empty;
            List<string> lsSD = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                tmpDJBH = dr["DJBH"].ToString();
                if (!lsSD.Contains(tmpDJBH))
                {
                    lsSD.Add(tmpDJBH);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(lsSD);
            // DJBHList has already been filled at this point, so the "全部" entry goes only into the
            // local list.
            if (lsSD.Count < 2) return;
            lsSD.Insert(0, "全部");
        }

        /// <summary>
        /// 删除选中图片
        /// </summary>
        private bool DelImages()
        {
            // Button2 makes Cancel the default answer; anything but OK leaves the images
            // untouched.
            if (FrmMsg.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.OK)
                return false;
            try
            {
                int icells = m_imgList.CellsCount;
                if (icells == 0)
                {
                    MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                    return false;
                }

                //得到当前选择的元素
                string strSmallFileName = string.Empty;
                ImageInfo ii = null;
                string[] strSelectedFileNames = m_imgList.SelectedFileNames;
                if (strSelectedFileNames == null || strSelectedFileNames.Length == 0)
                {
                    MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                    return false;
                }
                // Only flags are set and the files stay on disk. The upload skips DeleteFlag
                // entries, and NeedUpLoad makes HasFileNotUpload report the change.
                foreach (string strSelectedFileName in strSelectedFileNames)
                {
                    ii = m_curPFM.GetImageInfoByPath(this.m_strCurSelCLID, strSelectedFileName);
                    ii.DeleteFlag = true;
                    ii.NeedUpLoad = true;
                }

                //刷新当前CLID的小图列表，展示大图片
                m_imgList.SelectedFileName = string.Empty;
                OpenPic();
                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("异常", ex.Message);
                // An exception still returns true, after showing its message.
                return true;
            }
        }

        /// <summary>
        /// 打开任务项对应的材料类数据及对应的图片数据
        /// </summary>
        private void OpenAndShowCLID()
        {
            // Resolves to 0 when a row is selected and -1 otherwise.
            int icells = dgSJCL.SelectedIndex >= 0 ? 0 : -1;
            if (icells < 0)
            {
                return;
            }
            else
            {
                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                string strCLID = drv["CLID"].ToString();
                string strDJBH = drv["DJBH"].ToString();
                string strSJMC = drv["SJMC"].ToString();
                // Selecting the same CLID of the same DJBH again does nothing, so the thumbnails
                // and PDF list are not reloaded.
                if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH)) return;
                string strYS = drv["YS"].ToString();
                // Every DJBH shown in the grid needs a manager. One that was not built in Init is
                // created here.
                m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                if (m_curPFM == null)
                {
                    m_curPFM = new LocalPathFileManageWPF(strDJBH);
                    m_curPFM.FileType = "jpg";
                    m_lsPFM.Add(m_curPFM);
                }
                m_curPFM.CLID = strCLID;
                m_strPreCLID = strCLID;
                // m_strPreCLID is updated before SetIndexValue runs and m_strPreDJBH after it.
                SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS, strSJMC });
                m_strPreDJBH = strDJBH;
                // Clearing ItemsSource first makes the list rebind even when the same collection
                // instance comes back.
                ListBox_PdfFileInfo.ItemsSource = null;
                ListBox_PdfFileInfo.ItemsSource = YW.GetFilesInfo(strCLID);
                // Toolbars disabled by an empty or failed load are enabled again once a row is
                // opened.
                ScanEnable(true);
            }
        }

        /// <summary>
        /// 设置当前选中CLID的值
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            string strYS = oValue[2].ToString();

            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);

            // With no selection, OpenPic shows an empty editor on the viewer tab.
            m_imgList.SelectedFileName = string.Empty;

            //刷新当前CLID的小图列表，展示大图片
            OpenPic();
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            Cursor = Cursors.Wait;
            OpenAndShowCLID();
            Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 打开图片
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                //显示图片列表
                string strCurSLCLDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                m_imgList.AddFiles(ImageList);
                // Tab 1 is the editor view; on the camera tab only the thumbnails are refreshed.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    //显示当前图片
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
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.Error);
                return false;
            }
        }

        public bool HasFileNotUpload()
        {
            // Stops at the first image of any manager or CLID flagged NeedUpLoad. This includes
            // images marked deleted, and the result is false when no manager exists.
            foreach (var item in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dicImgInfos = item.DicImageList;

                List<ImageInfo> lsTmpImgInfo = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> kvp in dicImgInfos)
                {
                    lsTmpImgInfo = kvp.Value;
                    foreach (var temp in lsTmpImgInfo)
                    {
                        if (temp.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// 上传选中的图片
        /// </summary>
        public bool UploadSelectedImages()
        {
            if (dgSJCL.SelectedValue == null)
            {
                MessageHelper.instanse.Warning("提示", "请选择要上传的材料");
                return false;
            }

            // SelectedValue is the row's CLID because LoadData sets SelectedValuePath to "CLID".
            string strCurCLID = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strCurCLID))
            {
                MessageHelper.instanse.Warning("提示", "请选择要上传的材料");
                return false;
            }

            try
            {
                string strSmallFileName = string.Empty;
                // Uses the manager picked when the row was opened, so the CLID must belong to that
                // manager's DJBH.
                Dictionary<string, List<ImageInfo>> dicImages = m_curPFM.DicImageList;
                string saveDJBH = m_curPFM.DJBH;
                var fileList = new List<MyFileInfo>();
                // If the CLID has no image list, or the upload returns false, the method still
                // returns true and shows nothing.
                if (dicImages.ContainsKey(strCurCLID))
                {
                    List<ImageInfo> lsTmpFileNames = dicImages[strCurCLID];
                    if (YW.UploadFileWithSign(lsTmpFileNames.FindAll(o => o.DeleteFlag == false), strCurCLID))
                    {
                        MessageHelper.instanse.Show("提示", "上传成功！", NotificationImage.Success);
                        ListBox_PdfFileInfo.ItemsSource = null;
                        ListBox_PdfFileInfo.ItemsSource = YW.GetFilesInfo(strCurCLID);
                        OpenPic();
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("上传失败", ex.Message);
                MyLog.Log("文件[" + strCurCLID + "]上传出现异常", ex);
                return false;
            }
        }
        #endregion
        #region 事件函数
        /// <summary>
        /// 捷宇拍照
        /// </summary>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                #region 检验摄像头可用性
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                //获取当前要写入到的目录
                string sLocalDir = m_curPFM.GetLocalFileDir(this.m_strCurSelCLID);
                string csDir = m_curPFM.GetCurSLCLDir(this.m_strCurSelCLID);
                // The number starts at the manager's highest sequence number and is raised past
                // any name already on disk. For example, if names for 3 and 4 exist, the photo
                // gets 5.
                int imaxXH = m_curPFM.GetMaxXH(m_strCurSelCLID);
                string strNewFileName = m_curPFM.GetFilePath(sLocalDir, imaxXH.ToString());
                while (File.Exists(strNewFileName))
                {
                    imaxXH++;
                    strNewFileName = m_curPFM.GetFilePath(sLocalDir, imaxXH.ToString());
                }
                FileLib.CreateDirectory(strNewFileName);

                bool captureSuccess = camera.TakePhoto(strNewFileName);
                // A failed capture adds nothing and shows no message.
                if (!captureSuccess) return;

                ImageInfo ii = new ImageInfo();
                ii.CLID = m_strCurSelCLID;
                ii.FilePath = strNewFileName;
                ii.XH = imaxXH;
                ii.NeedUpLoad = true;
                this.ImageList.Add(ii);
                OpenPic();
                #endregion
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 小图片列表单击函数
        /// </summary>
        private void m_imgList_CellClick()
        {
            // Switches to the editor tab before opening the clicked thumbnail there.
            tabCamAndView.SelectedIndex = 1;
            int iCurIndex = m_imgList.SelectedIndex;
            var strSelectedFileName = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strSelectedFileName, m_strCurSelCLID);
        }

        /// <summary>
        /// 刷新数据
        /// </summary>
        private bool LoadData()
        {
            try
            {
                RefrashData();
                // Lets UploadSelectedImages read the CLID straight from the grid's SelectedValue.
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.Error);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                // Disables the toolbars so no scanning or upload runs against a missing list.
                ScanEnable(false);
                return false;
            }
        }
        void ScanEnable(bool bEnable)
        {
            toolBar_Menu.IsEnabled = bEnable;
            toolBar_Sign.IsEnabled = bEnable;
        }

        private bool RefrashData()
        {
            DataView dvSJCL = YW.GetSJCL();
            m_dtData = dvSJCL.Table;
            // m_dtData is the table behind the bound view, so the grid and m_dtData share the same
            // rows.
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dvSJCL;
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                // An empty list disables both toolbars until a row is opened.
                ScanEnable(false);
            }


            return true;
        }
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        private void btnUploadSelected_Click(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            ErrorMsg = string.Empty;

            // The result is ignored here; the upload reports its own messages.
            UploadSelectedImages();
            Cursor = Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            // Properties are only set on a connected camera.
            if (!camera.isConnected) { MessageHelper.instanse.Info("提示", "请先打开摄像头再设置属性！"); return; }
            camera.SetProperty();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                FormConfig_DocCamera fm = new FormConfig_DocCamera();
                fm.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("打开捷宇高拍仪属性设置异常", ex);
            }
        }
        /// <summary>
        /// Releases the camera, clears the editor and deletes each manager's scan folder. It
        /// returns true even when a step throws, after logging the error.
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
        #endregion


        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", this.ErrorMsg);
            }
            Cursor = Cursors.Arrow;
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                Cursor = Cursors.Wait;
                // The button is disabled during the switch and re-enabled on both the success path
                // and the error path.
                btnSwitch.IsEnabled = false;
                camera.Switch();
                Cursor = Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换摄像头异常", ex);
                Cursor = Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }

        private void cbx_CameraMode_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                // Writes the chosen size into the camera's config and restarts the camera with it.
                // A null selection throws and is reported in the catch.
                camera.config.ImageSize = (图片尺寸)Enum.Parse(typeof(图片尺寸), ((ComboBoxItem)cbx_CameraMode.SelectedItem).Content.ToString());
                camera.Restart(camera.config);
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换拍照模式异常（捷宇）", ex);
            }
        }

        private void btnViewPDF_Click(object sender, RoutedEventArgs e)
        {
            // The clicked button's Tag carries the UploadFileInfo of its list entry.
            UploadFileInfo tag = (UploadFileInfo)((Button)sender).Tag;
            YW.GetFileAndOpen(tag);
        }

        private void btnRemovePDF_Click(object sender, RoutedEventArgs e)
        {
            UploadFileInfo tag = (UploadFileInfo)((Button)sender).Tag;
            // Cancel is the default, as with image deletion.
            if (FrmMsg.Show("是否删除当前文件？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.OK) return;
            Cursor = Cursors.Wait;
            if (YW.DelFile(tag))
            {
                MessageHelper.instanse.Show("提示", "删除成功！", NotificationImage.Success);
                // The list is reloaded for the last opened CLID. A null result shows YW.LastError
                // and leaves the list empty.
                var lsSJCLInfo = YW.GetFilesInfo(m_strPreCLID);
                if (lsSJCLInfo == null) MessageHelper.instanse.Warning("提示", YW.LastError);
                ListBox_PdfFileInfo.ItemsSource = lsSJCLInfo;
            }
            else MessageHelper.instanse.Warning("提示", YW.LastError);
            Cursor = Cursors.Arrow;
        }

        private void btnPdfVerify_click(object sender, RoutedEventArgs e)
        {
        }

        private void btnUploadLocalFile_click(object sender, RoutedEventArgs e)
        {
            // m_strPreCLID is empty until a grid row has been opened, so a material must be chosen
            // first.
            if (string.IsNullOrEmpty(m_strPreCLID)) { MessageHelper.instanse.Warning("提示", "请选择对应的收件材料后再上传文件！"); return; }
            if (YW.UploadLocalPdf(m_strPreCLID))
            {
                // Only a successful upload refreshes the list; a failed one shows nothing here.
                var lsSJCLInfo = YW.GetFilesInfo(m_strPreCLID);
                if (lsSJCLInfo == null) MessageHelper.instanse.Warning("提示", YW.LastError);
                ListBox_PdfFileInfo.ItemsSource = lsSJCLInfo;
            }
        }
        #endregion
    }
}
