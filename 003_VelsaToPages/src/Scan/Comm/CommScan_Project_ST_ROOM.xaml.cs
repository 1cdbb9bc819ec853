/*
 * Hosts a material-scanning page made of four parts: a grid of materials read from YW, a camera
 * preview, an image editor, and a thumbnail strip for the selected material. Selecting a grid row
 * picks or creates the file manager for that row's DJBH. It then downloads the material's server
 * images when their folder is absent and makes the row current through SetIndexValue, which
 * redraws the strip and editor via OpenPic. Captured, imported, edited or deleted images are only
 * flagged locally with NeedUpLoad. The upload buttons later send deletions first and then new
 * files through YW, either for the selected material or for every manager in m_lsPFM. work and YW
 * must be assigned before the control loads, because loading reads materials from YW and hands
 * Dispose to work.
 */
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.IO;
using DalteTia;
using System.Windows;
using System.Windows.Forms.Integration;
using VelsaTo.Camera;
using AForge.Video.DirectShow;
using PhotoSprite;
using System.Data;
using System.Windows.Input;
using SouthCameraScan;
using VelsaTo.Notify;
using VelsaTo.Common.Models;
using VelsaTo.Common.Helpers;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Common;

namespace VelsaTo.Pages.Scan.Comm
{
    public partial class CommScan_Project_ST_ROOM : UserControl
    {
        public int KeyID;

        /// <summary>
        /// Must be set before Loaded fires: its IsForbidden check gates both upload paths, and its
        /// Dispose delegate is pointed at this control's Dispose during loading.
        /// </summary>
        public ScanWork_Project work;

        /// <summary>
        /// Materials table from YW.GetSJCL; SetNavigatorState reads its DJBH column, and SetArgs
        /// replaces it with whatever table it is given.
        /// </summary>
        DataTable m_dtData
        {
            get;
            set;
        }

        /// <summary>
        /// Copy of the materials table, taken on every refresh.
        /// </summary>
        DataTable m_dtBackUp
        {
            get;
            set;
        }

        /// <summary>
        /// Service used for the material list, image download, upload and server-side deletion;
        /// must be set before loading.
        /// </summary>
        public YwWork_Project_ST YW
        {
            get;
            set;
        }

        /// <summary>
        /// One file manager per document number; both HasFileNotUpload and UploadAllImages walk all
        /// of them, and Dispose clears each one's scan directory.
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();

        /// <summary>
        /// 扫描文件路径管理
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;

        /// <summary>
        /// 关联对象编号
        /// </summary>
        public string DJBH = "";

        /// <summary>
        /// Rebuilt by SetNavigatorState with the distinct DJBH values in grid order; for example,
        /// rows with A, B, A give [A, B].
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Last error text. The upload, download and import methods set it, and the button handlers
        /// clear it before each call and show it on failure.
        /// </summary>
        string m_strErrorMsg = string.Empty;
        /// <summary>
        /// Grid index of the current material; SetIndexValue shifts the old value into
        /// m_iLastSelIndex before storing the new one.
        /// </summary>
        int m_iCurSelIndex = -1;
        int m_iLastSelIndex = -1;

        /// <summary>
        /// 当前被选中的材料ID
        /// </summary>
        string m_strCurSelCLID = string.Empty;

        /// <summary>
        /// 当前被选中的材料名称
        /// </summary>
        string m_strCurSelSJMC = "";

        /// <summary>
        /// 当前被选中的材料的应扫数量
        /// </summary>
        int m_iCurSelCLYS = 0;

        /// <summary>
        /// Images of the current material, fetched from m_curPFM in SetIndexValue and drawn into
        /// the strip by AddNavigate.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// Editor hosted in ImgSpriteHost; its save and delete callbacks are wired to ImageEndEdit
        /// and DelImages.
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();

        /// <summary>
        /// The key given here is the same one used to read camera settings in InitCamera and
        /// cbxCamera_SelectionChanged, and the same name handed to the settings form.
        /// </summary>
        ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommScan");

