/*
 * Drives one business item's scanning screen. It lists the item's materials (DJBH, CLID, SJMC, YS
 * rows) from the owning ScanWork's YW service and downloads each selected material's existing
 * pages into a local folder. New pages come from the camera or from local files, and the hosted
 * editor edits, saves or deletes them. Per-page NeedUpLoad and DeleteFlag marks later drive the
 * server delete and upload passes. Shared state is m_lsPFM (one file manager per DJBH), m_curPFM
 * (the manager of the selected row), m_strCurSelCLID and ImageList, all set by a grid selection
 * through OpenAndShowCLID, SetIndexValue and OpenPic. Node, SetArgs and DJBHList must be ready
 * before Loaded.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using AForge.Video.DirectShow;
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using SouthCameraScan;
using System.Windows.Input;
using DalteTia;
using System.Threading.Tasks;
using System.Threading;
using System.Windows.Forms.Integration;
using PhotoSprite;
using Spire.Pdf;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan : UserControl
    {
        public int KeyID;

        /// <summary>
        /// Material table, one row per DJBH and CLID pair with SJMC and YS columns. RefrashData
        /// replaces it from YW.GetSJCL, and SetArgs can overwrite it.
        /// </summary>
        private DataTable m_dtData { get; set; }
        /// <summary>
        /// Snapshot copied from m_dtData on every RefrashData call.
        /// </summary>
        private DataTable m_dtBackUp { get; set; }

        /// <summary>
        /// Write-only. The ScanWork supplies the YW data service and IsForbidden, and it receives
        /// this control's CheckUpload and Dispose callbacks in UserControl_Loaded, so it must be
        /// assigned first.
        /// </summary>
        public ScanWork Node
        {
            set
            {
                m_cls = value;
            }
        }
        /// <summary>
        /// WPF can raise Loaded again when the control re-enters the visual tree. Without this flag
        /// the camera host, editor callbacks, camera list and material loading would all be set up
        /// a second time.
        /// </summary>
        private bool isLoad = false;
        private string m_strErrorMsg = String.Empty;
        /// <summary>
        /// One file manager per DJBH. Upload-all, HasFileNotUpload and Dispose walk every entry, so
        /// a manager missing from this list is never uploaded or cleaned up.
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager of the DJBH of the selected grid row. Camera capture, editing, deletion, single
        /// upload and local import all work through it, so it is null until SetArgs or a row
        /// selection assigns it.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;
        public string DJBH = "";
        /// <summary>
        /// Distinct DJBH values of m_dtData in first-seen order, rebuilt by SetNavigatorState.
        /// </summary>
        public List<string> DJBHList = new List<string>();
        private ScanWork m_cls = null;

        /// <summary>
        /// Grid index of the current material. The previous index moves into m_iLastSelIndex on
        /// each SetIndexValue call.
        /// </summary>
        private int m_iCurSelIndex = -1;
        private int m_iLastSelIndex = -1;
        /// <summary>
        /// CLID of the selected material. It keys the image list, the thumbnail lookups, the editor
        /// and the target folder for new pages.
        /// </summary>
        private string m_strCurSelCLID = String.Empty;
        /// <summary>
        /// SJMC of the selected material. Combined with a CLID it forms the "SJMC_CLID" folder name
        /// for captured and imported pages.
        /// </summary>
        private string m_strCurSelSJMC = "";
        /// <summary>
        /// Page count taken from the YS column. It keeps its old value when YS is empty.
        /// </summary>
        private int m_iCurSelCLYS = 0;
        /// <summary>
        /// Page entries of the current CLID, fetched from m_curPFM.GetImageList. AddNavigate shows
        /// them as thumbnails, and captured photos are appended here.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// Image editor hosted through ImgSpriteHost. Its AfterImageSaved and ImageDelete callbacks
        /// lead back into ImageEndEdit and DelImages.
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();
        /// <summary>
        /// Last CLID and DJBH that OpenAndShowCLID handled, so selecting the same material again
        /// skips the download and reset.
        /// </summary>
        private string m_strPreCLID = "";
        private string m_strPreDJBH = "";

        /// <summary>
        /// The config key "CameraConfig_CommScan" is also used by MySetting.Get in InitCamera and
        /// cbxCamera_SelectionChanged and by the settings dialog, so all of them read and write one
        /// camera configuration.
        /// </summary>
        ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommScan");

        /// <summary>
        /// True until the first resolution selection. That first choice only records the index, and
        /// later choices close and reopen the camera.
        /// </summary>
        bool isFirstResolutionSelected = true;

        public CommScan()
        {
            InitializeComponent();
            // Clicking a thumbnail opens the page in the editor, or converts a PDF for the viewer.
            m_imgList.ItemClick += m_imgList_CellClick;
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            // The camera preview and the editor are WinForms controls, so they are placed into
            // WindowsFormsHost children before any camera or editor call.
            CameraHost.Child = camera.GetCameraControl();
            ImgSpriteHost.Child = m_aximage;
            m_aximage.New();
            m_aximage.AfterImageSaved = this.ImageEndEdit;
            m_aximage.ImageDelete = this.DelImages;
            // InitCamera must run first. Selecting a device in the combo box raises
            // cbxCamera_SelectionChanged, which binds the device and fills the resolution list.
            InitCamera();
            InitBusiness();
            isLoad = true;
            // Hands this control's upload check and cleanup to the owning ScanWork, so camera shutdown and local
            // scan folder removal run when the work item is closed; m_cls must be set through Node
            // before Loaded.
            m_cls.CheckUpload = HasFileNotUpload;
            m_cls.Dispose = this.Dispose;
        }

        /// <summary>
        /// Editor callback after a save. An empty preCLID means the page belongs to the current
        /// material. A file that its manager does not report as new is copied under its own name
        /// into the directory that GetLocalFilePath returns for that name, and the source is then
        /// deleted, so the edited page ends up among the local pages. The entry is then marked for
        /// upload, reselected and shown again. The method always returns true.
        /// </summary>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            ImageInfo info = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_curPFM.IsNew(strFileName))
            {
                string strNewName = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, strNewName, true);
                info.FilePath = strNewName;
                FileLib.DeleteFile(strFileName);
            }
            info.NeedUpLoad = true;
            m_imgList.SelectedFileName = info.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// oValue[0] is the material table and oValue[1] the file manager, which becomes m_curPFM.
        /// The editor receives its DJBH and the "SCAN" type so that saves are tagged with the
        /// current business number.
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
        /// Fills the device combo box in GetVideoDevices order, so the combo index maps directly
        /// onto the device list. A device whose name matches the first configured name is
        /// preselected, otherwise index 0 is chosen, which is the placeholder entry when no device
        /// exists. The background task resizes the preview once a second until camera.isDispose
        /// turns true. Dispatcher.Invoke blocks that task until each resize has run on the UI
        /// thread.
        /// </summary>
        private void InitCamera()
        {
            camera.Init();
            String curCarma = "";
            CameraConfig_Comm cfg = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
            if (camera.GetVideoDevices().Count != 0)
            {
                foreach (FilterInfo ff in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(ff.Name);
                    if (ff.Name==cfg.Name[0])
                    {
                        curCarma = cfg.Name[0];
                    }
                }
            }
            else
            {
                cbxCamera.Items.Add("未找到设备！");
            }
            if (!String.IsNullOrEmpty(curCarma))
            {
                cbxCamera.SelectedItem = curCarma;
            }
            else
                cbxCamera.SelectedIndex = 0;
            Task.Factory.StartNew(() =>
            {
                while (!camera.isDispose)
                {
                    this.Dispatcher.Invoke(new Action(ResizeVideo));
                    Thread.Sleep(1000);
                }
            });

            
        }



        /// <summary>
        /// 初始化并且根据业务传来的参数打开业务对应的扫描材料
        /// </summary>
        private void InitBusiness()
        {
            LoadData();
            SetNavigatorState();
            //根据业务的所有材料ID打开影像
            if (DJBHList.Count > 0)
            {
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (var pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }

        /// <summary>
        /// Collects distinct DJBH values in row order and returns early on a null or empty table,
        /// which leaves DJBHList unchanged.
        /// </summary>
        private void SetNavigatorState()
        {
            if (m_dtData == null || m_dtData.Rows.Count == 0)
                return;
            string strDJBH = string.Empty;
            List<string> lsDJBH = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                strDJBH = dr["DJBH"].ToString();
                if (!lsDJBH.Contains(strDJBH))
                {
                    lsDJBH.Add(strDJBH);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(lsDJBH);
            if (lsDJBH.Count < 2)
                return;
            lsDJBH.Insert(0, "全部");
        }

        /// <summary>
        /// Button2 (Cancel) is the default answer, so pressing Enter does not delete. Selected
        /// pages are only flagged with DeleteFlag and NeedUpLoad. The server delete and the removal
        /// from the list happen in the upload passes. Returns false when the user cancels, the list
        /// is empty or nothing is selected.
        /// </summary>
        private bool DelImages()
        {
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question,
                System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iImgCount = m_imgList.CellsCount;
                    if (iImgCount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strCurSelIMGID = string.Empty;

                    ImageInfo imgcur = null;
                    string[] selectedFileNames = m_imgList.SelectedFileNames;
                    if (selectedFileNames == null || selectedFileNames.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    foreach (string fileName in selectedFileNames)
                    {
                        // Pages are looked up under the current CLID, so the selection must belong
                        // to the material shown.
                        imgcur = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, fileName);
                        imgcur.DeleteFlag = true;
                        imgcur.NeedUpLoad = true;
                    }
                    // Clearing the selection makes OpenPic blank the editor instead of showing a
                    // flagged page.
                    m_imgList.SelectedFileName = "";
                    OpenPic();
                    return true;
                }
                catch (Exception ex)
                {
                    MessageHelper.instanse.Error("异常", ex.Message);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 打开并显示对应材料ID的扫描件
        /// </summary>
        private void OpenAndShowCLID()
        {
            if (dgSJCL.SelectedIndex < 0)
            {
            }
            else
            {
                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                var strClid = drv["CLID"].ToString();
                var strDJBH = drv["DJBH"].ToString();
                var strSjmc = drv["SJMC"].ToString();
                if (m_strPreCLID == strClid && m_strPreDJBH == strDJBH)
                {
                    return;
                }
                var strLind = drv["YS"].ToString();
                m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                if (m_curPFM == null)
                {
                    m_curPFM = new LocalPathFileManageWPF(strDJBH);
                    m_lsPFM.Add(m_curPFM);
                    SetArgs(new object[] { m_dtData, m_curPFM });
                }
                bool bLoadSuccess = DownLoadImages(strDJBH, strClid, strSjmc);
                if (!bLoadSuccess)
                {
                    MessageHelper.instanse.Error("扫描", m_strErrorMsg);
                }
                m_curPFM.CLID = strClid;
                m_strPreCLID = strClid;
                // The order of the values must match what SetIndexValue reads: grid index, CLID,
                // YS page count, SJMC.
                SetIndexValue(new object[]{this.dgSJCL.SelectedIndex, strClid,
                   strLind, strSjmc });
                m_strPreDJBH = strDJBH;
                ScanEnable(true);
            }
        }


        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // Cursors are reset only on normal return; an exception inside leaves the wait cursor
            // set.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 为当前扫描件对应的参数成员赋值
        /// </summary>
        public void SetIndexValue(object[] oValue)
        {
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID; //确定选择的材料
            m_strCurSelSJMC = oValue[3].ToString();
            string strYS = oValue[2].ToString();
            if (!String.IsNullOrEmpty(strYS))
                m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();
        }


        /// <summary>
        /// Refreshes the thumbnails and pending counts through AddNavigate. Only when tab 1 (the
        /// editor tab) is active does it open the selected file, or blank the editor when nothing
        /// is selected. Errors are shown and turned into false.
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                string strCurDownLoadDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strCurDownLoadDir);
                if (tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {
                        if (m_imgList.CellsCount > 0 && (!string.IsNullOrEmpty(m_imgList.SelectedFileName)))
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
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.Error);
                return false;
            }
        }

        #region 导航相关操作
        /// <summary>
        /// For example, five entries with two marked for upload and one marked for upload and
        /// deletion give "2张待传,1张待删". An empty ImageList leaves the label text unchanged.
        /// </summary>
        public void AddNavigate(string strFileDir)
        {
            m_imgList.AddFiles(ImageList);
            if (ImageList.Count > 0)
            {
                int iNeedUploadCount = 0;
                int iDeleteUploadCount = 0;
                foreach (ImageInfo file in ImageList)
                {
                    if (file.NeedUpLoad)
                    {
                        if (file.DeleteFlag)
                        {
                            iDeleteUploadCount++;
                        }
                        else
                        {
                            iNeedUploadCount++;
                        }
                    }
                }
                if (iNeedUploadCount > 0 || iDeleteUploadCount > 0)
                    lblDiscription.Text = String.Format("{0}张待传,{1}张待删", iNeedUploadCount, iDeleteUploadCount);
                else
                    lblDiscription.Text = "";
            }
        }

        #endregion

        #region 数据上传下载

        /// <summary>
        /// True as soon as any entry of any manager has NeedUpLoad set, including pages only
        /// flagged for deletion. Returns false when m_lsPFM is empty.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach (LocalPathFileManageWPF pfm in m_lsPFM)
            {
                var dic = pfm.DicImageList;
                List<ImageInfo> lsImage = new List<ImageInfo>();
                foreach (var item in dic)
                {
                    lsImage = item.Value;
                    foreach (var o in lsImage)
                    {
                        if (o.NeedUpLoad)
                            return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// For every manager and every CLID list, a first pass removes flagged pages on the server
        /// and a second pass uploads the rest. Both loops run backwards so RemoveAt does not shift
        /// entries still to be visited. Per-file failures are collected line by line, and the
        /// result is true only when none occurred.
        /// </summary>
        private bool UploadAllImages()
        {
            try
            {
                if (m_cls.IsForbidden())
                {
                    this.m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strErrorMsg = string.Empty;
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    var dic = pfm.DicImageList;
                    List<ImageInfo> lsImage = new List<ImageInfo>();
                    foreach (var item in dic)
                    {
                        lsImage = item.Value;
                        for (int i = lsImage.Count - 1; i >= 0; i--)
                        {
                            // A page without an IMGID is deleted by DJBH, CLID and file name. A
                            // failed delete leaves the entry marked for a later retry and is
                            // reported.
                            if (lsImage[i].NeedUpLoad && lsImage[i].DeleteFlag)
                            {
                                if (string.IsNullOrEmpty(lsImage[i].IMGID) ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, lsImage[i].CLID, Path.GetFileName(lsImage[i].FilePath)) : m_cls.YW.DelFileImageWithImgid(lsImage[i].IMGID))
                                {
                                    lsImage.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsImage[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        // A successfully saved entry loses NeedUpLoad and is moved into the
                        // manager's download set. During the move its CLID is set to the name of
                        // its file's grandparent folder, and the real CLID is restored afterwards.
                        // For a file ".../X/Y/3.jpg" the move sees CLID "X".
                        for (int i = lsImage.Count - 1; i >= 0; i--)
                        {
                            if (lsImage[i].NeedUpLoad && !lsImage[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(lsImage[i]))
                                {
                                    lsImage[i].NeedUpLoad = false;
                                    DirectoryInfo di = new DirectoryInfo(Path.GetDirectoryName(lsImage[i].FilePath));
                                    var tmpCLID = lsImage[i].CLID;
                                    lsImage[i].CLID = di.Parent.Name;
                                    pfm.MoveImageInfo2Download(lsImage[i]);
                                    lsImage[i].CLID = tmpCLID;
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsImage[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                // The next OpenPic then shows a blank editor, since uploaded or deleted files may
                // have been moved or removed.
                m_imgList.SelectedFileName = "";
                this.m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                this.m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// Works like UploadAllImages but only for the grid's SelectedValue, which is the CLID
        /// because LoadData sets SelectedValuePath, and only within m_curPFM. When the manager
        /// holds no list for that CLID, nothing is sent and the result is true.
        /// </summary>
        public bool UploadSelectedImages()
        {
            if (dgSJCL.SelectedValue == null)
            {
                this.m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            string strCLID = dgSJCL.SelectedValue.ToString();
            if (String.IsNullOrEmpty(strCLID))
            {
                this.m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            try
            {
                if (m_cls.IsForbidden())
                {
                    this.m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strErrorMsg = string.Empty;
                var dic = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                if (dic.ContainsKey(strCLID))
                {
                    var lsInfo = dic[strCLID];
                    string strErrFilExtension = string.Empty;
                    // Pages without an IMGID are deleted on the server by DJBH, CLID and file
                    // name, otherwise by IMGID. Only a successful delete removes the entry.
                    for (int i = lsInfo.Count - 1; i >= 0; i--)
                    {
                        if (lsInfo[i].NeedUpLoad && lsInfo[i].DeleteFlag)
                        {
                            strErrFilExtension = Path.GetFileName(lsInfo[i].FilePath);
                            if (string.IsNullOrEmpty(lsInfo[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, lsInfo[i].CLID, strErrFilExtension))
                                {
                                    lsInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + strErrFilExtension + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lsInfo[i].IMGID))
                                {
                                    lsInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + strErrFilExtension + "]删除出错。";
                                }
                            }
                        }
                    }
                    // Unlike UploadAllImages, the entry is moved into the download set with its
                    // own CLID unchanged.
                    for (int i = lsInfo.Count - 1; i >= 0; i--)
                    {
                        if (lsInfo[i].NeedUpLoad && !lsInfo[i].DeleteFlag)
                        {
                            if (m_cls.YW.SaveFileImageWithFile(lsInfo[i]))
                            {
                                lsInfo[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lsInfo[i]);
                            }
                            else
                            {
                                strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsInfo[i].FilePath) + "]上传出错。";
                            }
                        }
                    }
                }
                // Returns false when single files failed; the failures are collected in
                // m_strErrorMsg, one per line.
                this.m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                this.m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// Pages are cached in a folder named from SJMC and CLID. For example SJMC "Contract" and
        /// CLID "12" give the folder for "Contract_12". If that folder already exists, the server
        /// is not asked again. Otherwise the fetched entries are appended to, or become, the
        /// manager's list for the CLID. A null result means the service failed, and its ErrorMsg is
        /// kept for the caller.
        /// </summary>
        private bool DownLoadImages(string strDJBH, String strCLID, string strSJMC)
        {
            try
            {
                string sDownLoadFileDir = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                if (Directory.Exists(sDownLoadFileDir))
                {
                    return true;
                }
                List<ImageInfo> lsFiles = m_cls.YW.GetFileImages(sDownLoadFileDir, m_curPFM.DJBH, strCLID);
                if (lsFiles != null)
                {
                    if (lsFiles.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsFiles);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsFiles;
                        }
                    }
                }
                else
                {
                    this.m_strErrorMsg = m_cls.YW.ErrorMsg;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                this.m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 选择本地文件并直接添加到扫描件列表中
        /// </summary>
        private bool OpenLocalFile()
        {
            try
            {
                if (dgSJCL.SelectedItem == null)
                {
                    this.m_strErrorMsg = "请在材料列表选择目标材料。";
                    return false;
                }
                if (m_curPFM == null)
                {
                    this.m_strErrorMsg = "未能获取当前的目录管理类。";
                    return false;
                }

                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                string strClid = drv["clid"].ToString();
                string strDJBH = drv["djbh"].ToString();
                if (string.IsNullOrEmpty(strClid))
                {
                    this.m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                var cfg = MySetting.Get<CommonSetting>(new CommonSetting());
                System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
                dlg.InitialDirectory = string.IsNullOrEmpty(cfg.LastUploadFilePath) ? System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures) : cfg.LastUploadFilePath;
                dlg.Filter = "所有图文文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf";
                dlg.Multiselect = true;
                dlg.FilterIndex = 1;
                if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] filenames = dlg.FileNames;
                    string strOldFileNames = string.Empty;
                    string strNewFileNames = string.Empty;
                    List<ImageInfo> lsInfo = m_curPFM.GetImageList(strClid);
                    for (int j = 0; j < filenames.Length; j++)
                    {
                        int curMaxXH = m_curPFM.GetMaxXH(strClid);
                        strOldFileNames = filenames[j];
                        strNewFileNames = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strClid), curMaxXH + Path.GetExtension(strOldFileNames));
                        DalteTia.FileLib.CopyFile(strOldFileNames, strNewFileNames, true);
                        ImageInfo ii = new ImageInfo();
                        ii.DJBH = strDJBH;
                        ii.CLID = strClid;
                        ii.FilePath = strNewFileNames;
                        ii.XH = curMaxXH;
                        ii.NeedUpLoad = true;
                        lsInfo.Add(ii);
                    }
                    // FileName is the first picked file, so its folder becomes the starting folder
                    // the next time the dialog opens.
                    cfg.LastUploadFilePath = Path.GetDirectoryName(dlg.FileName);
                    MySetting.Save(cfg);
                }
                return true;
            }
            catch (Exception ex)
            {
                this.m_strErrorMsg = "选择本地文件出现异常->" + ex.Message;
                MyLog.Log("选择本地文件出现异常", ex);
                return false;
            }
        }
        #endregion



        /// <summary>
        /// The extension is compared in lower case, so ".PDF" also goes to the viewer. A PDF is
        /// shown on tab 2 after clearing the viewer and converting the file to XPS. Other files
        /// open in the editor on tab 1 under the current CLID.
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            int index = m_imgList.SelectedIndex;
            string imgName = m_imgList.SelectedFileName;
            string type = MyIO.GetPostfixStr(imgName).ToLower();
            if (type == ".pdf")
            {
                tabCamAndView.SelectedIndex = 2;
                this.pdfSpriteHost.OpenWordFile("");
                PdfDocument doc = new PdfDocument();
                doc.LoadFromFile(imgName);
                // Only the extension is changed to ".xps"; the XPS is written next to the source
                // and reused by the viewer.
                string xpsname = Path.ChangeExtension(imgName, ".xps");
                doc.SaveToFile(xpsname, Spire.Pdf.FileFormat.XPS);
                this.pdfSpriteHost.OpenWordFile(xpsname);
            }
            else
            {
                tabCamAndView.SelectedIndex = 1;
                m_aximage.OpenPic(imgName, this.m_strCurSelCLID);
            }

            this.Cursor = Cursors.Arrow;
        }


        /// <summary>
        /// 加载数据
        /// </summary>
        private bool LoadData()
        {
            try
            {
                RefrashData();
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

        /// <summary>
        /// Binds the grid to the view returned by GetSJCL. An empty table disables the toolbar
        /// here, and only OpenAndShowCLID enables it again.
        /// </summary>
        private bool RefrashData()
        {
            DataView dvSJCL = m_cls.YW.GetSJCL();
            m_dtData = dvSJCL.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dvSJCL;
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        /// <summary>
        /// Starts from GetMaxXH and increments while a file with that number exists. For example,
        /// with a maximum of 3 and files 3.jpg and 4.jpg present, the photo becomes number 5. A
        /// false result from TakePhoto adds nothing. The new entry is marked for upload, and
        /// OpenPic refreshes the thumbnails and counts.
        /// </summary>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                //判断存放图片的目录存在
                string dir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                int curMaxXH = m_curPFM.GetMaxXH(m_strCurSelCLID);
                string path = m_curPFM.GetFilePath(dir, curMaxXH + "");
                while (System.IO.File.Exists(path))
                {
                    curMaxXH = curMaxXH + 1;
                    path = m_curPFM.GetFilePath(dir, curMaxXH + "");
                }
                FileLib.CreateDirectory(path);
                bool b = camera.TakePhoto(path);
                if (!b) return;
                ImageInfo ii = new ImageInfo();
                ii.CLID = m_strCurSelCLID;
                ii.FilePath = path;
                ii.XH = curMaxXH;
                ii.NeedUpLoad = true;
                ImageList.Add(ii);

                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        /// <summary>
        /// The button stays disabled during the switch to block repeated clicks, and it is
        /// re-enabled on both the success and the error path.
        /// </summary>
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.Wait;
                btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                Common.MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        /// <summary>
        /// The message field is cleared first, so only errors from this upload are shown. On
        /// success OpenPic redraws the counts.
        /// </summary>
        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = String.Empty;
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", this.m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Same flow as the single upload, but over every manager, with failures shown as errors.
        /// </summary>
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = String.Empty;
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", this.m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = String.Empty;
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", this.m_strErrorMsg);
            }
            else
            {
                OpenPic();
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
        }

        /// <summary>
        /// The dialog writes under the same "CameraConfig_CommScan" key, and the stored name and
        /// resolution index are read back when the camera is next selected.
        /// </summary>
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
            }
            else
            {
                FormConfig_Comm cfgForm = new FormConfig_Comm() {
                    Name = "CameraConfig_CommScan" };
                cfgForm.videoDevices = camera.GetVideoDevices();
                

                cfgForm.ShowDialog();
            }
        }

        /// <summary>
        /// Runs through ScanWork's Dispose callback. It stops the camera, which the one-second
        /// resize loop checks through camera.isDispose, clears the editor and removes each
        /// manager's local scan folder. Exceptions are logged and reported as false.
        /// </summary>
        internal bool Dispose()
        {
            bool flag;
            try
            {
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                flag = true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                flag = false;
            }
            return flag;
        }

        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// The guard matters because the placeholder entry exists when no device is present. The
        /// selected index doubles as the device index, the current device is closed before the new
        /// one is bound, and the resolution list is refilled. On the first selection the saved
        /// resolution index is applied, which raises cbxResolution_SelectionChanged.
        /// </summary>
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (camera.GetVideoDevices().Count != 0)
            {
                camera.Close();
                camera.SetVideoDevice(new VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));
                EnumeratedSupportedFrameSizes(camera.GetVideoDevice());
                camera.CameraIndex = cbxCamera.SelectedIndex;
                if (isFirstResolutionSelected)
                {
                    CameraConfig_Comm configCamera = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
                    cbxResolution.SelectedIndex = configCamera.ResultionIndex[0];
                }

            }
        }
 
        /// <summary>
        /// Adds one "W x H" entry per capability in VideoCapabilities order, for example "1920 x
        /// 1080", so the combo index equals the capability index that ResizeVideo reads. A device
        /// with no capabilities gets a single "Not supported" entry.
        /// </summary>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            cbxResolution.Items.Clear();
            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;
                foreach (VideoCapabilities capabilty in videoCapabilities)
                {
                    cbxResolution.Items.Add(string.Format("{0} x {1}",
                        capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }

                if (videoCapabilities.Length == 0)
                {
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(ex);
            }
        }

        /// <summary>
        /// An index of -1 is ignored. The first valid choice only stores ResultionIndex without
        /// opening the camera, and every later choice closes the camera, stores the index and
        /// reopens it.
        /// </summary>
        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (camera.videoCapabilities != null
                   && camera.videoCapabilities.Length != 0
                   && cbxResolution.SelectedIndex != -1)
            {
                camera.Close();
                camera.ResultionIndex = cbxResolution.SelectedIndex;

                if (isFirstResolutionSelected)
                {
                    isFirstResolutionSelected = false;
                }
                else
                camera.Open();
            }
        }

        /// <summary>
        /// 自适应大小
        /// </summary>
        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }
                VideoCapabilities videoResolution = camera.GetVideoDevice().VideoCapabilities[camera.ResultionIndex];

                System.Drawing.Graphics graph = System.Drawing.Graphics.FromHwnd(CameraHost.Handle);
                double curDPI = graph.DpiX / 96F;
                // A rotation of 90 or 270 degrees turns the frame's height into the displayed
                // width, so the two frame sides are used the other way round.
                if (camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._90 || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._270)
                {
                    int newWidth = 0;
                    int newHeight = 0;
                    double scale = 1;
                    newWidth = (int)(border_camera.ActualWidth * curDPI);
                    scale = (double)newWidth / videoResolution.FrameSize.Height;
                    newHeight = (int)(videoResolution.FrameSize.Width * scale);
                    if (newHeight > border_camera.ActualHeight * curDPI)
                    {
                        newHeight = (int)(border_camera.ActualHeight * curDPI);
                        scale = (double)newHeight / videoResolution.FrameSize.Width;
                        newWidth = (int)(videoResolution.FrameSize.Height * scale);
                    }
                    // The polling loop runs this method on the UI thread through the Dispatcher;
                    // the size is then applied by a queued Dispatcher call with the values
                    // captured by the closure.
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
                    double scale = 1;
                    newWidth = (int)(border_camera.ActualWidth * curDPI);
                    scale = (double)newWidth / videoResolution.FrameSize.Width;
                    newHeight = (int)(videoResolution.FrameSize.Height * scale);
                    if (newHeight > border_camera.ActualHeight * curDPI)
                    {
                        newHeight = (int)(border_camera.ActualHeight * curDPI);
                        scale = (double)newHeight / videoResolution.FrameSize.Height;
                        newWidth = (int)(videoResolution.FrameSize.Width * scale);
                    }
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        CameraHost.Child.Width = newWidth;
                        CameraHost.Child.Height = newHeight;
                    }));
                }
            }
            catch (Exception)
            {
                // Any failure, such as a stored index beyond the device's capabilities, resets the
                // resolution index to 0, so the next one-second tick uses the first capability.
                camera.ResultionIndex = 0;
            }
        }
    }
}
