/*
 * Drives a scanning screen with a grid of material rows from m_cls.YW.GetSJCL, a camera preview,
 * and an image editor with a thumbnail list. Opening a row makes the LocalPathFileManageWPF for
 * its DJBH current and loads the images kept under its CLID. Photos, edited images and picked
 * local files become ImageInfo entries flagged NeedUpLoad, while deletions only set DeleteFlag.
 * The upload buttons then send pending deletes before pending uploads. Node must be set before the
 * control loads, and a background task resizes the preview once a second.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Common;
using SouthCameraScan;
using DalteTia;
using VelsaTo.Notify;
using System.Threading;
using System.Threading.Tasks;
using AForge.Video.DirectShow;
using System.Drawing;
using VelsaTo.Common.Models;
using VelsaTo.Camera;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan_XX.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan_XX : UserControl
    {
        public int KeyID = 0;
        /// <summary>
        /// 数据源(材料列表)
        /// </summary>
        private DataTable m_dtData { get; set; }
        /// <summary>
        /// 材料名称ComboBox的数据集合
        /// </summary>
        private DataTable m_dtBackUp { get; set; }
        /// <summary>
        /// Write-only; the stored ScanWork is used by loading, RefrashData and the upload methods,
        /// and it receives this control's Dispose callback in UserControl_Loaded, so it has to be
        /// set before the Loaded event.
        /// </summary>
        public ScanWork Node
        { set { m_cls = value; } }
        /// <summary>
        /// 上传文件时错误信息
        /// </summary>
        private string m_strErrorMsg = string.Empty;
        /// <summary>
        /// 路径文件操作管理类
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager for the DJBH currently worked on. SetArgs replaces it, so after InitBusiness it
        /// is the manager of the last DJBH in DJBHList, and OpenAndShowCLID swaps in the one
        /// matching the picked row. Edits, deletes, photos and the selected upload all go through
        /// it, so it stays null until one of those two paths has run.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;
        /// <summary>
        /// 登记编号
        /// </summary>
        public string DJBH = "";
        /// <summary>
        /// 登记编号
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Set only through Node.
        /// </summary>
        private ScanWork m_cls = null;
        /// <summary>
        /// Grid row index from the last SetIndexValue call; -1 until a row is opened.
        /// </summary>
        private int m_iCurSelIndex = -1;
        /// <summary>
        /// Previous value of m_iCurSelIndex, shifted in by SetIndexValue.
        /// </summary>
        private int m_iLastSelIndex = -1;
        /// <summary>
        /// CLID of the opened row; keys image lookups, the photo folder name and the CLID passed to
        /// the editor.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        /// <summary>
        /// Joined with the CLID as "SJMC_CLID" to name the local folders for photos and picked
        /// files.
        /// </summary>
        private string m_strCurSelSJMC = "";
        /// <summary>
        /// Integer from the YS column of the opened row; a blank YS leaves the previous value in
        /// place.
        /// </summary>
        private int m_iCurSelCLYS = 0;
        /// <summary>
        /// 数据源(所选材料的图片文件列表)
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        /// <summary>
        /// Image editor hosted in ImgSpriteHost; its save and delete callbacks are wired to
        /// ImageEndEdit and DelImages on load, and Dispose clears it.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();
        /// <summary>
        /// The same key string is read by MySetting.Get in InitCamera and
        /// cbxCamera_SelectionChanged and given to FormConfig_Comm in btnSetting_Click.
        /// </summary>
        ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommScan_XX");

        /// <summary>
        /// Loaded can fire again when the control is re-added to the visual tree; this flag keeps
        /// setup, including camera init and the resize task, to one run.
        /// </summary>
        private bool isLoad = false;
        /// <summary>
        /// 前一个CLID
        /// </summary>
        private string m_strPreCLID = string.Empty;
        /// <summary>
        /// 前一个DJBH
        /// </summary>
        private string m_strPreDJBH = string.Empty;

        

        /// <summary>
        /// True until the first resolution pick, which comes from saved settings during startup;
        /// that pick does not call camera.Open, later picks do.
        /// </summary>
        private bool isFirstResolutionSelected = true;

        /// <summary>
        /// 初始化控件
        /// </summary>
        public CommScan_XX()
        {
            // m_imgList is created by InitializeComponent, so the handler can only be attached
            // afterwards.
            InitializeComponent();
            // Clicking a thumbnail switches to the edit tab and opens the file; see
            // m_imgList_CellClick.
            m_imgList.ItemClick += m_imgList_CellClick;
        }

        /// <summary>
        /// 加载
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            // ResizeVideo, started by InitCamera, reads CameraHost.Handle and sizes
            // CameraHost.Child, so the child is placed before InitCamera runs.
            CameraHost.Child = camera.GetCameraControl();

            ImgSpriteHost.Child = m_aximage;
            // New is the same reset OpenPic uses when there is nothing to show.
            m_aximage.New();
            // After the editor saves, ImageEndEdit moves the result into place and flags it for
            // upload; the editor's delete action runs DelImages, which asks for confirmation
            // first.
            m_aximage.AfterImageSaved = ImageEndEdit;
            m_aximage.ImageDelete = DelImages;
            //初始化摄像头
            InitCamera();

            // InitBusiness reads data through m_cls, so Node must already be set here.
            InitBusiness();
            isLoad = true;

            // The owner calls this back to release the camera, the editor and the scan folders;
            // see Dispose.
            this.m_cls.Dispose = Dispose;
        }
        /// <summary>
        /// 编辑完毕后选中图片保存
        /// </summary>
        /// <param name="strFileName">临时文件名</param>
        private bool ImageEndEdit(string strFileName,string preCLID)
        {
            // m_aximage.OpenPic receives the CLID along with the file, and a non-empty preCLID
            // coming back is used for the lookup instead of the current CLID.
            ImageInfo temp = m_curPFM.GetImageInfoByPath(
                string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID ,strFileName);
            // For an image that is not new, the edited temp file is copied into the folder where
            // the manager keeps that file name, the ImageInfo is pointed at the copy and the temp
            // file is removed. Example: a temp ...\3.jpg goes to the folder of
            // GetLocalFilePath("3.jpg"), still named 3.jpg. New images keep the path they were
            // saved under.
            if (!m_curPFM.IsNew(strFileName))
            {
                string filePath = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, filePath, true);
                temp.FilePath = filePath;
                FileLib.DeleteFile(strFileName);
            }
            // Edited or new, the image is queued for the next upload and counted in the pending
            // label.
            temp.NeedUpLoad = true;

            // Reselecting by path makes OpenPic reopen the saved image in the editor.
            m_imgList.SelectedFileName = temp.FilePath;
            this.OpenPic();
            return true;
        }
        /// <summary>
        /// 接收外部传递过来的对象
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(Object[] oValue)
        {
            // Expects [0] a DataTable and [1] a LocalPathFileManageWPF; the second element becomes
            // the current manager, so each call also switches m_curPFM and the editor's DJBH.
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }
        #region 摄像头
        /// <summary>
        /// 初始化摄像头
        /// </summary>
        private void InitCamera()
        {
            // Init runs before the device list is read.
            camera.Init();
            string name = "";
            // Saved camera settings; only the first entry of Name is used here and the first of
            // ResultionIndex later.
            CameraConfig_Comm cameraConfig = VelsaTo.Common.Helpers.MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan_XX", "Camera");
            //选择摄像头设备
            if (camera.GetVideoDevices().Count != 0)
            {
                // Names are added in GetVideoDevices order, which cbxCamera_SelectionChanged
                // relies on when it maps SelectedIndex back to a device.
                foreach (FilterInfo device in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(device.Name);
                    // A connected device with the saved name is selected by name below; if none
                    // matches, the first item is used.
                    if (device.Name == cameraConfig.Name[0])
                    {
                        name = cameraConfig.Name[0];
                    }
                }
            }
            else
            {
                // With no devices a placeholder text is listed; selecting it does nothing because
                // cbxCamera_SelectionChanged first checks the device count.
                cbxCamera.Items.Add("未找到设备！");
            }
            
            // Setting the selection raises cbxCamera_SelectionChanged, which sets the device,
            // fills the resolution list and applies the saved resolution.
            if (!string.IsNullOrEmpty(name))
            {
                cbxCamera.SelectedItem = name;
            }
            else
            {
                cbxCamera.SelectedIndex = 0;
            }

            // Once a second the loop runs ResizeVideo on the UI thread through Dispatcher.Invoke,
            // which blocks the loop until that call returns; it ends when camera.isDispose becomes
            // true.
            Task.Factory.StartNew(() =>
            {
                while (!camera.isDispose)
                {
                    this.Dispatcher.Invoke(new Action(this.ResizeVideo));
                    Thread.Sleep(1000);
                }
            });
        }
        #endregion

        #region 主程序业务逻辑
        /// <summary>
        /// 加载界面控件
        /// </summary>
        /// <returns></returns>
        private void InitBusiness()
        {
            //获取数据
            LoadData();
            //获取当前记录状态
            SetNavigatorState();
            // One manager per distinct DJBH is created up front. Each goes through SetArgs, so all
            // get the jpg file type and the last one is left as m_curPFM. With an empty DJBHList
            // no manager exists until a row is opened.
            if (DJBHList.Count > 0)
            {
                DJBHList.ForEach(
                    o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }
        /// <summary>
        /// 获取当前记录的状态
        /// </summary>
        private void SetNavigatorState()
        {
            // Nothing is changed when there are no rows, so DJBHList keeps its previous contents.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string djbh = string.Empty;
            List<string> strList = new List<string>();
            // Collects DJBH values in first-seen order without repeats; rows A, B, A give DJBHList
            // = [A, B], which InitBusiness turns into managers.
            foreach (DataRow row in m_dtData.Rows)
            {
                djbh = row["DJBH"].ToString();
                if (!strList.Contains(djbh))
                {
                    strList.Add(djbh);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(strList);
            if (strList.Count < 2) return;
            strList.Insert(0, "全部");
        }
        /// <summary>
        /// 删除图片
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // Asks first; Button2 makes Cancel the default, so pressing Enter does not delete.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示",
                System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question,
                System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    // An empty list or no selection returns false, telling the caller nothing was
                    // marked.
                    int count = m_imgList.CellsCount;
                    if (count == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strSelectedFileName = string.Empty;
                    ImageInfo model = null;
                    string[] fileNames = m_imgList.SelectedFileNames;
                    if (fileNames == null || fileNames.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    // Files are not removed here: each selected image is only marked DeleteFlag
                    // and NeedUpLoad, so AddNavigate counts it as pending delete and the next
                    // upload removes it on the server. The lookup uses the current CLID, so the
                    // selection has to belong to the opened row.
                    foreach (string filePath in fileNames)
                    {
                        model = m_curPFM.GetImageInfoByPath(
                        m_strCurSelCLID, filePath);
                        model.DeleteFlag = true;
                        model.NeedUpLoad = true;
                    }
                    // Clearing the selection makes OpenPic reset the editor after the refresh.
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
            return false;
        }
        #endregion

        #region 工具栏按钮
        #region 左边图层操作
        /// <summary>
        /// 选择的材料打开并显示
        /// </summary>
        private void OpenAndShowCLID()
        {
            // iRow is 0 when a grid row is selected and 1 otherwise; only case 0 is handled, so
            // with no selection the method does nothing.
            int iRow;
            string strDJBH;
            if (dgSJCL.SelectedIndex >= 0)
            {
                DataGridCellInfo cellInfo = dgSJCL.CurrentCell;
                iRow = 0;
            }
            else
                iRow = 1;

            switch (iRow)
            {
                case 0:
                    DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                    string strCLID = drv["CLID"].ToString();
                    strDJBH = drv["DJBH"].ToString();
                    string strSJMC = drv["SJMC"].ToString();
                    // Picking a row with the same CLID and DJBH again is ignored, so images are not
                    // reloaded on every cell change.
                    if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
                    {
                        return;
                    }
                    string strYS = drv["YS"].ToString();
                    // Reuses the manager created for this DJBH; an unseen DJBH gets a new one,
                    // which SetArgs also makes current.
                    m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                    if (m_curPFM == null)
                    {
                        m_curPFM = new LocalPathFileManageWPF(strDJBH);
                        m_lsPFM.Add(m_curPFM);
                        SetArgs(new object[] { m_dtData, m_curPFM });
                    }
                    // Fetches server images for this CLID when no local download folder exists
                    // yet; a failure is reported but the row is still opened with whatever images
                    // are held locally.
                    bool bRes = DownLoadImages(strDJBH, strCLID, strSJMC);
                    if (!bRes)
                    {
                        MessageHelper.instanse.Error("扫描", m_strErrorMsg);
                    }
                    // SetIndexValue reads m_curPFM and loads ImageList, so the manager has to be
                    // settled first; m_strPreCLID and m_strPreDJBH record the pair for the repeat
                    // check above.
                    m_curPFM.CLID = strCLID;
                    m_strPreCLID = strCLID;
                    SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS,strSJMC });
                    m_strPreDJBH = strDJBH;
                    // Enables the toolbar, which RefrashData or a failed LoadData may have
                    // disabled.
                    ScanEnable(true);
                    break;
            }
        }
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the possible server download in OpenAndShowCLID.
            this.Cursor = System.Windows.Input.Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        #endregion
        /// <summary>
        /// 设置当前选中的列表索引值
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(Object[] oValue)
        {
            // oValue holds [grid index, CLID, YS, SJMC]; the old index is kept in m_iLastSelIndex
            // before being replaced.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strCLYS = oValue[2].ToString();
            // A blank YS keeps the previous m_iCurSelCLYS; a non-numeric one makes Convert.ToInt32
            // throw FormatException.
            if (!string.IsNullOrEmpty(strCLYS)) m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            // ImageList is reloaded for the new CLID and the selection cleared, so OpenPic shows
            // the list with a reset editor.
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();
        }
        /// <summary>
        /// 打开图片并显示
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                // AddNavigate refreshes the thumbnails and the pending label from ImageList.
                string strDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strDir);
                // Tab index 1 is the editing view; on the camera tab only the thumbnails and label
                // are refreshed.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    //打开图片
                    if (m_imgList.CellsCount > 0)
                    {
                        // A selected file opens in the editor with the current CLID; with no
                        // selection or no thumbnails the editor is reset with New.
                        if (m_imgList.CellsCount > 0 && !string.IsNullOrEmpty(m_imgList.SelectedFileName))
                        {
                            m_aximage.OpenPic(m_imgList.SelectedFileName, m_strCurSelCLID);
                        }
                        else
                        {
                            m_aximage.New();
                        }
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
                // Failures are shown as a warning and reported as false instead of being thrown.
                MessageHelper.instanse.Show("异常", "打开图片失败：" + e.Message, NotificationImage.warning);
                return false;
            }
        }
        /// <summary>
        /// 增加列表框里的图片
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate(string strFileDir)
        {
            // Thumbnails reload from ImageList even when it is empty.
            m_imgList.AddFiles(ImageList);
            // Counts entries still waiting for the server, split by DeleteFlag. Example: a new
            // photo, an image marked for deletion and an uploaded image give "1张待传,1张待删"; with
            // none pending the label is cleared, and with an empty ImageList it keeps its old
            // text.
            if (ImageList.Count > 0)
            {
                int iUnUpLoaded = 0;
                int iUnDeleted = 0;
                foreach (ImageInfo model in ImageList)
                {
                    if (model.NeedUpLoad)
                    {
                        if (model.DeleteFlag)
                        {
                            iUnDeleted++;
                        }
                        else
                        {
                            iUnUpLoaded++;
                        }
                    }
                }
                if (iUnUpLoaded > 0 || iUnDeleted > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iUnUpLoaded, iUnDeleted);
                else
                    lblDiscription.Text = "";
            }
        }
        /// <summary>
        /// 是否存在图片未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Walks every manager and every CLID list and stops at the first NeedUpLoad entry;
            // images marked for deletion count too, since they also carry NeedUpLoad.
            foreach (LocalPathFileManageWPF pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dic = pfm.DicImageList;
                List<ImageInfo> lt = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> pair in dic)
                {
                    lt = pair.Value;
                    foreach (ImageInfo image in lt)
                    {
                        if (image.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// 上传全部图片
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // IsForbidden stops the upload before any server call, leaving a message for the
                // caller to show.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                // Per-file failures are appended here and the loop goes on past them.
                string strInfo = string.Empty;
                foreach (LocalPathFileManageWPF localPFM in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dic = localPFM.DicImageList;
                    List<ImageInfo> lt = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> pair in dic)
                    {
                        lt = pair.Value;
                        // Walking backwards lets RemoveAt drop a deleted entry without shifting
                        // the indexes still to be visited.
                        for (int i = lt.Count - 1; i >= 0; i--)
                        {
                            // Deletes run before uploads, and an item whose delete fails stays in
                            // the list. The upload loop skips it because DeleteFlag is still set.
                            if (lt[i].NeedUpLoad && lt[i].DeleteFlag)
                            {
                                // An entry without IMGID is deleted by DJBH, CLID and file name;
                                // one with an IMGID is deleted by that id.
                                bool bDeleted = string.IsNullOrEmpty(lt[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(localPFM.DJBH, lt[i].CLID, Path.GetFileName(lt[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lt[i].IMGID);
                                if (bDeleted)
                                {
                                    lt.RemoveAt(i);
                                }
                                else
                                {
                                    strInfo += Environment.NewLine + "文件[" + Path.GetFileName(lt[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        // The upload pass runs after the delete pass over the same list, so only
                        // entries still present are considered.
                        for (int i = lt.Count - 1; i >= 0; i--)
                        {
                            if (lt[i].NeedUpLoad && !lt[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(lt[i]))
                                {
                                    // The flag is cleared only after the server accepted the file,
                                    // so a failed upload stays pending for the next try.
                                    lt[i].NeedUpLoad = false;
                                    // CLID is swapped for the name of the parent of the file's
                                    // folder only while MoveImageInfo2Download runs, then
                                    // restored. Example: for D:\a\b\c\1.jpg the folder is c, so
                                    // CLID is b during the move. UploadSelectedImages moves
                                    // without this swap.
                                    DirectoryInfo directory = new DirectoryInfo(Path.GetDirectoryName(lt[i].FilePath));
                                    string strCLID = lt[i].CLID;
                                    lt[i].CLID = directory.Parent.Name;
                                    localPFM.MoveImageInfo2Download(lt[i]);
                                    lt[i].CLID = strCLID;
                                }
                                else
                                {
                                    strInfo += Environment.NewLine + "文件[" + Path.GetFileName(lt[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                m_imgList.SelectedFileName = "";
                // Empty text means every file went through, which is what the method returns;
                // otherwise the text lists each failed file.
                m_strErrorMsg = strInfo;
                return string.IsNullOrEmpty(strInfo);
            }
            catch (Exception e)
            {
                // An exception stops the whole pass; entries already sent keep their cleared
                // flags.
                m_strErrorMsg = "文件上传出现异常->" + e.Message;
                MyLog.Log("文件上传出现异常", e);
                return false;
            }
        }
        /// <summary>
        /// 上传选择材料的文件
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // SelectedValue is the row's CLID because LoadData sets SelectedValuePath to CLID.
            if (dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            string strCLID = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strCLID))
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            try
            {
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strInfo = string.Empty;
                // Only the current manager is searched, so the CLID is looked up under the DJBH of
                // the last opened row.
                Dictionary<string, List<ImageInfo>> dic = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                // A CLID with no image list uploads nothing and still returns true.
                if (dic.ContainsKey(strCLID))
                {
                    List<ImageInfo> lt = dic[strCLID];
                    string strFileName = string.Empty;
                    // Same delete-then-upload passes as UploadAllImages, limited to this CLID.
                    for (int i = lt.Count - 1; i >= 0; i--)
                    {
                        if (lt[i].NeedUpLoad && lt[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(lt[i].FilePath);
                            if (string.IsNullOrEmpty(lt[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, lt[i].CLID, strFileName))
                                {
                                    lt.RemoveAt(i);
                                }
                                else
                                {
                                    strInfo += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lt[i].IMGID))
                                {
                                    lt.RemoveAt(i);
                                }
                                else
                                {
                                    strInfo += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }
                    for (int i = lt.Count - 1; i >= 0; i--)
                    {
                        if (lt[i].NeedUpLoad && !lt[i].DeleteFlag)
                        {
                            if (m_cls.YW.SaveFileImageWithFile(lt[i]))
                            {
                                // The flag is cleared only on success, then the entry goes to
                                // MoveImageInfo2Download with its CLID unchanged.
                                lt[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lt[i]);
                            }
                            else
                            {
                                strFileName = Path.GetFileName(lt[i].FilePath);
                                strInfo += Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                // Failures for single files are gathered in the message, and the method returns
                // false when any occurred.
                m_strErrorMsg = strInfo;
                return string.IsNullOrEmpty(strInfo);
            }
            catch (Exception e)
            {
                // The message names the CLID whose upload failed.
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + e.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", e);
                return false;
            }
        }
        /// <summary>
        /// 获取对应材料中存在的文件
        /// </summary>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strSJMC)
        {
            try
            {
                // The download folder is named SJMC_CLID; if it already exists the server is not
                // asked again for this CLID.
                string strLocalPath = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                if (Directory.Exists(strLocalPath))
                {//存在本地文件
                    return true;
                }
                else
                {
                    // null means the request failed and ErrorMsg explains it; an empty list counts
                    // as success with nothing added.
                    List<ImageInfo> lt = m_cls.YW.GetFileImages(strLocalPath, m_curPFM.DJBH, strCLID);
                    if (lt != null)
                    {
                        if (lt.Count > 0)
                        {
                            // Downloaded entries are appended, so entries already held for the
                            // CLID are kept.
                            if (m_curPFM.DicImageList.ContainsKey(strCLID))
                            {
                                m_curPFM.DicImageList[strCLID].AddRange(lt);
                            }
                            else
                            {
                                m_curPFM.DicImageList[strCLID] = lt;
                            }
                        }
                    }
                    else
                    {
                        m_strErrorMsg = m_cls.YW.ErrorMsg;
                        return false;
                    }
                    return true;
                }
            }
            catch (Exception e)
            {
                // Exceptions become a message naming the CLID and a false result.
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + e.Message;
                return false;
            }
        }
        /// <summary>
        /// 打开本地文件并上传
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            try
            {
                // A selected row and a current manager are both required; each missing piece gets
                // its own message.
                if (dgSJCL.SelectedItem == null)
                {
                    m_strErrorMsg = "请在材料列表选择目标材料。";
                    return false;
                }
                if (m_curPFM == null)
                {
                    m_strErrorMsg = "未能获取当前的目录管理类。";
                    return false;
                }
                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                // Lower-case names still find the CLID and DJBH columns because DataTable column
                // lookup ignores case when names are unambiguous.
                string strCLID = drv["clid"].ToString();
                string strDJBH = drv["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                // Shared settings hold the folder files were last picked from.
                Common.Models.CommonSetting config = VelsaTo.Common.Helpers.MySetting.Get<Common.Models.CommonSetting >(new Common.Models.CommonSetting(), "");
                System.Windows.Forms.OpenFileDialog openFileDialog= new System.Windows.Forms.OpenFileDialog();
                // Falls back to the user's Pictures folder when no folder is remembered.
                openFileDialog.InitialDirectory = string.IsNullOrEmpty(config.LastUploadFilePath)?Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) :config.LastUploadFilePath;
                openFileDialog.Filter = "所有图文文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf";
                openFileDialog.Multiselect = true;
                openFileDialog.FilterIndex = 1;
                if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] fileNames = openFileDialog.FileNames;
                    string strSourceFile = string.Empty;
                    string strDestFile = string.Empty;
                    List<ImageInfo> lt = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < fileNames.Length; i++)
                    {
                        // Each copied file gets the XH that GetMaxXH returns for this CLID at that
                        // moment.
                        int iMaxXH = m_curPFM.GetMaxXH(strCLID);
                        strSourceFile = fileNames[i];
                        // Copies into the SJMC_CLID local folder under the original file name; the
                        // SJMC part comes from m_strCurSelSJMC, the CLID from this row.
                        strDestFile = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), Path.GetFileName(strSourceFile));
                        FileLib.CopyFile(strSourceFile, strDestFile, true);
                        ImageInfo model = new ImageInfo();
                        model.DJBH = strDJBH;
                        model.CLID = strCLID;
                        model.FilePath = strDestFile;
                        model.XH = iMaxXH;
                        model.NeedUpLoad = true;
                        // Files are only queued with NeedUpLoad here; the upload buttons send
                        // them.
                        lt.Add(model);
                    }
                    // FileName is the first selected file, so its folder is remembered for next
                    // time. A cancelled dialog changes nothing and still returns true.
                    config.LastUploadFilePath = Path.GetDirectoryName(openFileDialog.FileName);
                    VelsaTo.Common.Helpers.MySetting.Save(config, "");
                }
                return true;
            }
            catch (Exception e)
            {
                m_strErrorMsg = "选择本地文件出现异常->" + e.Message;
                MyLog.Log("选择本地文件出现异常", e);
                return false;
            }
        }
        #endregion

        #region 右边操作4
        #region 第1块
        #region 图片操作
        /// <summary>
        /// 图片列表选中时，切换到编辑页
        /// </summary>
        private void m_imgList_CellClick()
        {
            // A thumbnail click always moves to the edit tab (index 1) before opening.
            this.Cursor = System.Windows.Input.Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;
            int iIndex = m_imgList.SelectedIndex;
            string strFileName = m_imgList.SelectedFileName;
            // The extension is compared lower-cased, so .PDF also counts; pdf files are listed but
            // not opened in the editor.
            string speFix = VelsaTo.Common.Helpers.MyIO.GetPostfixStr(strFileName).ToLower();
            if (speFix == ".pdf")
            {
                VelsaTo.Notify.MessageHelper.instanse.Warning("提示", "pdf文件暂时无法查看，如要删除请选择后点击左边删除图片进行删除。");
            }
            else
            {
                m_aximage.OpenPic(strFileName, m_strCurSelCLID);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }
        #endregion

        /// <summary>
        /// 加载数据
        /// </summary>
        /// <returns></returns>
        private bool LoadData()
        {
            try
            {
                // Errors thrown by RefrashData land in the catch, which reports them and disables
                // the toolbar.
                RefrashData();
                // Makes dgSJCL.SelectedValue the CLID, which UploadSelectedImages reads.
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception e)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + e.Message, NotificationImage.warning);
                MyLog.Log("加载扫描材料列表出现异常", e);
                ScanEnable(false);
                return false;
            }
        }
        /// <summary>
        /// 扫描控件是否可用
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            // One switch for the whole toolbar; OpenAndShowCLID turns it back on when a row opens.
            this.toolBar_Menu.IsEnabled = bEnable;
        }
        #endregion
        private bool RefrashData()
        {
            // The grid binds to the returned DataView; m_dtData is its table and m_dtBackUp a
            // separate copy made with DataTable.Copy.
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            // An empty material list disables the toolbar.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }
        #endregion

        #region tab1
        #region 第1块
        /// <summary>
        /// 开关图像的视频
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }
        /// <summary>
        /// 拍活快照
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // A photo needs a connected camera; otherwise the user is told and nothing is
                // written.
                if(! camera.isConnected)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！" );
                    return;
                }
                
                // Photos go into the SJMC_CLID local folder of the opened row.
                string strDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                // Starts at GetMaxXH and steps up until the file path is free. Example: GetMaxXH
                // gives 4 and the file for 4 exists, so 5 is tried; XH records the number actually
                // used.
                int iMaxXH = m_curPFM.GetMaxXH(m_strCurSelCLID);
                string strFilePath = m_curPFM.GetFilePath(strDir,iMaxXH.ToString());
                while (File.Exists(strFilePath))
                {
                    iMaxXH++;
                    strFilePath = m_curPFM.GetFilePath(strDir, iMaxXH.ToString());
                }
                FileLib.CreateDirectory(strFilePath);
                bool bRes = camera.TakePhoto(strFilePath);
                // If the capture fails nothing is added to the list.
                if (!bRes) return;
                // The photo is added to ImageList flagged for upload; OpenPic then shows it in the
                // thumbnails and the pending count.
                ImageInfo model = new ImageInfo();
                model.CLID = m_strCurSelCLID;
                model.FilePath = strFilePath;
                model.XH = iMaxXH;
                model.NeedUpLoad = true;
                ImageList.Add(model);
                OpenPic();
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "拍照出现异常："+ex.Message, NotificationImage.warning);
            }
        }
        /// <summary>
        /// 刷新摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }
        #endregion
        /// <summary>
        /// 切换摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The button is disabled during Switch so clicks cannot overlap; both the success
                // and the error path restore it and the cursor.
                this.Cursor = System.Windows.Input.Cursors.Wait;
                this.btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
        }
        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            // Same path as the editor's delete action, including the confirmation.
            DelImages();
        }
        #endregion

        #region tab2

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            // Cleared first so a message left by an earlier action is not shown again.
            m_strErrorMsg = string.Empty;

            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传",m_strErrorMsg);
            }
            else
            {
                // On success OpenPic refreshes the thumbnails and the pending label.
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // Covers every manager and every CLID, not just the opened row.
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // On success the new files appear through OpenPic.
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                OpenPic();
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }
        #endregion
        #region 第2块
        /// <summary>
        /// 摄像头属性
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
        }
        /// <summary>
        /// 设置窗体
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The settings dialog is given the device list, so it opens only with at least one
            // device.
            if(camera.GetVideoDevices().Count == 0)
            {
                VelsaTo.Notify.MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！" );
                return;
            }
            FormConfig_Comm config = new FormConfig_Comm();
            // The dialog gets the same settings key the camera and InitCamera read.
            config.Name = "CameraConfig_CommScan_XX";
            config.videoDevices = camera.GetVideoDevices();
            config.ShowDialog();
            
        }
        #endregion
        /// <summary>
        /// 释放内存
        /// </summary>
        internal bool Dispose()
        {
            try
            {
                // Releases in order: camera, editor image, then each manager's scan folder; an
                // exception stops the rest, is logged, and gives false.
                camera.Dispose();
                
                m_aximage.Clear();
                
                // DelCurYWScanDir runs for every manager, that is for every DJBH preloaded or
                // opened here.
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                return true;
            }
            catch (Exception e)
            {
                MyLog.Log(e);
                return false;
            }
        }

        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            // Reloads only the grid; the existing managers and their image lists stay as they are.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        #region 视频属性
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // With no devices the placeholder item is selected and nothing happens.
            if (camera.GetVideoDevices().Count != 0)
            {
                // The current device is closed before another is set.
                camera.Close();
                // SelectedIndex matches GetVideoDevices order because InitCamera added the names
                // in that order.
                camera.SetVideoDevice(new AForge.Video.DirectShow.VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));
                // Refilling clears the resolution list first, which raises
                // cbxResolution_SelectionChanged with index -1; that handler ignores -1.
                EnumeratedSupportedFrameSizes(camera.GetVideoDevice());
                // CameraIndex picks the rotation entry ResizeVideo reads.
                camera.CameraIndex = cbxCamera.SelectedIndex;
                // Only the first device selection applies the saved ResultionIndex[0]; after that,
                // a device change leaves the resolution list unselected until the user picks.
                if (isFirstResolutionSelected)
                {
                    CameraConfig_Comm cameraConfig = VelsaTo.Common.Helpers.MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan_XX", "Camera");
                    cbxResolution.SelectedIndex = cameraConfig.ResultionIndex[0];
                }
            }
        }
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)

        {
            cbxResolution.Items.Clear();
            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;

                foreach (VideoCapabilities caps in videoCapabilities)
                {
                    // Entries follow VideoCapabilities order, e.g. "1920 x 1080", so a list index
                    // is also a capability index.
                    cbxResolution.Items.Add(string.Format("{0} x {1}", caps.FrameSize.Width, caps.FrameSize.Height));
                }

                if (videoCapabilities.Length == 0)
                {
                    // A device with no capabilities shows one text entry; the resolution handler
                    // checks camera.videoCapabilities before using any index.
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception e)
            {
                // Errors reading capabilities are shown and logged, and the list keeps whatever
                // was added before the error.
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(e);
            }
        }
        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Acts only with a real selection and a non-empty capability list on the camera.
            if (camera.videoCapabilities != null && camera.videoCapabilities.Length != 0 && cbxResolution.SelectedIndex != -1)
            {
                camera.Close();
                camera.ResultionIndex = cbxResolution.SelectedIndex;
                // The first pick, made from saved settings during startup, closes the camera and
                // records the index without calling Open; later picks reopen it with the new
                // resolution.
                if (isFirstResolutionSelected)
                {
                    isFirstResolutionSelected = false;
                }
                else
                    camera.Open();
            }
        }
        #endregion
        private void ResizeVideo()
        {
            try
            {
                // Called each second from the task in InitCamera; without a device there is
                // nothing to size.
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }
                // An index outside the capability list throws, and the catch below resets
                // ResultionIndex to 0 so the next tick uses the first capability.
                VideoCapabilities videoCapability = camera.GetVideoDevice().VideoCapabilities[camera.ResultionIndex];
                //根据画面长宽自动缩放显示画面。
                Graphics graphic = Graphics.FromHwnd(CameraHost.Handle);
                // Horizontal DPI over 96 turns WPF units into pixels; at 144 DPI the factor is
                // 1.5.
                double dpi = graphic.DpiX / 96F;
                int width = (int)(border_camera.ActualWidth * dpi);
                int height = (int)(border_camera.ActualHeight * dpi);
                // For 90 or 270 degree rotation the frame's width and height swap roles in the
                // fit.
                if (((CameraConfig)camera.config).CameraRotate[camera.CameraIndex] == 摄像头旋转.Rotate90 || ((CameraConfig)camera.config).CameraRotate[camera.CameraIndex] == 摄像头旋转.Rotate270)
                {
                    int newWidth = 0;
                    int newHeight = 0;
                    double zoom = 1;
                    //先将摄像头宽度缩放到最大（ 当摄像头高度小于窗口 ）
                    newWidth = (int)(border_camera.ActualWidth * dpi);
                    // Fit to the width first, then to the height if too tall. Example: a rotated
                    // 1920 x 1080 frame in a 600 x 400 box at factor 1: zoom 600/1080 ≈ 0.556
                    // gives height 1066, too tall, so height 400, zoom 400/1920 ≈ 0.208, width
                    // 225.
                    zoom = (double)newWidth / videoCapability.FrameSize.Height;
                    newHeight = (int)(videoCapability.FrameSize.Width * zoom);
                    //若摄像头高度大于窗口则调整为高度缩放到最大（ 当摄像头高度大于窗口 ）
                    if (newHeight > (border_camera.ActualHeight * dpi))
                    {
                        newHeight = (int)(border_camera.ActualHeight * dpi);
                        zoom = (double)newHeight / videoCapability.FrameSize.Width;
                        newWidth = (int)(videoCapability.FrameSize.Height * zoom);
                    }
                    // The host child's size is set through the dispatcher.
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        CameraHost.Child.Width = newWidth;
                        CameraHost.Child.Height = newHeight;
                    }));
                }
                else
                {
                    int newWidth = 0;
                    int newHeight = 0;
                    double zoom = 1;
                    //先将摄像头宽度缩放到最大（ 当摄像头高度小于窗口 ）
                    newWidth = (int)(border_camera.ActualWidth * dpi);
                    // Same fit without rotation. Example: 1920 x 1080 in 600 x 400 gives zoom
                    // 600/1920 = 0.3125 and height 337, which fits, so the child becomes 600 x
                    // 337.
                    zoom = (double)newWidth / videoCapability.FrameSize.Width;
                    newHeight = (int)(videoCapability.FrameSize.Height * zoom);
                    //若摄像头高度大于窗口则调整为高度缩放到最大（ 当摄像头高度大于窗口 ）
                    if (newHeight > (border_camera.ActualHeight * dpi))
                    {
                        newHeight = (int)(border_camera.ActualHeight * dpi);
                        zoom = (double)newHeight / videoCapability.FrameSize.Height;
                        newWidth = (int)(videoCapability.FrameSize.Width * zoom);
                    }
                    // Applied through BeginInvoke as in the rotated case.
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        CameraHost.Child.Width = newWidth;
                        CameraHost.Child.Height = newHeight;
                    }));
                }
            }
            catch (Exception)
            {
                // Any failure falls back to the first resolution index.
                camera.ResultionIndex = 0;
            }
        }
    }
}