        /// <summary>
        /// Keeps the load setup from running twice, since WPF can raise Loaded more than once for
        /// the same control.
        /// </summary>
        bool isLoad = false;

        /// <summary>
        /// CLID and DJBH of the last opened row; OpenAndShowCLID compares against this pair to skip
        /// reopening it.
        /// </summary>
        string m_strPreCLID = string.Empty;

        string m_strPreDJBH = string.Empty;

        public CommScan_Project_ST_ROOM()
        {
            InitializeComponent();
            // Clicking a thumbnail opens that file in the editor tab.
            this.m_imgList.ItemClick += m_imgList_CellClick;
        }

        /// <summary>
        /// 加载控制中事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;

            // The camera control is hosted before InitCamera runs, because ResizeVideo sizes
            // CameraHost.Child.
            CameraHost.Child = camera.GetCameraControl();

            //设定图形控件
            this.ImgSpriteHost.Child = this.m_aximage;
            // New clears the editor; the two callbacks route its save and delete actions back into
            // this control's image bookkeeping.
            this.m_aximage.New();
            this.m_aximage.AfterImageSaved = ImageEndEdit;
            this.m_aximage.ImageDelete = DelImages;

            InitCamera();
            // InitBusiness calls YW.GetSJCL, so YW has to be set by this point.
            this.InitBusiness();

            isLoad = true;

            // Lets the owning work object release the camera, the editor and the scan directories
            // through this control.
            work.Dispose = Dispose;

        }

        /// <summary>
        /// Called by the editor after it saves an image. The ImageInfo is looked up under preCLID,
        /// or under the current material when preCLID is empty. When the manager does not report
        /// the saved path as new, the file is copied into the folder of the manager's local path
        /// for that file name. The saved file is then deleted, so the ImageInfo points at the copy.
        /// In both cases the image is flagged for upload and reselected.
        /// </summary>
        bool ImageEndEdit(string strFileName, string preCLID)
        {
            var img = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_curPFM.IsNew(strFileName))
            {
                var newFilePath = System.IO.Path.Combine( System.IO.Path.GetDirectoryName(m_curPFM.GetLocalFilePath(System.IO.Path.GetFileName(strFileName))), System.IO.Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, newFilePath, true);
                img.FilePath = newFilePath;
                FileLib.DeleteFile(strFileName);
            }

            img.NeedUpLoad = true;
            // Selecting the image's path first makes OpenPic reopen it in the editor instead of
            // clearing it.
            m_imgList.SelectedFileName = img.FilePath;
            OpenPic();

