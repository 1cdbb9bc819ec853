/*
 * Runs a person-photo capture page that pairs a document-camera preview with an image editor and a
 * grid of material rows fetched from the backend through the injected ScanWork_Photo2 node.
 * Selecting a row chooses or creates one LocalPathFileManageWPF per DJBH, downloads that row's
 * images once, and fills the thumbnail list. Photos, imported files, edits and deletions only set
 * flags on ImageInfo entries (NeedUpLoad, DeleteFlag); nothing reaches the server until one of the
 * upload paths sends the deletes first and then the saves. The node must be assigned before Loaded
 * fires, because loading hands it the pending-upload check and the cleanup callback and reads its
 * YW service.
 */
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using SouthCameraScan;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// UCJYScan_Photo2.xaml 的交互逻辑
    /// </summary>
    public partial class UCJYScan_Photo2 : UserControl
    {
        #region 词语
        public int KeyID = 0;
        DataTable m_dtData = null;
        /// <summary>
        /// Snapshot of the material table, copied on every refresh.
        /// </summary>
        DataTable m_dtBackUp = null;
        /// <summary>
        /// Active file manager. It holds the first DJBH's manager after InitBusiness, and after any
        /// row selection it is the same object as m_curPFM, because SetArgs is given that manager.
        /// </summary>
        LocalPathFileManageWPF m_LocalPathFileManage = null;
        /// <summary>
        /// Last error text. Worker methods set it and return false, and the button handlers show
        /// it.
        /// </summary>
        string m_strErrorMsg = string.Empty;
        /// <summary>
        /// One file manager per distinct DJBH. The upload-all path, the pending check and Dispose
        /// all walk every entry in this list.
        /// </summary>
        List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager for the DJBH of the row opened last. It stays null until a row is selected, so
        /// the upload-selected, local-import and delete paths depend on a prior selection.
        /// </summary>
        LocalPathFileManageWPF m_curPFM = null;
        /// <summary>
        /// Written into the DJBH of each photo's ImageInfo. Nothing in this control assigns it.
        /// </summary>
        public string DJBH = "";
        string m_strLX = "";
        /// <summary>
        /// Distinct DJBH values from the loaded rows, in first-seen order. SetNavigatorState fills
        /// it.
        /// </summary>
        public List<string> DJBHList = new List<string>();
        ScanWork_Photo2 m_cls = null;
        /// <summary>
        /// Write-only injection point. Loaded, RefrashData and the upload methods dereference it,
        /// so it must be set before the control loads.
        /// </summary>
        public ScanWork_Photo2 Node
        {
            set { m_cls = value; }
        }
        /// <summary>
        /// Grid row index of the current selection. SetIndexValue moves the previous value into
        /// m_iLastSelIndex.
        /// </summary>
        int m_iCurSelIndex = -1;
        int m_iLastSelIndex = -1;
        int m_iCurSelPageIndex = 1;
        string m_strCurSelCLID = string.Empty;
        int m_iCurSelCLYS = 0;
        /// <summary>
        /// Images of the current material. SetIndexValue replaces it with the manager's list, and
        /// AddNavigate renders it and counts its pending entries.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        /// <summary>
        /// Image editor hosted in ImgSpriteHost. Its save and delete callbacks are wired to
        /// ImageEndEdit and DelImages on load.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();

        #region  摄像头
        AxDOCCAMERAOCXLib.AxDoccameraOcx m_camera = null;
        /// <summary>
        /// Wrapper that supplies the camera control and handles power, restart, properties and
        /// capture.
        /// </summary>
        ScanCamera_Doccamera camera = new ScanCamera_Doccamera();
        #endregion 摄像头

        /// <summary>
        /// Loaded can fire more than once. This flag is set only after a successful setup, so the
        /// hosting and wiring run once, and a failed attempt is retried on the next Loaded.
        /// </summary>
        bool isLoad = false;
        /// <summary>
        /// IMGID of the row opened last. OpenAndShowCLID compares against it to skip reloading the
        /// same row.
        /// </summary>
        string m_strPreCLID = string.Empty;
        string m_strPreDJBH = string.Empty;
        int m_iLastImageIndex = -1;
        /// <summary>
        /// Clicking a thumbnail opens that image in the editor.
        /// </summary>
        public UCJYScan_Photo2()
        {
            InitializeComponent();
            m_imgList.ItemClick += m_imgList_CellClick;
        }

        /// <summary>
        /// Setup order: get the camera control, put the camera and editor into their hosts,
        /// register the editor and node callbacks, initialise the camera, then load the data.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (isLoad)
                    return;
                m_camera = camera.GetCameraControl() as AxDOCCAMERAOCXLib.AxDoccameraOcx;

                CameraHost.Child = m_camera;
                ImgSpriteHost.Child = m_aximage;
                m_aximage.AfterImageSaved = ImageEndEdit;
                m_aximage.ImageDelete = DelImages;
                m_cls.CheckUpload = HasFileNotUpload;
                m_cls.Dispose = Dispose;
                camera.Init();
                InitBusiness();
                isLoad = true;
            }
            catch (Exception ex)
            {
                // A COM exception here comes from the camera control, so the warning points to the
                // driver installation. Any other failure shows only its message.
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！" + ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
            }
        }

        /// <summary>
        /// Called by the editor after it saves an image. preCLID chooses the material, and an empty
        /// value falls back to the current one. A file that the manager does not report as new is
        /// copied, under the same name, into the directory GetLocalFilePath gives for that name.
        /// The ImageInfo is repointed there and the saved file is deleted. In every case the image
        /// is flagged for upload, reselected in the thumbnail list and reopened.
        /// </summary>
        bool ImageEndEdit(string strFileName,string  preCLID)
        {
            ImageInfo info = m_LocalPathFileManage.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_LocalPathFileManage.IsNew(strFileName))
            {
                string strNewFilePath = Path.Combine(Path.GetDirectoryName(m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, strNewFilePath, true);
                info.FilePath = strNewFilePath;
                FileLib.DeleteFile(strFileName);
            }
            info.NeedUpLoad = true;
            m_imgList.SelectedFileName = info.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// Expects oValue[0] as the material DataTable and oValue[1] as a non-null
        /// LocalPathFileManageWPF. That manager becomes the active one and is set to jpg files, and
        /// the editor gets its DJBH and the SCAN type.
        /// </summary>
        public void SetArgs(object[] oValue)
        {
            m_dtData = oValue[0] as DataTable;
            m_LocalPathFileManage = oValue[1] as LocalPathFileManageWPF;
            m_LocalPathFileManage.FileType = "jpg";
            m_aximage.DJBH = m_LocalPathFileManage.DJBH;
            m_aximage.Type = "SCAN";
        }
        #endregion
        #region 方法
        /// <summary>
        /// Loads the grid, collects the distinct DJBH values, then creates one manager per DJBH and
        /// activates the first. If no DJBH is collected, no manager is created here.
        /// </summary>
        private void InitBusiness()
         {
             LoadData();
            SetNavigatorState(); 
            if (DJBHList.Count > 0)
            {
                DJBHList.ForEach(x => m_lsPFM.Add(new LocalPathFileManageWPF(x)));
                SetArgs(new object[] { m_dtData, m_lsPFM[0] });
            }
        }

        /// <summary>
        /// Rebuilds DJBHList from the DJBH column without duplicates. For example, rows with DJBH
        /// A, A, B give [A, B]. An empty or null table leaves DJBHList as it was.
        /// </summary>
        void SetNavigatorState()
        {
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string strDJBH = string.Empty;
            List<string> lsCLX = new List<string>();
            foreach(DataRow dr in m_dtData.Rows)
            {
                strDJBH = dr["DJBH"].ToString();
                if (!lsCLX.Contains(strDJBH))
                {
                    lsCLX.Add(strDJBH);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(lsCLX);
            if (lsCLX.Count < 2) return;
            lsCLX.Insert(0, "全部");
        }
        #endregion


        /// <summary>
        /// Asks for confirmation, then only marks the selected thumbnails as deleted and pending
        /// upload. Server deletion happens later in an upload method. It returns false on cancel,
        /// on an empty list or on no selection.
        /// </summary>
        bool DelImages()
        {
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iCellsCount = m_imgList.CellsCount;
                    if (iCellsCount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strFileName = string.Empty;
                    ImageInfo curImageInfo = null;
                    string[] arrFiles = m_imgList.SelectedFileNames;
                    if (arrFiles == null || arrFiles.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    // Each file is looked up under the current material only. DeleteFlag together
                    // with NeedUpLoad is the pair that the upload passes treat as a server delete.
                    foreach (var item in arrFiles)
                    {
                        curImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, item);
                        curImageInfo.DeleteFlag = true;
                        curImageInfo.NeedUpLoad = true;
                    }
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
        /// Opens the selected grid row. Its IMGID column serves as the material id. The method
        /// finds or creates the manager for the row's DJBH and activates it, downloads the images
        /// if needed, and then loads the image list.
        /// </summary>
        private void OpenAndShowCLID()
        {
            if (dgSJCL.SelectedIndex < 0 || dgSJCL.CurrentCell == null)
            {
                return;
            }
            DataRowView drv = dgSJCL.SelectedItem as DataRowView;
            string strCLID = drv["IMGID"].ToString();
            string strDJBH= drv["DJBH"].ToString();
            // Reselecting a row whose IMGID equals the previous one does nothing, so that row is
            // not reloaded.
            if (m_strPreCLID.Equals(strCLID))
            {
                return;
            }
            string strLX = drv["LX"].ToString();
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM == null)
             {
                 m_curPFM = new LocalPathFileManageWPF(strDJBH);
                 m_lsPFM.Add(m_curPFM);
             }
             SetArgs(new object[] { m_dtData, m_curPFM });
            // A failed download is reported, but the row is still opened with whatever is already
            // held locally.
            bool bRet = DownLoadImages(strDJBH, strCLID, strLX);
            if (!bRet)
            {
                MessageHelper.instanse.Error("扫描", m_strErrorMsg);
            }
            m_curPFM.CLID = strCLID;
            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strLX});
            m_strPreCLID = strCLID;
            m_strPreDJBH = strDJBH;
            // Re-enables the toolbar, which RefrashData or LoadData may have disabled.
            ScanEnable(true);
        }
        

        /// <summary>
        /// Shows a wait cursor while the row is opened, since that may involve a server download.
        /// </summary>
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

   
        /// <summary>
        /// 传递当前可选择的材料项信息
        /// </summary>
        /// <param name="oValue">可选择材料项部分信息</param>
        public void SetIndexValue(object[] oValue)
        {
            // oValue holds the grid index, the material id and the LX value, in that order. LX
            // later prefixes photo file names.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_LocalPathFileManage.CLID = m_strCurSelCLID;
            m_strLX = oValue[2].ToString();
            // Swaps in the manager's list for the new material and clears the thumbnail selection,
            // so OpenPic shows a blank editor until a thumbnail is chosen.
            ImageList = m_LocalPathFileManage.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();
        }

        /// <summary>
        /// Refreshes the thumbnails and the pending counts. When the view tab (index 1) is active,
        /// it opens the selected file in the editor, or starts a blank image if nothing is selected
        /// or the list is empty. It returns false only when an exception was shown.
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                string strPath = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strPath);
                if (tabCamAndView.SelectedIndex == 1)
                {
                    int imgCnt = m_imgList.CellsCount;
                    if (imgCnt > 0)
                    {
                        if (imgCnt > 0 && !string.IsNullOrEmpty(m_imgList.SelectedFileName))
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

        /// <summary>
        /// Loads ImageList into the thumbnail control and summarises pending work. An entry counts
        /// as a pending delete when both NeedUpLoad and DeleteFlag are set, and as a pending upload
        /// when only NeedUpLoad is set. For example, one upload and one delete give "1张待传,1张待删".
        /// With an empty ImageList the label keeps its previous text.
        /// </summary>
        public void AddNavigate(string strFileDir)
        {
            m_imgList.AddFiles(ImageList);
            if (ImageList.Count > 0)
            {
                int iUpload=0;
                int iDelete = 0;
                foreach (ImageInfo info in ImageList)
                {
                    if (info.NeedUpLoad)
                    {
                        if (info.DeleteFlag)
                        {
                            iDelete++;
                        }
                        else
                        {
                            iUpload++;
                        }
                    }
                }
                if(iUpload>0||iDelete>0)
                    this.lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iUpload,iDelete);
                else
                    this.lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// Given to the node as CheckUpload. It returns true as soon as any image of any DJBH and
        /// any material still has NeedUpLoad set.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach (var pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> diclist = pfm.DicImageList;
                List<ImageInfo> itemimageinfos = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> item in diclist)
                {
                    itemimageinfos = item.Value;
                    foreach (ImageInfo info in itemimageinfos)
                    {
                        if (info.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Sends all pending changes for every DJBH and every material. Each list is processed in
        /// two passes: server deletes first, then uploads. It returns false when the node reports
        /// no access, or when any file fails, with the collected message left in m_strErrorMsg.
        /// </summary>
        bool UploadAllImages()
        {
            try
            {
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strMsg = string.Empty;
                foreach (var pfm in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> diclist = pfm.DicImageList;
                    List<ImageInfo> itemimageinfos = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> item in diclist)
                    {
                        itemimageinfos = item.Value;
                        // Walking backwards keeps RemoveAt from shifting entries that have not
                        // been visited yet.
                        for (int i = itemimageinfos.Count - 1; i >= 0; i--)
                        {
                            if (itemimageinfos[i].NeedUpLoad && itemimageinfos[i].DeleteFlag)
                            {
                                // An image with no IMGID is deleted on the server by DJBH,
                                // material and file name. Otherwise it is deleted by IMGID. A
                                // failed delete stays in the list with its flags, so a later
                                // upload retries it.
                                bool bDeleted = string.IsNullOrEmpty(itemimageinfos[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, itemimageinfos[i].CLID, Path.GetFileName(itemimageinfos[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(itemimageinfos[i].IMGID);
                                if (bDeleted)
                                {
                                    itemimageinfos.RemoveAt(i);
                                }
                                else
                                {
                                    strMsg += Environment.NewLine + "文件[" + Path.GetFileName(itemimageinfos[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        // Anything still pending after deletions is uploaded, except flagged
                        // deletes whose server delete failed. Per-file failures are collected,
                        // and the method then returns false.
                        for (int i = itemimageinfos.Count - 1; i >= 0; i--)
                        {
                            if (itemimageinfos[i].NeedUpLoad && !itemimageinfos[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(itemimageinfos[i]))
                                {
                                    itemimageinfos[i].NeedUpLoad = false;
                                    pfm.MoveImageInfo2Download(itemimageinfos[i]);
                                }
                                else
                                {
                                    strMsg += Environment.NewLine + "文件[" + Path.GetFileName(itemimageinfos[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                m_imgList.SelectedFileName = "";
                m_strErrorMsg = strMsg;
                return string.IsNullOrEmpty(strMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// Same two-pass delete-then-upload as UploadAllImages, but only for the material whose
        /// CLID is the grid's SelectedValue, inside the DJBH manager of the row opened last. If
        /// that manager has no entry for the CLID, the method returns true without doing anything.
        /// </summary>
        public bool UploadSelectedImages()
        {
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
                // If no row has been opened yet, m_curPFM is null, and the exception that follows
                // is reported through the catch block with the CLID in the message.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strMsg = string.Empty;
                Dictionary<string, List<ImageInfo>> diclist = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                if (diclist.ContainsKey(strCLID))
                {
                    List<ImageInfo> itemimageinfos = diclist[strCLID];
                    string strFileName = string.Empty;
                    // Walking backwards keeps RemoveAt from skipping entries. Failed deletes keep
                    // their flags for the next attempt.
                    for (int i = itemimageinfos.Count - 1; i >= 0; i--)
                    {
                        if (itemimageinfos[i].NeedUpLoad && itemimageinfos[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(itemimageinfos[i].FilePath);
                            if (string.IsNullOrEmpty(itemimageinfos[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, itemimageinfos[i].CLID, strFileName))
                                {
                                    itemimageinfos.RemoveAt(i);
                                }
                                else
                                {
                                    strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(itemimageinfos[i].IMGID))
                                {
                                    itemimageinfos.RemoveAt(i);
                                }
                                else
                                {
                                    strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }

                        }
                    }
                    for (int i = itemimageinfos.Count - 1; i >= 0; i--)
                    {
                        if (itemimageinfos[i].NeedUpLoad && !itemimageinfos[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(itemimageinfos[i].FilePath);
                            if (m_cls.YW.SaveFileImageWithFile(itemimageinfos[i]))
                            {
                                itemimageinfos[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(itemimageinfos[i]);
                            }
                            else
                            {
                                strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                // Per-file failures are collected into the message, and the method returns false
                // when any occurred, so the caller shows this text.
                m_strErrorMsg = strMsg;
                return string.IsNullOrEmpty(strMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// Downloads a material's images into the manager's download directory once. If that
        /// directory already exists, the server is not contacted. Otherwise the returned list is
        /// appended to, or becomes, the dictionary entry for the material. A null result fails with
        /// the service's error text. An empty list adds nothing and succeeds.
        /// </summary>
        bool DownLoadImages(string strDJBH,string strCLID,string strLX="")
        {
            try
            {
                string strDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(strDir))
                {
                    return true;
                }
                List<ImageInfo> lsObj = m_cls.YW.GetFileImages(strDir, m_curPFM.DJBH, strCLID, strLX);
                if (lsObj != null)
                {
                    if (lsObj.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsObj);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsObj;
                        }
                    }
                }
                else
                {
                    m_strErrorMsg = m_cls.YW.m_strErrorMsg;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// Imports image files chosen by the user into the selected material. Each file is copied
        /// into the local directory, named by the next sequence number plus its extension, and
        /// added to the material's list flagged for upload. Cancelling the dialog returns true with
        /// nothing changed.
        /// </summary>
        bool OpenLocalFile()
        {
            try
            {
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
                // As in OpenAndShowCLID, the IMGID column is taken as the material id.
                string strCLID = drv["IMGID"].ToString();
                string strDJBH = drv["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                CommonSetting commonSetting = MySetting.Get(new CommonSetting());
                System.Windows.Forms.OpenFileDialog fd = new System.Windows.Forms.OpenFileDialog();
                // The dialog opens in the folder used last time, or in My Pictures when none is
                // stored.
                fd.InitialDirectory = string.IsNullOrEmpty(commonSetting.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : commonSetting.LastUploadFilePath;
                fd.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                fd.Multiselect = true;
                fd.FilterIndex = 1;
                if (fd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] files = fd.FileNames;
                    string strLocalFile = string.Empty;
                    string strNewFile = string.Empty;
                    List<ImageInfo> lsobj = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < files.Length; i++)
                    {
                        // GetMaxXH is called again for each file, after the previous file's entry
                        // has been added to the list.
                        int iMaxXH = m_curPFM.GetMaxXH(strCLID);
                        strLocalFile = files[i];
                        // For example, a sequence number of 3 and "a.png" give "3.png" in the
                        // material's local directory, and an existing file there is overwritten.
                        strNewFile = Path.Combine(m_curPFM.GetLocalFileDir(strCLID), iMaxXH + Path.GetExtension(strLocalFile) );
                        FileLib.CopyFile(strLocalFile, strNewFile, true);
                        ImageInfo info = new ImageInfo();
                        info.DJBH = strDJBH;
                        info.CLID = strCLID;
                        info.FilePath = strNewFile;
                        info.XH = iMaxXH;
                        info.NeedUpLoad = true;
                        lsobj.Add(info);
                    }
                    // FileName is the first selected file, so its folder is stored as the next
                    // starting directory.
                    commonSetting.LastUploadFilePath = Path.GetDirectoryName(fd.FileName);
                    MySetting.Save(commonSetting);
                }
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "选择本地文件出现异常->" + ex.Message;
                MyLog.Log("选择本地文件出现异常", ex);
                return false;
            }
        }
        #region 按钮事件
        /// <summary>
        /// Captures a single person photo for the current material. It requires a connected camera
        /// and allows capture only while GetMaxXH returns 1. The file name combines LX, material
        /// id, an underscore and that number: LX "A" and material "123" give "A123_1". The new
        /// entry carries the material id as IMGID, is flagged for upload and is added to ImageList.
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
                string strLocalFileDir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                string strYWLSCDir = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);
                string iMaxXH = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID).ToString();
                // Any sequence number other than 1 means this material is treated as already
                // having its photo, and a warning is shown instead.
                if (iMaxXH != "1")
                {
                    MessageHelper.instanse.Warning("提示", "当前模式下（人像采集），该人员只能拍摄一张照片！");
                    return;
                }
                string strFileName=m_LocalPathFileManage.GetFilePath(strLocalFileDir, m_strLX+m_strCurSelCLID + "_"+ iMaxXH);
                FileLib.CreateDirectory(strFileName);
                // When the camera reports a failed capture, the method returns silently without
                // adding any entry.
                if (!camera.TakePhoto(strFileName)) return;

                ImageInfo info = new ImageInfo();
                info.DJBH = DJBH;
                info.CLID = m_strCurSelCLID;
                info.IMGID = m_strCurSelCLID;
                info.FilePath = strFileName;
                info.XH = int.Parse(iMaxXH);
                info.NeedUpLoad = true;
                ImageList.Add(info);

                OpenPic();
            }
            catch(Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }
        #endregion
        /// <summary>
        /// Switches to the view tab and opens the clicked thumbnail under the current material.
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;
            int iIndex = m_imgList.SelectedIndex;
            string strFilePath = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strFilePath, m_strCurSelCLID);
            this.Cursor = Cursors.Arrow;
        }

        #region 加载
        /// <summary>
        /// Reloads the grid. The grid's SelectedValue becomes the CLID column, which
        /// UploadSelectedImages reads. On failure the error is shown and logged and the toolbar is
        /// disabled, so the error is not left in m_strErrorMsg.
        /// </summary>
        bool LoadData()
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

        void ScanEnable(bool bEnable)
        {
            toolBar_Menu.IsEnabled = bEnable;
        }
        /// <summary>
        /// Fetches the material view from the node, keeps its table and a copy, and binds the grid.
        /// An empty result disables the toolbar, and it stays disabled until a row is opened.
        /// </summary>
        bool RefrashData()
        {
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }
        #endregion
        #region 摄像头

        /// <summary>
        /// Sets the camera index to 1 before toggling power. The reload handler below does the same
        /// before restarting.
        /// </summary>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.CameraIndex = 1;
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.CameraIndex = 1;
            camera.Restart(null);
        }
        #endregion

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        #region 按钮事件


        /// <summary>
        /// Clears the previous error first, so the message shown comes only from this upload. On
        /// success OpenPic refreshes the pending counts.
        /// </summary>
        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Same flow as the upload-selected handler, but for every DJBH, and a failure is shown as
        /// an error.
        /// </summary>
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// After a successful import, OpenPic shows the new entries in the thumbnails.
        /// </summary>
        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                OpenPic();
            }
            this.Cursor = Cursors.Arrow;
        }


        #endregion

        /// <summary>
        /// Opens the camera wrapper's property settings.
        /// </summary>
        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.SetProperty();
        }
        #region 销毁
        /// <summary>
        ///发送退出消息时调用
        /// </summary>
        /// <returns></returns>
        bool Dispose()
        {
            try
            {
                // Given to the node as its Dispose callback. It releases the camera, clears the
                // editor and deletes the current scan directory of each DJBH manager. Any
                // exception is logged and turns into a false result.
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }
        #endregion

        //重新刷新数据单列表
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            // Reloads the material list. LoadData reports its own errors, so the message shown
            // here is whatever m_strErrorMsg held before.
            this.Cursor = Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Shows the camera configuration window modally.
                FormConfig_DocCamera config = new FormConfig_DocCamera();
                config.ShowDialog();
            }
            catch(Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log(ex);
            }
        }

        private void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            if (!AddSJCL())
            {
                MessageHelper.instanse.Error("添加材料", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Opens the person dialog owned by the parent window, or by the main window when the
        /// parent is not a Window. On confirmation it saves the person to the server with the "add"
        /// action. Cancelling returns true without changes.
        /// </summary>
        bool AddSJCL()
        {
            try
            {
                WinPersonPicture personPicture = new WinPersonPicture();
                personPicture.Owner = this.Parent is System.Windows.Window ? this.Parent as System.Windows.Window : Application.Current.MainWindow;
                if (personPicture.ShowDialog().Value)
                {
                    YW_PERSONPICTURES person = personPicture.DATA;
                    // A failed add is reported; otherwise the list is reloaded and the last row is
                    // selected as the new person.
                    bool blnRet=m_cls.YW.SePersonPicture(person, "add");
                    if (!blnRet)
                    {
                        m_strErrorMsg = m_cls.YW.m_strErrorMsg;
                        return false;
                    }
                    RefrashData();
                    dgSJCL.SelectedItem = m_dtData.DefaultView[m_dtData.Rows.Count - 1];
                }
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "添加收件材料出现错误->" + ex.Message;
                return false;
            }
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            if (!DoDelete())
            {
                MessageHelper.instanse.Error("删除材料",m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Deletes the selected person on the server after a Yes/No confirmation, then removes that
        /// person's local material directory and reloads the grid. A declined confirmation sets
        /// "操作已取消" and returns false, so the handler shows it as an error.
        /// </summary>
        bool DoDelete()
        {
            try
            {
                if (dgSJCL.SelectedItem == null)
                {
                    return false;
                }

                DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                string XM = drv["XM"].ToString();
                string imageid = drv["imgid"].ToString();
                if (!(System.Windows.MessageBoxResult.Yes == System.Windows.MessageBox.Show
                    ("删除人员[" + XM + "]，会连同删除当前人员的扫描图片，是否继续删除?", "删除", System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question)))
                {
                    m_strErrorMsg = "操作已取消";
                    return false;
                }
                // The server call gets the row's DJBH and IMGID. If it fails, the service's error
                // text is reported and local files are left untouched.
                if (!m_cls.YW.DeletePersonPicture(drv["DJBH"].ToString(), imageid))
                {
                    m_strErrorMsg = m_cls.YW.m_strErrorMsg;
                    return false;
                }
                // The local directory is removed through m_curPFM, the manager of the row opened
                // last.
                m_curPFM.DelCurSLCLDir(imageid);
                RefrashData();
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "材料删除出现错误->" + ex.Message;
                return false;
            }
        }

    }
}
