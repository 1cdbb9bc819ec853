/*
 * A WPF control for one scanning step. The user picks a material row in a grid, that row's images
 * are loaded from the backend into a per-DJBH local file manager, and images are then added from a
 * document camera or from local files and uploaded. UserControl_Loaded places the camera OCX and
 * the PhotoSprite editor into their hosts, registers callbacks on the ScanWork_Photo node and
 * calls InitBusiness to fill the grid. Selecting a row runs OpenAndShowCLID, DownLoadImages,
 * SetIndexValue and OpenPic in that order. Editing, capturing, importing and deleting only change
 * local files and the NeedUpLoad/DeleteFlag marks. The two upload methods then send those marks to
 * the backend.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using VelsaTo.Common;
using SouthCameraScan;
using System.Linq;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Camera;
using AxDOCCAMERAOCXLib;
using VelsaTo.Notify;
using DalteTia;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using System.Windows.Input;
using VelsaTo.Server;
using Cursors = System.Windows.Input.Cursors;


namespace VelsaTo.Pages.Scan.DocCamera
{
    /// <summary>
    /// 窗体 UCJYScan_Photo
    /// </summary>
    public partial class UCJYScan_Photo
    {
        public int KeyID = 0;
        /// <summary>
        /// Material table from the backend. RefrashData and SetArgs both overwrite it.
        /// </summary>
        private DataTable m_dtData;
        /// <summary>
        /// Snapshot of the material table, taken on each refresh.
        /// </summary>
        private DataTable m_dtBackUp;
        /// <summary>
        /// Active file manager read by the capture, edit, delete and thumbnail paths. SetArgs
        /// replaces it, so it is always the manager most recently passed there.
        /// </summary>
        private LocalPathFileManageWPF m_LocalPathFileManage;
        /// <summary>
        /// One manager per DJBH. Upload-all, HasFileNotUpload and Dispose walk every entry, so a
        /// manager that is not added here is never uploaded or cleaned.
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager of the row last opened in the grid. After a selection it is the same object as
        /// m_LocalPathFileManage.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;
        /// <summary>
        /// Filled by worker methods that return false and shown by the click handlers, which clear
        /// it before each call.
        /// </summary>
        private string m_strErrorMsg = string.Empty;
        /// <summary>
        /// DJBH written into photos captured with the camera.
        /// </summary>
        public string DJBH = "";
        /// <summary>
        /// LX of the selected row, used as the prefix of captured file names.
        /// </summary>
        private string m_strLX = "";
        /// <summary>
        /// Distinct DJBH values of the grid, in first-seen order.
        /// </summary>
        public List<string> DJBHList = new List<string>();
        /// <summary>
        /// Node that supplies the backend (YW) and the forbidden check. It must be set through Node
        /// before Loaded runs, because Loaded writes callbacks into it.
        /// </summary>
        private ScanWork_Photo m_cls = null;
        public ScanWork_Photo Node
        {
            set { this.m_cls = value; }
        }
        private int m_iCurSelIndex = -1;
        private int m_iLastSelIndex = -1;
        private int m_iCurSelPageIndex = 1;
        /// <summary>
        /// CLID of the selected material. It is the key for every image lookup in the active
        /// manager.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        private int m_iCurSelCLYS = 0;
        AxDoccameraOcx m_camera;
        /// <summary>
        /// Image list of the selected CLID taken from the active manager. Thumbnails are drawn from
        /// it, and captured photos are appended to it.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        /// <summary>
        /// Image viewer and editor. Its save and delete callbacks lead back into ImageEndEdit and
        /// DelImages.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();
        private ScanCamera_Doccamera camera = new ScanCamera_Doccamera();
        #region 构造函数，加载函数
        /// <summary>
        /// 窗体 UCJYScan_Photo（无参数）初始化
        /// </summary>
        public UCJYScan_Photo()
        {
            this.InitializeComponent();
            // A thumbnail click opens that image in the editor.
            this.m_imgList.ItemClick += m_imgList_CellClick;
        }

        /// <summary>
        /// Guards against a repeated Loaded event. It is set only after setup succeeds, so a failed
        /// load is retried the next time the control loads.
        /// </summary>
        bool isLoad = false;
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (isLoad)
                {
                    return;
                };
             
                //初始化状态 
                m_camera = (AxDoccameraOcx)camera.GetCameraControl();
                // The camera control has to be in its host before camera.Init runs below.
                CameraHost.Child = m_camera;

                ImgSpriteHost.Child = m_aximage;
                // After the editor saves, ImageEndEdit relocates the file and marks it for upload.
                m_aximage.AfterImageSaved = ImageEndEdit; ;
                m_aximage.ImageDelete = DelImages;

                // The node can ask whether any image is still pending, and it can release the
                // camera and the local folders through Dispose.
                this.m_cls.CheckUpload = HasFileNotUpload;
                this.m_cls.Dispose = Dispose;

                camera.Init();
                InitBusiness();
                isLoad = true;

            }
            catch (System.Exception ex)
            {
                // A COM exception comes from the camera control, so its message adds a hint about
                // the driver install.
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！"+ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
             
            }

        }

        /// <summary>
        /// CLID and DJBH of the row last opened. OpenAndShowCLID uses them to skip a reload.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        private int m_iLastImageIndex = -1;
        /// <summary>
        /// Finds the ImageInfo by CLID (preCLID if given, otherwise the current CLID) and by path.
        /// If the manager does not treat the file as new, the saved file is copied into the folder
        /// the manager maps its file name to, the ImageInfo is pointed at the copy, and the source
        /// is deleted. The image is always marked for upload, reselected and redrawn, and the
        /// method returns true.
        /// </summary>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            ImageInfo image = m_LocalPathFileManage.GetImageInfoByPath(string.IsNullOrEmpty(preCLID)?m_strCurSelCLID:preCLID, strFileName);
            if (!m_LocalPathFileManage.IsNew(strFileName))
            {
                string dstName = Path.Combine(Path.GetDirectoryName(m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, dstName, true);
                image.FilePath = dstName;
                FileLib.DeleteFile(strFileName);
            }
            image.NeedUpLoad = true;


            m_imgList.SelectedFileName = image.FilePath;   

            OpenPic();
            return true;
        }


        /// <summary>
        /// oValue[0] is the material table and oValue[1] the manager that becomes active. The
        /// manager's file type is set to jpg, and the editor gets its DJBH and the type SCAN.
        /// </summary>
        public void SetArgs(Object[] oValue)
        {
            this.m_dtData = oValue[0] as DataTable;
            this.m_LocalPathFileManage = oValue[1] as LocalPathFileManageWPF;
            this.m_LocalPathFileManage.FileType = "jpg";
            this.m_aximage.DJBH = this.m_LocalPathFileManage.DJBH;
            this.m_aximage.Type = "SCAN";

        }

        #endregion
        #region 自定义成员
        /// <summary>
        /// 初始化业务对象
        /// </summary>
        /// 从后台加载数据
        private void InitBusiness()
        {
            // Fills the grid, collects the DJBH values, then creates one manager per DJBH and
            // makes the first one active. If the grid is empty, no manager is created here.
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                DJBHList.ForEach(o => { m_lsPFM.Add(new LocalPathFileManageWPF(o)); });
                this.SetArgs(new object[] { m_dtData, m_lsPFM[0]});
            }
        }

       


        /// <summary>
        /// Collects each DJBH once, in row order. For example, rows A, B, A give [A, B]. A null or
        /// empty table returns early and leaves DJBHList unchanged.
        /// </summary>
        private void SetNavigatorState()
        {
            if (m_dtData == null) return;
            if (m_dtData.Rows.Count == 0) return;
            string djbh = string.Empty;
            List<string> lsDJBH = new List<string>();

            foreach (DataRow drItem in m_dtData.Rows)
            {
                djbh = drItem["DJBH"].ToString();
                if (!lsDJBH.Contains(djbh))
                {
                    lsDJBH.Add(djbh);
                }

            }
            DJBHList.Clear();
            DJBHList.AddRange(lsDJBH);
            if (lsDJBH.Count < 2) return;
            lsDJBH.Insert(0, "全部");
        }


        /// <summary>
        /// 删除操作
        /// </summary>
        private bool DelImages()
        {
            // Button2 makes Cancel the default choice.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.OK)
            {
                try
                {
                    int iCount = m_imgList.CellsCount;
                    if (iCount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strFileName = string.Empty;
                    ImageInfo image = null;
                    string[] strFileNames = m_imgList.SelectedFileNames;
                    if (strFileNames == null || strFileNames.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    foreach (var item in strFileNames)
                    {
                        // Each selected path is resolved against the current CLID's list.
                        image = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, item);
                        image.DeleteFlag = true;
                        image.NeedUpLoad = true;

                    }
                    // Clearing the selection makes OpenPic show a blank editor after the redraw.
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
            else
                return false;
        }


        /// <summary>
        /// Opens the selected grid row. The CLID is read from the XM2 column here.
        /// </summary>
        private void OpenAndShowCLID()
        {
            if (dgSJCL.SelectedIndex < 0 || null == dgSJCL.CurrentCell) return;

            DataRowView drv = this.dgSJCL.SelectedItem as DataRowView;
            string strCLID = drv["XM2"].ToString();
            string strDJBH = drv["DJBH"].ToString();
            // The material id and the case number are both compared, so only the same material of
            // the same case is treated as already open and not reloaded.
            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
            {
                return;
            }
            string strLX = drv["LX"].ToString();

            // Reuses the manager for this DJBH. If none exists, one is created and registered, so
            // upload-all and Dispose also cover it.
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM == null)
            {
                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
            }
            // Makes this row's manager the active one before any download or lookup.
            this.SetArgs(new object[] { m_dtData, this.m_curPFM });
            // A failed download is reported, but the row still opens, so images already held
            // locally are shown.
            bool bResult = DownLoadImages(strDJBH, strCLID, strLX);
            if (!bResult)
            {
                MessageHelper.instanse.Error("扫描", m_strErrorMsg);
            }

            m_curPFM.CLID = strCLID;



            // Passes the grid index, the CLID and the LX to SetIndexValue, which loads the image
            // list and redraws.
            this.SetIndexValue(new object[] { this.dgSJCL.SelectedIndex, strCLID, strLX });
            // The row is recorded as open only after loading, so an exception above lets the same
            // row be tried again.
            this.m_strPreCLID = strCLID;
            this.m_strPreDJBH = strDJBH;
            ScanEnable(true);
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the download and the redraw.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
           
        }

        /// <summary>
        /// oValue holds the grid index, the CLID and the LX. The previous index moves to
        /// m_iLastSelIndex, the CLID becomes current on the active manager, and ImageList is
        /// reloaded for it. The selection is cleared, so the editor starts blank.
        /// </summary>
        public void SetIndexValue(object[] oValue)
        {
            this.m_iLastSelIndex = this.m_iCurSelIndex;
            this.m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            this.m_strCurSelCLID = oValue[1].ToString();
            this.m_LocalPathFileManage.CLID = m_strCurSelCLID;
            m_strLX = oValue[2].ToString();

            this.ImageList = m_LocalPathFileManage.GetImageList(this.m_strCurSelCLID);

            m_imgList.SelectedFileName = "";
            OpenPic();

        }
        /// <summary>
        /// 打开图片
        /// </summary>
        private bool OpenPic()
        {

            try
            {
                string strFileDir = m_LocalPathFileManage.GetCurSLCLDir(this.m_strCurSelCLID);
                AddNavigate(strFileDir);
                if (this.tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {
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
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.Error);
                return false;
            }
        }

        /// <summary>
        /// 加载缩略图
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate(string strFileDir)
        {
            m_imgList.AddFiles(ImageList);
            if (ImageList.Count> 0)
            {
                int iTotal = 0, iDel = 0;
                foreach(var item in ImageList)
                {
                    if (item.NeedUpLoad)
                    {
                        if (item.DeleteFlag)
                        {
                            iDel += 1;
                        }
                        else
                        {
                            iTotal += 1;
                        }
                    }
                }
                if(iTotal>0|| iDel > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iTotal, iDel);
                else
                    lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// Returns true at the first image with NeedUpLoad in any manager and any CLID, including
        /// images only marked for deletion. Returns false when nothing is pending or no manager
        /// exists.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach(var pFileManage in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dicData = pFileManage.DicImageList;
                List<ImageInfo> lsImageInfo = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> itemDic in dicData)
                {
                    lsImageInfo = itemDic.Value;
                    foreach (var itemImage in lsImageInfo)
                    {
                        if (itemImage.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }             
            return false;
        }

        /// <summary>
        /// For each manager and each CLID list, deletions are sent first and uploads second.
        /// Returns true only when no single file failed. Per-file errors are collected in
        /// m_strErrorMsg, and an exception is logged and returns false.
        /// </summary>
        private bool UploadAllImages()
        {

            try
            {
                // Checked first, so nothing is sent without access to the backend.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strAllErrorMsg = string.Empty;
                foreach (var pFileManage in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dicData = pFileManage.DicImageList;
                    List<ImageInfo> lsImageInfo = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> itemDic in dicData)
                    {
                        lsImageInfo = itemDic.Value;
                        // Walks backwards so that RemoveAt does not shift the entries still to be
                        // visited.
                        for (int i = lsImageInfo.Count - 1; i >= 0; i--)
                        {
                            if (lsImageInfo[i].NeedUpLoad && lsImageInfo[i].DeleteFlag)
                            {
                                string strDelFile = Path.GetFileName(lsImageInfo[i].FilePath);
                                // Images that have an IMGID are deleted by that id. Others are
                                // deleted by DJBH, CLID and file name.
                                bool bDeleted = string.IsNullOrEmpty(lsImageInfo[i].IMGID)
                                    ? this.m_cls.YW.DelFileImageWithFileName(pFileManage.DJBH, lsImageInfo[i].CLID, strDelFile)
                                    : this.m_cls.YW.DelFileImageWithImgid(lsImageInfo[i].IMGID);
                                if (bDeleted)
                                {
                                    // A failed server delete leaves the item in the list with both
                                    // flags set; the upload loop below skips it.
                                    lsImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strAllErrorMsg = strAllErrorMsg + Environment.NewLine + "文件[" + strDelFile + "]删除出错。";
                                }

                            }
                        }
                        // Second pass over what is left: images pending and not marked for
                        // deletion.
                        for (int i = lsImageInfo.Count - 1; i >= 0; i--)
                        {
                            if (lsImageInfo[i].NeedUpLoad && !lsImageInfo[i].DeleteFlag)
                            {
                                if (this.m_cls.YW.SaveFileImageWithFile(lsImageInfo[i]))
                                {
                                    // A successful upload clears the mark and hands the image to
                                    // the manager's downloaded set.
                                    lsImageInfo[i].NeedUpLoad = false;
                                    pFileManage.MoveImageInfo2Download(lsImageInfo[i]);
                                }
                                else
                                {
                                    strAllErrorMsg = strAllErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsImageInfo[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
              
                // Clears the selection so the next OpenPic starts with a blank editor.
                m_imgList.SelectedFileName = "";
                m_strErrorMsg = strAllErrorMsg;
                return string.IsNullOrEmpty(strAllErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;


            }
        }


        /// <summary>
        /// Same two-pass delete-then-upload as UploadAllImages, limited to the active manager and
        /// the CLID taken from the grid's SelectedValue. If that CLID has no list, nothing is sent
        /// and the method returns true.
        /// </summary>
        public bool UploadSelectedImages()
        {
            if (this.dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            // SelectedValue is the CLID column, because LoadData sets SelectedValuePath to it.
            string strCurCLID = this.dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strCurCLID))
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
                string strAllErrorMsg = string.Empty;
                Dictionary<string, List<ImageInfo>> dicData = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                if (dicData.ContainsKey(strCurCLID))
                {
                    List<ImageInfo> lsImageInfo = dicData[strCurCLID];

                    string strCurFile = string.Empty;

                    for (int i = lsImageInfo.Count - 1; i >= 0; i--)
                    {
                        if (lsImageInfo[i].NeedUpLoad && lsImageInfo[i].DeleteFlag)
                        {
                            strCurFile = Path.GetFileName(lsImageInfo[i].FilePath);
                            if (string.IsNullOrEmpty(lsImageInfo[i].IMGID))
                            {
                                if (this.m_cls.YW.DelFileImageWithFileName(strDJBH, lsImageInfo[i].CLID, strCurFile))
                                {
                                    lsImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strAllErrorMsg = strAllErrorMsg + Environment.NewLine + "文件[" + strCurFile + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (this.m_cls.YW.DelFileImageWithImgid(lsImageInfo[i].IMGID))
                                {
                                    lsImageInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strAllErrorMsg = strAllErrorMsg + Environment.NewLine + "文件[" + strCurFile + "]删除出错。";
                                }
                            }

                        }
                    }



                    for (int i = lsImageInfo.Count - 1; i >= 0; i--)
                    {
                        if (lsImageInfo[i].NeedUpLoad && !lsImageInfo[i].DeleteFlag)
                        {
                            strCurFile = Path.GetFileName(lsImageInfo[i].FilePath);
                            if (this.m_cls.YW.SaveFileImageWithFile(lsImageInfo[i]))
                            {
                                lsImageInfo[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lsImageInfo[i]);
                            }
                            else
                            {
                                strAllErrorMsg = strAllErrorMsg + Environment.NewLine + "文件[" + strCurFile + "]上传出错。";
                            }
                        }
                    }
                }
                m_strErrorMsg = strAllErrorMsg;
                // Returns false when single files failed, so the caller shows the collected
                // messages in m_strErrorMsg.
                return string.IsNullOrEmpty(strAllErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strCurCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCurCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 从后台下载图片
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <param name="strLX"></param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strLX = "")
        {
            try
            {
                string strLocalFileDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(strLocalFileDir))
                {
                    return true;
                }
                List<ImageInfo> lsImageInfo = m_cls.YW.GetFileImages(strLocalFileDir, m_curPFM.DJBH, strCLID, strLX);
                if (lsImageInfo != null)
                {
                    if (lsImageInfo.Count > 0)
                    {
                        // Appends to an existing list so that images already added locally for
                        // this CLID are kept.
                        if (this.m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            this.m_curPFM.DicImageList[strCLID].AddRange(lsImageInfo);
                        }
                        else
                        {
                            this.m_curPFM.DicImageList[strCLID] = lsImageInfo;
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
        /// Imports image files chosen by the user into the selected material. It needs a selected
        /// row and an active manager. Cancelling the dialog returns true with nothing added.
        /// </summary>
        private bool OpenLocalFile()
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

                DataRowView drv = this.dgSJCL.SelectedItem as DataRowView;
                string strCurCLID = drv["clid"].ToString();
                string djbh = drv["djbh"].ToString();
                if (string.IsNullOrEmpty(strCurCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                // The dialog opens in the last import folder. If none is stored, it opens in My
                // Pictures.
                CommonSetting cSetting = MySetting.Get<CommonSetting>(new CommonSetting(), "");
                OpenFileDialog dlg = new OpenFileDialog();
                dlg.InitialDirectory = string.IsNullOrEmpty(cSetting.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : cSetting.LastUploadFilePath;
                dlg.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                dlg.Multiselect = true;
                dlg.FilterIndex = 1;
                if (dlg.ShowDialog() == DialogResult.OK)
                {
                    string[] strFiles = dlg.FileNames;
                    string strFromFileName = string.Empty, strToFileName = string.Empty;
                    List<ImageInfo> lsImageInfo = m_curPFM.GetImageList(strCurCLID);
                    for (int i = 0; i < strFiles.Length; i++)
                    {
                        // GetMaxXH is asked again for each file, after the previous file's entry
                        // was added. Each copy is named by that number plus its own extension; for
                        // example, a result of 3 for photo.png gives 3.png in the CLID's local
                        // folder.
                        int iMaxXH = m_curPFM.GetMaxXH(strCurCLID);
                        strFromFileName = strFiles[i];
                        strToFileName = Path.Combine(m_curPFM.GetLocalFileDir(strCurCLID), iMaxXH + Path.GetExtension(strFromFileName));
                        FileLib.CopyFile(strFromFileName, strToFileName, true);
                        ImageInfo image = new ImageInfo();
                        image.DJBH = djbh;
                        image.CLID = strCurCLID;
                        image.FilePath = strToFileName;
                        image.XH = iMaxXH;
                        image.NeedUpLoad = true;
                        lsImageInfo.Add(image);
                    }
                    // FileName is the first selected file, so its folder is stored for the next
                    // import.
                    cSetting.LastUploadFilePath = Path.GetDirectoryName(dlg.FileName);
                    MySetting.Save(cSetting, "");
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

        #endregion

        #region 基本操作

        /// <summary>
        /// Captures one photo for the selected material. The camera must be connected, and only the
        /// first image of a CLID is allowed: GetMaxXH must return 1.
        /// </summary>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
           
            try
            {
                if(!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                string dir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                string strFileDir = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);
                string xh = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID).ToString();
                if (xh!="1")
                {
                    MessageHelper.instanse.Warning("提示", "当前模式下（人像采集），该人员只能拍摄一张照片！");
                    return;
                }
                // The base name is LX, then CLID, then an underscore and the number. For example,
                // LX "A" and CLID "12" give "A12_1".
                string path = m_LocalPathFileManage.GetFilePath(dir, m_strLX + m_strCurSelCLID + "_" + xh);

                FileLib.CreateDirectory(path);

         
                bool result=camera.TakePhoto(path);
                // A failed capture returns without a message and adds no entry.
                if (!result) return;

                ImageInfo image = new ImageInfo();
                image.DJBH = this.DJBH;
                image.CLID = m_strCurSelCLID;
                image.FilePath = path;
                image.XH = int.Parse(xh);
                image.NeedUpLoad = true;
                // The photo is added to ImageList and marked for upload, so OpenPic shows it as
                // pending.
                ImageList.Add(image);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        } 
        #endregion
        /// <summary>
        /// 展示选中的图片
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            // Switches to the viewer tab (index 1) before opening the image.
            tabCamAndView.SelectedIndex = 1;

            int iIndex = m_imgList.SelectedIndex;
            string strFileName = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strFileName, m_strCurSelCLID);

            this.Cursor = Cursors.Arrow;
        }



        #region 自定义函数

        /// <summary>
        /// Reloads the grid, then sets SelectedValuePath so that SelectedValue yields the CLID. On
        /// an exception the toolbar is disabled and the method returns false.
        /// </summary>
        private bool LoadData()
        {
            try
            {
                RefrashData();
                this.dgSJCL.SelectedValuePath = "CLID";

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

        /// <summary>
        /// Enables or disables the whole toolbar at once.
        /// </summary>
        private void ScanEnable(bool bEnable)
        {
            toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        /// Queries the material view, keeps its table and a copy, and binds the view to the grid.
        /// An empty table disables the toolbar.
        /// </summary>
        private bool RefrashData()
        {

            DataView dv = m_cls.YW.GetSJCL();
         
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            //显示
            this.dgSJCL.ItemsSource = dv;
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }

        private void  btnPower_Click(object sender, RoutedEventArgs e)
        {
            // The camera index is set to 1 before power is toggled.
            camera.CameraIndex = 1;
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            // The camera index is set to 1 before the restart.
            camera.CameraIndex = 1;
            camera.Restart(null);
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        #endregion

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = string.Empty;
            
            // On failure the collected per-file messages are shown. On success the thumbnails are
            // redrawn so the pending counts update.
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

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = string.Empty;
            // Same flow for every manager and CLID, with the failure shown as an error.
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

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            this.m_strErrorMsg = string.Empty;
            // On success OpenPic redraws so the imported files appear.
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

      

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.SetProperty();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The configuration dialog is modal. An error is both shown and logged.
                FormConfig_DocCamera frm = new FormConfig_DocCamera();
                frm.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log(ex);
            }
        }

        /// <summary>
        /// Registered on the node in Loaded. Releases the camera, clears the editor and deletes
        /// each manager's local scan folder. Returns false after logging if any step throws.
        /// </summary>
        private bool Dispose()
        {
            try
            {
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o => { o.DelCurYWScanDir(); });
                return true;
            }
            catch(Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }

        /// <summary>
        /// Reloads the material grid on demand.
        /// </summary>
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", this.m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }
    }
}