            return true;
        }

        /// <summary>
        /// 刷新数据
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(object[] oValue)
        {
            // oValue[0] is the materials table and oValue[1] the file manager that becomes
            // current; the manager's FileType is forced to jpg, and its DJBH is copied to the
            // editor.
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }

        /// <summary>
        /// 初始化摄像头
        /// </summary>
        private void InitCamera()
        {
            // The camera is initialised before its device list is read.
            camera.Init();

            string strPreViewDevice = "";
            //获取载入视频设备的配置信息
            CameraConfig_Comm config = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
            //初始化摄像头选择下拉菜单
            if (camera.GetVideoDevices().Count != 0)
            {
                //添加选项
                foreach (FilterInfo VideoCaptureDevice in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(VideoCaptureDevice.Name);
                    // A device whose name equals the first saved name becomes the preselected
                    // item; every match sets the same name, so duplicates do no harm.
                    if (VideoCaptureDevice.Name == config.Name[0])
                    {
                        strPreViewDevice = config.Name[0];
                    }
                }
            }
            //若无摄像头则提示未找到设备
            else
            {
                // Placeholder so the combo box has an item to select; cbxCamera_SelectionChanged
                // ignores it because no devices exist.
                cbxCamera.Items.Add("未找到设备！");
            }
            //设定为默认选项
            if (!string.IsNullOrEmpty(strPreViewDevice))
            {
                cbxCamera.SelectedItem = strPreViewDevice;
            }
            else
            {
                // Any selection raises cbxCamera_SelectionChanged, which binds the device and
                // fills the resolution list.
                cbxCamera.SelectedIndex = 0;
            }

            ResizeVideo();
        }

        /// <summary>
        /// 加载数据
        /// </summary>
        /// <returns></returns>
        private void InitBusiness()
        {
            // LoadData fills m_dtData, SetNavigatorState turns that into DJBHList, and each entry
            // then gets its own file manager.
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF localPFM in m_lsPFM)
                {
                    // Each call makes that manager current, so after the loop m_curPFM belongs to
                    // the last DJBH in the list; OpenAndShowCLID later switches to the row's own
                    // manager.
                    SetArgs(new object[] { m_dtData, localPFM });
                }
            }
        }

        //绑定数据集（材料列表）时，将数据集中所有不同的 "DJBH" 放入 "DJBHList"
        void SetNavigatorState()
        {
            // With no rows, DJBHList keeps its previous contents.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;

            string strDJBH = string.Empty;
            List<string> lsTemp = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                strDJBH = dr["DJBH"].ToString();
                // The Contains check drops duplicates while keeping first-seen order.
                if (!lsTemp.Contains(strDJBH))
                {
                    lsTemp.Add(strDJBH);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(lsTemp);

            if (lsTemp.Count < 2) return;

            lsTemp.Insert(0, "全部");
        }

        /// <summary>
        ///删除选中的图片
        /// </summary>
        /// <returns></returns>
        bool DelImages()
        {
            // The confirmation defaults to Cancel; any answer but OK returns false without
            // touching the images.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int count = m_imgList.CellsCount;
                    if (count == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    string strMsg = string.Empty;
                    ImageInfo img = null;
                    string[] SelectedFileNames = m_imgList.SelectedFileNames;
                    if (SelectedFileNames == null || SelectedFileNames.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    // Selected images are only flagged: files stay on disk, and the server copy is
                    // removed when an upload runs. The lookup uses the current material's CLID, so
                    // the selection must belong to that material.
                    foreach (var item in SelectedFileNames)
                    {
                        img = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, item);
                        img.DeleteFlag = true;
                        img.NeedUpLoad = true;
                    }

                    
                    // Clearing the selection makes OpenPic show an empty editor.
                    m_imgList.SelectedFileName = "";
                    OpenPic();

                    return true;
                }
                catch(Exception ex) {
                    MessageHelper.instanse.Error("异常", ex.Message);
                    return true;
                }
                
            }
            
            return false;
        }

        private void OpenAndShowCLID()
        {
            // Runs on every cell selection change and returns while nothing is selected.
            if (dgSJCL.SelectedIndex < 0 || dgSJCL.CurrentCell == null)
                return;

            DataRowView drv = dgSJCL.SelectedItem as DataRowView;
            string strCLID = drv["CLID"].ToString();
            string strDJBH = drv["DJBH"].ToString();
            string strSJMC = drv["SJMC"].ToString();
            // Reselecting the same material does nothing, which avoids downloading again and
            // discarding the current selection. A different document number with an equal CLID
            // is treated as another material.
            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
            {
                return;
            }

            string strYS = drv["YS"].ToString();
            // The file manager for the row's document number is taken from m_lsPFM, which is
            // filled in InitBusiness from DJBHList; a number added later gets a new one here.
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM == null)
            {
                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
                SetArgs(new object[] { m_dtData, m_curPFM });
            }
            //下载服务器上改材料的图片
            bool bResults = this.DownLoadImages(strDJBH, strCLID, strSJMC);
            // A failed download is reported, but the row is still made current and shows whatever
            // images the manager holds locally.
            if (!bResults)
            {
                MessageHelper.instanse.Error("扫描", m_strErrorMsg);
            }
            m_curPFM.CLID = strCLID;
            m_strPreCLID = strCLID;
            // Arguments go in the order index, CLID, expected count, name, because SetIndexValue
            // reads them by position.
            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS, strSJMC });
            m_strPreDJBH = strDJBH;
            // Re-enables the toolbar that an empty or failed load switched off.
            this.ScanEnable(true);
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the server download that opening a row can trigger.
            this.Cursor = Cursors.Wait;
            this.OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 传入变化的序号值及材料ID
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            // oValue holds grid index, CLID, expected count and material name, in that order.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strCLYS = oValue[2].ToString();
            // An empty count leaves the previous m_iCurSelCLYS in place.
            if (!string.IsNullOrEmpty(strCLYS))
                m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            // Replaces ImageList with the current manager's list for this CLID before the strip is
            // redrawn.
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
                // The folder is fetched and passed on, but AddNavigate draws only from ImageList.
                string dir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(dir);
                // The editor is refreshed only while the view tab (index 1) is showing; on the
                // camera tab just the strip and counts update.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {
                        // Opens the selected thumbnail; with no selection or an empty strip, the
                        // editor is cleared with New.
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
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.Erro);
                return false;
            }
        }

        public void AddNavigate(string strFileDir)
        {
            m_imgList.AddFiles(ImageList);
            // Counts pending work: flagged images with DeleteFlag are waiting for deletion and
            // other flagged images for upload. For example, two new captures and one deleted image
            // give 2 and 1 in the label. With an empty ImageList the label keeps its previous
            // text.
            if (ImageList.Count > 0)
            {
                int iupCount = 0;
                int iUDCount = 0;
                foreach (ImageInfo img in ImageList)
                {
                    if (img.NeedUpLoad)
                    {
                        if (img.DeleteFlag)
                        {
                            iUDCount++;
                        }
                        else
                        {
                            iupCount++;
                        }
                    }
                }
                if (iupCount>0 || iUDCount > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iupCount, iUDCount);
                else
                    lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// Returns true at the first image, in any manager and any material, that still has
        /// NeedUpLoad set; images waiting for deletion count too. Returns false when none do.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach (var item in m_lsPFM)
            {
                var dicList=   item.DicImageList;
                List<ImageInfo> list = new List<ImageInfo>();
                foreach (var item2 in dicList)
                {
                    list = item2.Value;
                    foreach (var item3 in list)
                    {
                        if(item3.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 上传当前材料的所有图片
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                //文件上传前先进行网络检查
                if (work.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strMsg = string.Empty;
                // Walks every file manager and every material in each, whereas
                // UploadSelectedImages handles only the current material.
                foreach (LocalPathFileManageWPF localPFM in m_lsPFM)
                {
                    var dictimgList = localPFM.DicImageList;
                    List<ImageInfo> imgList = new List<ImageInfo>();
                    //上传图片并移动至下载目录下
                    foreach (var key in dictimgList)
                    {
                        imgList = key.Value;

                        //先删除文件
                        for (int i = imgList.Count - 1; i >= 0; i--)
                        {
                            var file = imgList[i];
                            if (file.NeedUpLoad && file.DeleteFlag)
                            {
                                // Images without an IMGID are deleted by document number, CLID and
                                // file name; images with one are deleted by IMGID.
                                bool deleted = string.IsNullOrEmpty(file.IMGID)
                                    ? YW.DelFileImageWithFileName(localPFM.DJBH, file.CLID, Path.GetFileName(file.FilePath))
                                    : YW.DelFileImageWithImgid(file.IMGID);
                                if (deleted)
                                {
                                    imgList.RemoveAt(i);
                                }
                                else
                                {
                                    // A failed deletion stays flagged, so a later upload tries it
                                    // again; each failure adds one line to strMsg.
                                    strMsg = strMsg + Environment.NewLine + "文件[" + Path.GetFileName(file.FilePath) + "]删除出错。";
                                }
                            }
                        }

                        //再上传文件
                        for (int i = imgList.Count - 1; i >= 0; i--)
                        {
                            var file = imgList[i];
                            if (file.NeedUpLoad && !file.DeleteFlag)
                            {
                                if (YW.SaveFileImageWithFile(file))
                                {
                                    // Cleared on success, so the next upload run skips this file.
                                    file.NeedUpLoad = false;

                                    DirectoryInfo dirInfo = new DirectoryInfo(Path.GetDirectoryName(file.FilePath));
                                    string clid = file.CLID;
                                    // The CLID is swapped for the name of the folder above the
                                    // file's folder while MoveImageInfo2Download runs, then
                                    // restored; for a file at X\Y\Z\1.jpg, the move sees CLID Y.
                                    file.CLID = dirInfo.Parent.Name;
                                    localPFM.MoveImageInfo2Download(file);
                                    file.CLID = clid;
                                }
                                else
                                {
                                    strMsg = strMsg + Environment.NewLine + "文件[" + Path.GetFileName(file.FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                m_imgList.SelectedFileName = "";

                m_strErrorMsg = strMsg;
                // Success means no per-file error was recorded; the message is stored either way
                // for the caller.
                return string.IsNullOrEmpty(strMsg);
            }
            catch (Exception ex)
            {
                // An exception stops the whole run; files handled before it keep their updated
                // flags.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 上传当前资料材料的所有图片
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // SelectedValue is the row's CLID, because LoadData sets SelectedValuePath to CLID.
            if (dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }

            string strCurCLID = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strCurCLID))
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }

            try
            {
                //文件上传前先进行网络检查
                if (work.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strMsg = string.Empty;
                // Works on m_curPFM, the manager of the last opened row; a CLID with no entry in
                // its dictionary uploads nothing and returns true.
                var dictList = m_curPFM.DicImageList;
                string djbh= m_curPFM.DJBH;
                //上传图片并移动至下载目录下
                if (dictList.ContainsKey(strCurCLID))
                {
                    var imgList = dictList[strCurCLID];
                    string strFileName = string.Empty;

                    // Same order and backward iteration as UploadAllImages: flagged deletions
                    // first, choosing by IMGID or by file name, then flagged uploads.
                    for (int i = imgList.Count - 1; i >= 0; i--)
                    {
                        var file = imgList[i];
                        if (file.NeedUpLoad && file.DeleteFlag)
                        {
                            strFileName = Path.GetFileName(file.FilePath);
                            if (string.IsNullOrEmpty(file.IMGID))
                            {
                                if (YW.DelFileImageWithFileName(djbh, file.CLID, strFileName))
                                {
                                    imgList.RemoveAt(i);
                                }
                                else
                                {
                                    strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (YW.DelFileImageWithImgid(file.IMGID))
                                {
                                    imgList.RemoveAt(i);
                                }
                                else
                                {
                                    strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    for (int i = imgList.Count - 1; i >= 0; i--)
                    {
                        var file = imgList[i];
                        if (file.NeedUpLoad && !file.DeleteFlag)
                        {
                            strFileName = Path.GetFileName(file.FilePath);
                            if (YW.SaveFileImageWithFile(file))
                            {
                                // Cleared before the file is moved to the download folder, so it
                                // is not sent again.
                                file.NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(file);
                            }
                            else
                            {
                                strMsg = strMsg + Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }

                }

                // Per-file errors are collected here and make the method return false, so the
                // caller shows them instead of reporting success.
                m_strErrorMsg = strMsg;

                return string.IsNullOrEmpty(strMsg);
            }
            catch (Exception ex)
            {
                // The exception message names the material's CLID rather than a single file.
                m_strErrorMsg = "文件[" + strCurCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCurCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 根据材料ID下载照片到本地
        /// </summary>
        /// <param name="strCLID"></param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strSJMC)
        {
            try
            {
                List<ImageInfo> lsImg = null;

                //下载资料材料文件到本地
                string strCurPath = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                if (Directory.Exists(strCurPath))
                {
                    return true;
                }

                // A null result means failure and carries YW.ErrorMsg; an empty list counts as
                // success with nothing to add.
                lsImg = YW.GetFileImages(strCurPath, m_curPFM.DJBH, strCLID);
                if (lsImg != null)
                {
                    if (lsImg.Count > 0)
                    {
                        // Downloaded images are appended to any entries already held locally for
                        // this CLID.
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsImg);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsImg;
                        }
                           
                    }
                }
                else
                {
                    m_strErrorMsg = YW.ErrorMsg;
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

        private bool OpenLocalFile()
        {
            try
            {
                // Requires a selected row, a current file manager and a non-empty CLID, each with
                // its own error text.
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
                string strCLID = drv["clid"].ToString();
                string strDJBH = drv["djbh"].ToString();

                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                var setConfig = MySetting.Get<CommonSetting>(new CommonSetting(), "");
                System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog();
                // Starts in the last import folder, or in My Pictures when none has been saved.
                openFileDialog.InitialDirectory = string.IsNullOrEmpty(setConfig.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : setConfig.LastUploadFilePath;
                openFileDialog.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                openFileDialog.Multiselect = true;
                openFileDialog.FilterIndex = 1;
                if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] filenames = openFileDialog.FileNames;
                    //不修改原路径下的图片，复制到当前的材料路径下
                    string strFromFileName = string.Empty;
                    string strDesFileName = string.Empty;
                    List<ImageInfo> currentCLImgList = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < filenames.Length; i++)
                    {
                        // GetMaxXH is asked again for each file, after the previous file has been
                        // added; the copy is named with that number and the source extension, e.g.
                        // 5 and photo.png give 5.png.
                        int iXH = m_curPFM.GetMaxXH(strCLID);
                        strFromFileName = filenames[i];
                        strDesFileName = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), iXH.ToString() +  Path.GetExtension(strFromFileName));
                        // Source files are copied, never moved, and an existing target is
                        // overwritten.
                        FileLib.CopyFile(strFromFileName, strDesFileName, true);
                        ImageInfo img = new ImageInfo();
                        img.DJBH = strDJBH;
                        img.CLID = strCLID;
                        img.FilePath = strDesFileName;
                        img.XH = iXH;
                        img.NeedUpLoad = true;
                        currentCLImgList.Add(img);
                    }
                    // Only the folder of FileName, which is the first selected file, is remembered
                    // for next time.
                    setConfig.LastUploadFilePath = Path.GetDirectoryName(openFileDialog.FileName);
                    MySetting.Save<CommonSetting>(setConfig, "");
                }

                // Cancelling the dialog also returns true, and the caller simply redraws.
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "选择本地文件出现异常->" + ex.Message;
                MyLog.Log("选择本地文件出现异常", ex);

                return false;
            }
        }

        void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            // Switches to the view tab so the editor is visible, then opens the clicked file under
            // the current CLID.
            this.tabCamAndView.SelectedIndex = 1;
            int index = m_imgList.SelectedIndex;
            string f = m_imgList.SelectedFileName;
            this.m_aximage.OpenPic(f, m_strCurSelCLID);
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 加载数据
        /// </summary>
        /// <returns></returns>
        private bool LoadData()
        {
            try
            {
                // Failure shows and logs the error and disables the toolbar.
                this.RefrashData();

                // Lets UploadSelectedImages read the CLID straight from SelectedValue.
                this.dgSJCL.SelectedValuePath = "CLID";

                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.Erro);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                ScanEnable(false);
                return false;
            }

        }

        private void ScanEnable(bool bEnable)
        {
            // The toolbar is switched back on when a row is opened in OpenAndShowCLID.
            toolBar_Menu.IsEnabled = bEnable;
        }


        //Grid记录集刷新
        private bool RefrashData()
        {
            // The grid is bound to YW's view, so its selected items are DataRowViews over
            // m_dtData.
            DataView dv = YW.GetSJCL();

            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            // An empty table disables the toolbar; a non-empty one leaves its state unchanged.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }

            return true;
        }


        /// <summary>
        /// 电源事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            //解决调整分辨率与拍摄图片不匹配的问题
            ResizeVideo();
            // The preview is resized before power toggles, so it matches the chosen resolution.
            camera.Power();
        }

        /// <summary>
        /// 拍照事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // A photo can only be taken while the camera is connected.
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                // The photo goes into the current material's SJMC_CLID folder, named with the next
                // sequence number from GetMaxXH.
                string strDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                string strStartXH = m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();
                string strFileName = m_curPFM.GetFilePath(strDir, strStartXH);
                FileLib.CreateDirectory(strFileName);
                bool flag = camera.TakePhoto(strFileName);
                // If capture fails, nothing is recorded.
                if(!flag)
                    return ;

                ImageInfo img = new ImageInfo();
                img.CLID = m_strCurSelCLID;
                img.FilePath = strFileName;
                img.XH = int.Parse(strStartXH);
                img.NeedUpLoad = true;
                // The new image is flagged for upload and added to ImageList; OpenPic then redraws
                // the strip and counts.
                ImageList.Add(img);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Erro);
            }
        }

        /// <summary>
        /// 刷新事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            //解决调整分辨率与拍摄图片不匹配的问题
            ResizeVideo();
            // Resizing first, as with power, before the camera restarts.
            camera.Restart(null);
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.Wait;
                // The button stays disabled while switching so a second click cannot start another
                // switch; both paths restore the cursor and the button.
                this.btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常",ex);
                this.Cursor = Cursors.Arrow;
                this.btnSwitch.IsEnabled = true;
            }
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Cleared first so a stale message from an earlier call is not shown.
            m_strErrorMsg = string.Empty;
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                // On success the strip is redrawn so the pending counts reflect the cleared flags.
                this.OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Cleared first; on failure the collected per-file errors are shown together.
            m_strErrorMsg = string.Empty;
            if (!this.UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                this.OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // On success the strip is redrawn to include the imported copies.
            m_strErrorMsg = string.Empty;
            if (!this.OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                this.OpenPic();
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {

        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
            }
            else
            {
                //显示高拍仪属性窗口
                FormConfig_Comm configForm = new FormConfig_Comm();
                // Uses the camera object's key, so the form edits the settings that InitCamera and
                // the selection handlers read.
                configForm.Name = "CameraConfig_CommScan";
                //将摄像头列表传递过去
                configForm.videoDevices = camera.GetVideoDevices();
                configForm.ShowDialog();
            }
               
        }

        /// <summary>
        /// Called through work.Dispose. Releases the camera, clears the editor and removes every
        /// file manager's scan directory; any exception is logged and makes it return false.
        /// </summary>
        internal bool Dispose()
        {
            bool flag = false;
            try
            {
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                flag = true;
            }
            catch(Exception ex)
            {
                MyLog.Log(ex);
                flag = false;
            }

            return flag;
        }

        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Reloads the grid only; DJBHList and the file managers are not rebuilt here.
            this.LoadData();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 当选择摄像头时，调整至当前时刻的设备的最大分辨率
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Skipped when only the placeholder item exists.
            if (camera.GetVideoDevices().Count != 0)
            {
                // get video source
                camera.Close();
                // The previous device is closed before the newly selected one is bound.
                camera.SetVideoDevice(new VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));

                // enumerate video device's capabilities
                EnumeratedSupportedFrameSizes(camera.GetVideoDevice());
                // The combo index matches the device list, since items were added in device order.
                camera.CameraIndex = cbxCamera.SelectedIndex;
                // Only on the first selection is the saved resolution index applied; setting
                // SelectedIndex raises cbxResolution_SelectionChanged.
                if (isFirstResolutionSelected)
                {
                    CameraConfig_Comm config = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
                    this.cbxResolution.SelectedIndex = config.ResultionIndex[0];
                }
            }
            
            
        }

        /// <summary>
        /// 根据所选的设备枚举其支持的分辨率，并填充Resolution下列列表
        /// </summary>
        /// <param name="videoDevice"></param>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            // Clearing resets the selection to -1, which cbxResolution_SelectionChanged ignores.
            this.cbxResolution.Items.Clear();

            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;

                foreach (VideoCapabilities capabilty in videoCapabilities)
                {
                    // Each entry reads like "1920 x 1080", in the device's capability order, so a
                    // combo index equals a capability index.
                    cbxResolution.Items.Add(string.Format("{0} x {1}", capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }

                if (videoCapabilities.Length == 0)
                {
                    // Placeholder shown when the device reports no capabilities.
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(ex);
            }
        }

        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Ignored while the camera has no capabilities or nothing is selected.
            if (camera.videoCapabilities == null || camera.videoCapabilities.Length == 0 || cbxResolution.SelectedIndex == -1)
                return;
            camera.Close();
            camera.ResultionIndex = cbxResolution.SelectedIndex;
            // The first selection, made from saved settings at startup, only stores the index
            // without opening the camera; later choices resize the preview and reopen the camera.
            if (isFirstResolutionSelected)
            {
                isFirstResolutionSelected = false;
            }
            else
            {
                //改变选项时再连接视频设备
                ResizeVideo();
                camera.Open();
            }
            
        }

        /// <summary>
        /// True until the first resolution choice; both selection handlers read it.
        /// </summary>
        private bool isFirstResolutionSelected = true;


        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }

                //调整摄像头显示画面控件的大小,将控件大小作为宽高比的分子
                //resize VideoSourcePlayer element based on the ratio of the current resolution
                double showBorderRatio = border_camera.ActualHeight / border_camera.ActualWidth;
                //从摄像头参数数组中提取当前摄像头使用的视频参数
                VideoCapabilities resolutionBeingUsed = ((VideoCaptureDevice)camera.GetVideoDevice()).VideoCapabilities[camera.ResultionIndex];
                //计算出摄像头大小作为宽高比的分母
                double cameraRatio = (double)resolutionBeingUsed.FrameSize.Height / resolutionBeingUsed.FrameSize.Width;
                // Both ratios are height over width; a larger border ratio means the border is
                // taller than the video.
                System.Drawing.Graphics graphics = System.Drawing.Graphics.FromHwnd(CameraHost.Handle);
                // DPI scale relative to 96; for example, 120 dpi gives 1.25, which converts the
                // WPF border size for the hosted control.
                float dpiX = graphics.DpiX / 96.0f;
                //若当前界面的大小比摄像设备的大小要大（宽高比前一项要大），则调用界面大小作为显示大小
                if (showBorderRatio > cameraRatio)
                {
                    // Width fills the border and height follows the video aspect. For example, a
                    // border of 800x600 (ratio 0.75) and video of 1280x720 (ratio 0.5625) at scale
                    // 1 give width 800 and height 720*800/1280 = 450.
                    CameraHost.Child.Width = (int)(border_camera.ActualWidth * dpiX);
                    CameraHost.Child.Height = (int)(resolutionBeingUsed.FrameSize.Height * ((border_camera.ActualWidth * dpiX) / resolutionBeingUsed.FrameSize.Width));
                }
                //若摄像设备视频大小比窗口界面小，则放大至窗口界面大小
                else
                {
                    // Height fills the border and width follows. For example, a border of 800x400
                    // (ratio 0.5) with 1280x720 video gives height 400 and width 1280*400/720 =
                    // 711.
                    CameraHost.Child.Height = (int)(border_camera.ActualHeight * dpiX);
                    CameraHost.Child.Width = (int)(resolutionBeingUsed.FrameSize.Width * ((border_camera.ActualHeight * dpiX) / resolutionBeingUsed.FrameSize.Height));
                }

            }
            catch (System.Exception)
            {
                // Any exception, such as a resolution index outside the capability array, resets
                // the index to 0.
                camera.ResultionIndex = 0;
            }
        }
    }
}
