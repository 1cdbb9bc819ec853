/*
 * Runs a scanning editor where each material row of the file data (keyed by DJBH and CLID)
 * collects images taken with a document camera, loaded from local files, or downloaded from the
 * service, then edited and uploaded or deleted on the server. The loaded handler wires the image
 * editor and camera and builds one LocalPathFileManageWPF per distinct DJBH. Selecting a grid row
 * then switches m_curPFM to that DJBH's manager, downloads its images once, and fills the
 * thumbnail list. Edits, captures and deletions only set NeedUpLoad and DeleteFlag on ImageInfo
 * items. The upload buttons send these changes to m_cls.YW, deletions first and then additions.
 * Failures are reported through the shared m_strErrorMsg.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading.Tasks;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using SouthCameraScan;
using DalteTia;
using PhotoSprite;
using System.Windows.Controls;
using System.Windows.Input;
using AForge.Video.DirectShow;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Common.Models;
using System.Windows;
using VelsaTo.Camera;

namespace VelsaTo.Pages.Scan.Comm
{
	/// <summary>
	/// CommScan_GDEdit.xaml 的交互逻辑
	/// </summary>
	public partial class CommScan_GdEdit : UserControl
	{
        /// <summary>
        /// Shared error channel: the worker methods write or append failure text here and return
        /// false, and the button handlers show it. Handlers that start an operation clear it first,
        /// because UploadAllImages appends to it and tests it for emptiness.
        /// </summary>
        string m_strErrorMsg = string.Empty;
        /// <summary>
        /// Material rows from RefrashData. Each row carries at least CLID, DJBH, SJMC and YS. It is
        /// passed along as the first argument of SetArgs.
        /// </summary>
        private DataTable m_dtData { get; set; }
        /// <summary>
        /// Copy of m_dtData, replaced on every refresh.
        /// </summary>
        private DataTable m_dtBackUp { get; set; }

        /// <summary>
        /// One file manager per DJBH. It is filled in InitBusiness and extended in OpenAndShowCLID
        /// when a row's DJBH has no manager yet. Upload-all, HasFileNotUpload and Dispose walk
        /// every entry.
        /// </summary>
        List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// File manager of the DJBH of the currently selected row. Most image operations read and
        /// write its DicImageList and directories, so it must be set before any of them run.
        /// </summary>
        LocalPathFileManageWPF m_curPFM = null;

        public int KeyID;
        public string DJBH = "";

        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Write-only entry to the scan work object. It must be assigned before the control loads,
        /// because the loaded handler assigns its Dispose callback and every server call goes
        /// through m_cls.YW.
        /// </summary>
        public ScanWork Node
        {
            set
            {
                m_cls = value;
            }
        }

        ScanWork m_cls = null;


        /// <summary>
        /// Selection state set by SetIndexValue: the grid row index, its CLID, its SJMC (used to
        /// build the "SJMC_CLID" directory names) and its YS value.
        /// </summary>
        private int m_iCurSelIndex = -1;
        private int m_iLastSelIndex = -1;
        private string m_strCurSelCLID = string.Empty;
        private string m_strCurSelSJMC = "";
        private int m_iCurSelCLYS = 0;
        /// <summary>
        /// Images of the selected CLID, as returned by m_curPFM.GetImageList. AddNavigate feeds it
        /// to the thumbnail list and counts its pending changes.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        public ImgSprite m_aximage = new ImgSprite();

        /// <summary>
        /// The config key "CameraConfig_CommScan" is also used by InitCamera and by the settings
        /// dialog, so all three refer to one camera configuration.
        /// </summary>
        ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommScan");
        /// <summary>
        /// WPF raises Loaded each time the control re-enters the visual tree. This flag keeps the
        /// camera, editor and data setup to the first load.
        /// </summary>
        bool isLoad = false;
        /// <summary>
        /// CLID and DJBH of the last row opened. OpenAndShowCLID uses them to ignore a repeated
        /// selection of the same material.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        /// <summary>
        /// Thumbnail clicks are routed to m_imgList_CellClick, which opens the clicked file in the
        /// editor.
        /// </summary>
        public CommScan_GdEdit()
        {
            InitializeComponent();
            m_imgList.ItemClick += new ImageThumbs.ImageItemClick(m_imgList_CellClick);
        }


        /// <summary>
        /// Order matters here: the editor is hosted and reset before its callbacks are attached,
        /// the camera is initialised before the data is loaded, and m_cls must already be set for
        /// the final assignment.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            ImgSpriteHost.Child = m_aximage;
            m_aximage.New();
            m_aximage.AfterImageSaved = ImageEndEdit;
            m_aximage.ImageDelete = DelImages;
            //打开摄像头
            InitCamera();
            InitBusiness();
            isLoad = true;
            m_cls.Dispose = Dispose;
        }

        /// <summary>
        /// 修改或新加载图片后对编辑后的图像进行处理
        /// </summary>
        /// <param name="strFileName">编辑后文件保存的文件名</param>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            try
            {
                // The ImageInfo is looked up under preCLID when the editor passes one, otherwise
                // under the currently selected CLID. The lookup therefore still finds the item
                // when the selection changed while the image was open.
                ImageInfo editObj = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ?m_strCurSelCLID : preCLID, strFileName);
                // For a file that the manager does not report as new, the edited copy is moved
                // into the directory of the existing local file under the same file name, and the
                // item's FilePath is pointed at it.
                if (!m_curPFM.IsNew(strFileName))
                {
                    //非新文件
                    string str = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))),
                        Path.GetFileName(strFileName));
                    FileLib.CopyFile(strFileName, str, true);
                    try
                    {
                        editObj.FilePath = str;
                    }
                    catch
                    {
                    }
                    // The edited temporary file is removed only after it has been copied over the
                    // local file.
                    FileLib.DeleteFile(strFileName);
                }

                //设置列表的选中项
                try
                {
                    // Marking the item pending is what makes AddNavigate count it and the upload
                    // methods send it. Errors from a missing item are swallowed so the list is
                    // still refreshed.
                    editObj.NeedUpLoad = true;
                    m_imgList.SelectedFileName = editObj.FilePath;
                }
                catch
                {
                }
                // OpenPic re-adds the image list and, on the viewer tab, reopens the newly
                // selected file.
                OpenPic();
                return true;

            }
            catch (Exception ex)
            {
                // Any failure other than those swallowed above is passed unchanged to the editor
                // that called back.
                throw;
            }
        }

        /// <summary>
        /// 只设置初始化数据，后台不传到前台参数
        /// </summary>
        /// <param name="oValue">传入的参数</param>
        public void SetArgs(Object[] oValue)
        {
            //材料列表
            m_dtData = oValue[0] as DataTable;

            //进度具体入口
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            // oValue[0] is expected to be a DataTable and oValue[1] a LocalPathFileManageWPF. A
            // null or other type in slot 1 makes this line throw. Every manager passed here
            // becomes m_curPFM and binds the editor to its DJBH with type "SCAN".
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }

        /// <summary>
        /// Reads the saved camera configuration and checks the configured device name against the
        /// connected video devices. It then starts a background loop that calls ResizeVideo once a
        /// second until the camera reports it is disposed.
        /// </summary>
        private void InitCamera()
        {
            camera.Init();
            string cameraName = "";
            //读取配置文件
            CameraConfig_Comm obj = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");

            //先找配置注册表的设备
            if (camera.GetVideoDevices().Count != 0)
            {
                // Only the first configured name, obj.Name[0], is compared. A match keeps that
                // name in cameraName.
                foreach (FilterInfo item in camera.GetVideoDevices())
                {
                    if (item.Name == obj.Name[0])
                    {
                        cameraName = obj.Name[0];
                    }
                }
            }
            else
            {

            }

            if (!string.IsNullOrEmpty(cameraName))
            {

            }
            else
            {

            }
            // The loop runs on a thread-pool thread, so ResizeVideo touches only camera data and
            // no WPF elements.
            Task.Factory.StartNew(() =>
            {
                while (!camera.isDispose)
                {
                    ResizeVideo();
                    System.Threading.Thread.Sleep(1000);
                }
            });
        }

        /// <summary>
        /// LoadData must run first: SetNavigatorState derives DJBHList from the rows it loads, and
        /// one manager is then created per DJBH.
        /// </summary>
        private void InitBusiness()
        {
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                // Managers are built in DJBHList order. Because SetArgs replaces m_curPFM each
                // time, the last DJBH's manager is current after this loop.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    SetArgs(new Object[] { m_dtData, pfm });
                }
            }
        }

        /// <summary>
        /// Collects the distinct DJBH values of the rows in first-seen order into DJBHList. For
        /// example, rows with DJBH A, B, A give [A, B]. With no rows it returns early and leaves
        /// DJBHList as it was.
        /// </summary>
        void SetNavigatorState()
        {
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string curDJBH = string.Empty;
            List<string> lsDJBH = new List<string>();
            foreach (DataRow row in m_dtData.Rows)
            {
                curDJBH = row["DJBH"].ToString();
                if (!lsDJBH.Contains(curDJBH))
                {
                    lsDJBH.Add(curDJBH);
                }
            }
            // DJBHList is cleared and refilled, so the shared list always reflects the current
            // rows.
            DJBHList.Clear();
            DJBHList.AddRange(lsDJBH);
            if (lsDJBH.Count < 2) return;
            lsDJBH.Insert(0, "全部");
        }

        /*#######################################################按钮和列表响应时间#######################################################*/
        //删除图片数据(仅处理数据)
        private bool DelImages()
        {
            // Deletion only marks data. The confirmation defaults to Cancel, and cancelling
            // returns false without changing anything.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示",
                            System.Windows.Forms.MessageBoxButtons.OKCancel,
                            System.Windows.Forms.MessageBoxIcon.Question,
                            System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    //1.选择处理第一个
                    int count = m_imgList.CellsCount;
                    // An empty thumbnail list or an empty selection is reported to the user and
                    // returns false.
                    if (count == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strDelFileName = string.Empty;
                    ImageInfo delObj = null;
                    
                    string[] fileNames = m_imgList.SelectedFileNames;
                    if (fileNames == null || fileNames.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    
                    }
                    // Each selected file is looked up under the current CLID and flagged
                    // DeleteFlag and NeedUpLoad. The file stays in the list until an upload
                    // removes it after the server delete succeeds.
                    foreach (string item in fileNames)
                    {
                        delObj = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, item);
                        delObj.DeleteFlag = true;
                        delObj.NeedUpLoad = true;
                    }
                    
                    //2.重置当前文件名
                    m_imgList.SelectedFileName = "";

                    // Clearing the selection first makes OpenPic reset the editor to a blank image
                    // instead of reopening a file just marked for deletion.
                    OpenPic();
                    return true;
                }
                catch (Exception ex)
                {
                    MessageHelper.instanse.Error("异常", ex.Message);
                    // An exception is shown to the user, but the method still returns true.
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Opens the material of the selected grid row. It switches m_curPFM to the row's DJBH,
        /// creating and registering a manager when none exists. It then downloads the row's images
        /// if they are not already local and loads them through SetIndexValue.
        /// </summary>
        private void OpenAndShowCLID() {
            if (dgSJCL.SelectedIndex >= 0 && dgSJCL.CurrentCell != null)
            {
                //1.获取当前扫描材料
                DataRowView SJCLrow = dgSJCL.SelectedItem as DataRowView;
                string str_CLID = SJCLrow["CLID"].ToString();
                string str_DJBH = SJCLrow["DJBH"].ToString();
                string str_SJMC = SJCLrow["SJMC"].ToString();
                // Selecting the same CLID under the same DJBH again is ignored.
                if (m_strPreCLID.Equals(str_CLID) && m_strPreDJBH.Equals(str_DJBH))
                {
                    return;
                }
                string str_YS = SJCLrow["YS"].ToString();
                //切换数据源
                m_curPFM = m_lsPFM.Find(o => o.DJBH == str_DJBH);
                // A DJBH missing from m_lsPFM, for example one that appeared after a refresh, gets
                // its own manager. That manager is added so that upload-all and Dispose also cover
                // it.
                if (m_curPFM == null)
                {
                    m_curPFM = new LocalPathFileManageWPF(str_DJBH);
                    m_lsPFM.Add(m_curPFM);
                    SetArgs(new Object[] { m_dtData, m_curPFM });
                }

                // A failed download is reported, but the row is still opened with whatever images
                // are available locally.
                bool bOK = DownLoadImages(str_DJBH, str_CLID,str_SJMC);
                if (!bOK)
                {
                    MessageHelper.instanse.Error("扫描", m_strErrorMsg);
                }
                //4.0下载到内存和通知刷新
                m_curPFM.CLID = str_CLID;
                m_strPreCLID = str_CLID;
                // The argument order {row index, CLID, YS, SJMC} matches the slots SetIndexValue
                // reads.
                SetIndexValue(new Object[] { dgSJCL.SelectedIndex, str_CLID, str_YS, str_SJMC });
                m_strPreDJBH = str_DJBH;
            }
        }
        //单元格变化
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor is restored only on normal return. An exception thrown by
            // OpenAndShowCLID would leave it set.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Records the new selection and loads the CLID's images from the current manager. The
        /// previous index is kept in m_iLastSelIndex before it is overwritten.
        /// </summary>
        public void SetIndexValue(Object[] oValue)
        {
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strCLYS = oValue[2].ToString();
            // An empty YS value leaves m_iCurSelCLYS unchanged. For example, {3, "A12", "", "X"}
            // keeps the previous count, while "5" sets it to 5.
            if (!string.IsNullOrEmpty(strCLYS))
                m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            //拿到打开的数据文件夹中的内容,添加到图片浏览控件中
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();
        }

        /// <summary>
        /// Refreshes the thumbnails from ImageList. The editor is touched only when the viewer tab
        /// (index 1) is active: it opens the selected thumbnail if one exists, otherwise it shows a
        /// blank image. Errors are shown and return false.
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                //0.加载图片查看控件的内容
                string strFileDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strFileDir);
                //3.优势加载页面条件：列表有数据
                if (tabCamAndView.SelectedIndex == 1)
                {
                    // A blank image is shown both for an empty list and for a list with no
                    // selected file.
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
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.error);
                return false;
            }
        }
        /// <summary>
        /// 给自定义的图片浏览器添加图片
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate( string strFileDir)
        {
            //1.添加新数据，不改变原有数据状态（面向对象的思维）
            m_imgList.AddFiles(ImageList);


            // Counts only items flagged NeedUpLoad and splits them by DeleteFlag. For example,
            // three items, where one is a pending addition, one a pending deletion and one
            // unchanged, give "1张待传,1张待删". When nothing is pending the label is cleared. When
            // ImageList is empty the label is left as it was.
            if (ImageList.Count > 0)
            {
                int addCount = 0;
                int delCount = 0;
                foreach (var item in ImageList)
                {
                    if (item.NeedUpLoad)
                    {
                        if (item.DeleteFlag)
                        {
                            delCount++;
                        }
                        else
                        {
                            addCount++;
                        }
                    }
                }
                // The label shows pending uploads and deletions separately, matching the two
                // passes of the upload methods.
                if (addCount>0||delCount>0) lblDiscription.Text = string.Format("{0}张待传,{1}张待删", addCount, delCount);
                else lblDiscription.Text = "";
            }
        }
        
        //是否有未上传图片
        public bool HasFileNotUpload()
        {
            // Returns true at the first item flagged NeedUpLoad in any manager and any CLID.
            // Pending deletions count as well as pending additions.
            foreach (LocalPathFileManageWPF lfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dic = lfm.DicImageList;
                List<ImageInfo> lstInfo = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> kv in dic)
                {
                    lstInfo = kv.Value;
                    foreach (ImageInfo item in lstInfo)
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
        /// Sends every pending change of every manager to the server. m_strErrorMsg is expected to
        /// be empty on entry, because per-file errors are appended to it and the result is true
        /// only if it is still empty.
        /// </summary>
        private bool UploadAllImages()
        {
            try
            {
                // When the service reports access as forbidden, the method stops before any file
                // is touched.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                //寻找本地图片进度 
                foreach (LocalPathFileManageWPF lfm in m_lsPFM)
                {
                    // Within each CLID list, deletions run before additions. Both passes walk the
                    // list backwards, so RemoveAt(i) never shifts an item that has not been
                    // visited yet.
                    Dictionary<string, List<ImageInfo>> dic = lfm.DicImageList;
                    List<ImageInfo> lstInfo = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> kv in dic)
                    {
                        lstInfo = kv.Value;
                        //先从删除开始
                        for (int i = lstInfo.Count - 1; i >= 0; i--)
                        {
                            //只要本地文件变动需要上传就拿来计算
                            if (lstInfo[i].NeedUpLoad && lstInfo[i].DeleteFlag)
                            {
                                //然后调用方法上传数据库
                                if (string.IsNullOrEmpty(lstInfo[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(lfm.DJBH, lstInfo[i].CLID, Path.GetFileName(lstInfo[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lstInfo[i].IMGID))
                                {
                                    // An item is removed only when the server delete succeeds. A
                                    // failed delete keeps NeedUpLoad and DeleteFlag set, and this
                                    // method then returns false.
                                    lstInfo.RemoveAt(i);
                                }
                                else
                                {
                                    m_strErrorMsg = m_strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lstInfo[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        // Items left here with NeedUpLoad set are additions or edits, and also
                        // deletions that failed above. Those failed deletions are skipped.
                        for (int i = lstInfo.Count - 1; i >= 0; i--)
                        {
                            //只要本地文件变动需要上传就拿来计算
                            if (lstInfo[i].NeedUpLoad && !lstInfo[i].DeleteFlag)
                            {
                                //然后调用方法上传数据库
                                if (m_cls.YW.SaveFileImageWithGDFile(lstInfo[i]))
                                {
                                    lstInfo[i].NeedUpLoad = false;
                                    // After a successful upload the item's CLID is temporarily set
                                    // to the name of the parent of the file's folder for
                                    // MoveImageInfo2Download, then restored. The in-memory item
                                    // therefore keeps its original CLID.
                                    DirectoryInfo info = new DirectoryInfo(Path.GetDirectoryName(lstInfo[i].FilePath));
                                    string oldCLID = lstInfo[i].CLID;
                                    lstInfo[i].CLID = info.Parent.Name;
                                    lfm.MoveImageInfo2Download(lstInfo[i]);
                                    lstInfo[i].CLID = oldCLID;
                                }
                                else
                                {
                                    m_strErrorMsg = m_strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lstInfo[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                m_imgList.SelectedFileName = "";
                // The selection is cleared so the following OpenPic does not reopen a file that
                // may have moved or been deleted.
                return string.IsNullOrEmpty(m_strErrorMsg);
            }
            catch (Exception ex)
            {

                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }
        /// <summary>
        /// Uploads only the changes of the selected grid row's CLID within m_curPFM, the manager of
        /// the last opened row. It works in the same two backward passes as UploadAllImages, but
        /// collects errors in a local string that replaces m_strErrorMsg.
        /// </summary>
        public bool UploadSelectedImages()
        {
            //准备数据
            if (dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            // SelectedValue is the row's CLID, because LoadData sets SelectedValuePath to "CLID".
            string clid = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(clid))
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
                string strErrorMsg = string.Empty;

                // When the CLID has no entry in DicImageList, there is nothing to send and the
                // method returns true.
                Dictionary<string, List<ImageInfo>> dic = m_curPFM.DicImageList;
                string str_DJBH = m_curPFM.DJBH;
                if (dic.ContainsKey(clid))
                {
                    List<ImageInfo> lstInfo = dic[clid];
                    string fileName = string.Empty;
                    //先从删除开始
                    for (int i = lstInfo.Count - 1; i >= 0; i--)
                    {
                        if (lstInfo[i].NeedUpLoad && lstInfo[i].DeleteFlag)
                        {
                            fileName = Path.GetFileName(lstInfo[i].FilePath);
                            //然后调用方法上传数据库
                            if (string.IsNullOrEmpty(lstInfo[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(str_DJBH, lstInfo[i].CLID, fileName))
                                {
                                    lstInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + fileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lstInfo[i].IMGID))
                                {
                                    lstInfo.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + fileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    for (int i = lstInfo.Count - 1; i >= 0; i--)
                    {
                        //只要本地文件变动需要上传就拿来计算
                        if (lstInfo[i].NeedUpLoad && !lstInfo[i].DeleteFlag)
                        {
                            //然后调用方法上传数据库
                            if (m_cls.YW.SaveFileImageWithFile(lstInfo[i]))
                            {
                                lstInfo[i].NeedUpLoad = false;
                                // A successfully saved item stops being pending and is handed to
                                // the manager's download area under its own CLID.
                                m_curPFM.MoveImageInfo2Download(lstInfo[i]);
                                
                            }
                            else
                            {
                                strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lstInfo[i].FilePath) + "]上传出错。";
                            }
                        }
                    }
                }
                // Per-file failures are collected into m_strErrorMsg, and false is returned when
                // any file failed so the caller shows them.
                m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + clid + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + clid + "]上传出现异常", ex);
                return false;
            }

        }

        #region 带身份证号下载方式
        /// <summary>
        /// Fetches a material's server images into the manager's download directory named
        /// "SJMC_CLID". An existing directory counts as already downloaded and returns true without
        /// any server call, so images are fetched only once per directory.
        /// </summary>
        private bool DownLoadImages(string strDJBH, string strCLID, string strSJMC)
        {
            try
            {
                string strFileDir = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                if (Directory.Exists(strFileDir))
                {
                    return true;
                }
                // A null result means the service call failed, and its ErrorMsg is copied into
                // m_strErrorMsg. An empty list is a success that adds nothing.
                List<ImageInfo> lsInfo = m_cls.YW.GetGDFileImages(strFileDir, m_curPFM.DJBH, strCLID);
                if (lsInfo != null)
                {
                    if (lsInfo.Count > 0)
                    {
                        // Downloaded items are appended to any items already held for the CLID,
                        // for example local captures made before the download.
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsInfo);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsInfo;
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
            catch (Exception ex)
            {
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + ex.Message;
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Copies image files the user picks into the local directory of the selected material and
        /// registers each copy as a pending addition. It returns false with a message when no row
        /// or manager is selected or when the row has no CLID.
        /// </summary>
        private bool OpenLocalFile()
        {
            try
            {
                //额外数据检查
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
                DataRowView selectedSQL = dgSJCL.SelectedItem as DataRowView;
                //1.treeview的动态数据必须保存CLID属性
                string strCLID = selectedSQL["clid"].ToString();
                // DataTable column lookup ignores case when no column matches exactly, so "clid"
                // and "djbh" resolve to the CLID and DJBH columns.
                string strDJBH = selectedSQL["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                CommonSetting setting = MySetting.Get<CommonSetting>(new CommonSetting(), "");
                System.Windows.Forms.OpenFileDialog dlg = new System.Windows.Forms.OpenFileDialog();
                // The dialog starts in the last folder used, or in My Pictures the first time.
                dlg.InitialDirectory = string.IsNullOrEmpty(setting.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : setting.LastUploadFilePath;
                dlg.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                dlg.Multiselect = true;
                dlg.FilterIndex = 1;
                if (dlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strSelFileName = dlg.FileNames;
                    string strFormFile = string.Empty;
                    string strToFile = string.Empty;
                    List<ImageInfo> curList = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < strSelFileName.Length; i++)
                    {
                        // The next sequence number is read again for each file, after the previous
                        // file's ImageInfo has been added to curList, and the copy is named by
                        // that number plus the source extension.
                        int maxXH = m_curPFM.GetMaxXH(strCLID);
                        strFormFile = strSelFileName[i];
                        strToFile = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), maxXH.ToString() + Path.GetExtension(strFormFile));
                        FileLib.CopyFile(strFormFile, strToFile, true);
                        ImageInfo img = new ImageInfo();
                        img.DJBH = strDJBH;
                        img.CLID = strCLID;
                        img.FilePath = strToFile;
                        img.XH = maxXH;
                        img.NeedUpLoad = true;
                        curList.Add(img);
                    }
                    // FileName is the first selected file, so its folder is saved as the start
                    // folder for the next dialog.
                    setting.LastUploadFilePath = Path.GetDirectoryName(dlg.FileName);
                    MySetting.Save<CommonSetting>(setting, "");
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
        /// <summary>
        /// Switches to the viewer tab and opens the clicked thumbnail in the editor under the
        /// current CLID.
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;
            int dataIndex = m_imgList.SelectedIndex;
            string strFileName = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strFileName, m_strCurSelCLID);
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Reloads the material grid. Errors are shown and logged and return false.
        /// </summary>
        private bool LoadData()
        {
            try
            {
                RefrashData();
                // The value path must be CLID for UploadSelectedImages to read the CLID from
                // SelectedValue.
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.error);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                return false;
            }
        }


        /// <summary>
        /// 刷新
        /// </summary>
        private bool RefrashData()
        {
            // Replaces the grid's data with a fresh view from the service and keeps a copy of its
            // table in m_dtBackUp.
            DataView dv = m_cls.YW.GetGDCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
            }
            return true;
        }

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (!camera.isConnected)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                // Photos go into the local directory "SJMC_CLID" of the selected material.
                string curWorkCLDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                int imageIndex = m_curPFM.GetMaxXH(m_strCurSelCLID);
                string str = m_curPFM.GetFilePath(curWorkCLDir, imageIndex.ToString());
                // Starts at the manager's next sequence number and steps past any file name
                // already on disk. For example, a start of 4 with files 4 and 5 present gives 6.
                while (File.Exists(str))
                {
                    imageIndex++;
                    str = m_curPFM.GetFilePath(curWorkCLDir, imageIndex.ToString());
                }
                FileLib.CreateDirectory(str);
                bool Result = camera.TakePhoto(str);
                if (!Result) return;
                ImageInfo img = new ImageInfo();
                img.CLID = m_strCurSelCLID;
                img.FilePath = str;
                img.XH = imageIndex;
                img.NeedUpLoad = true;
                // The capture is added to ImageList as a pending addition and shown by OpenPic. A
                // failed capture returns before anything is added.
                ImageList.Add(img);
                OpenPic();
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.error);
            }
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        /// <summary>
        /// The cursor is restored on both paths. A switch error is shown and logged.
        /// </summary>
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.Wait;
                camera.Switch();
                this.Cursor = Cursors.Arrow;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = Cursors.Arrow;
            }
        }


        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Cleared before the call so the message shown reflects only this upload.
            m_strErrorMsg = string.Empty;
            bool bOK = UploadSelectedImages();
            if (!bOK)
            {
                VelsaTo.Notify.MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                VelsaTo.Notify.MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // UploadAllImages appends errors and succeeds only if the message is empty, so it has
            // to start empty.
            m_strErrorMsg = string.Empty;
            if (!UploadAllImages())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                VelsaTo.Notify.MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }



        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!OpenLocalFile())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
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
        /// 设置摄像头水平旋转度数，垂直旋转度数
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The settings dialog needs at least one connected device. It is given the same config
            // key and device list that InitCamera uses.
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Comm f = new FormConfig_Comm();
            f.Name = "CameraConfig_CommScan";
            f.videoDevices = camera.GetVideoDevices();
            f.ShowDialog();
        }

        /// <summary>
        /// Installed as m_cls.Dispose when the control loads. It releases the camera, clears the
        /// editor and removes every manager's working scan directory. A failure is logged and
        /// returns false.
        /// </summary>
        internal bool Dispose()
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
                return false;
            }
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

        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (camera.GetVideoDevices().Count != 0)
            {
                //如果画面已经打开
                camera.Close();

                //初始化当前用户选中的摄像头分辨率
                EnumeratedSupportedFrameSizes(camera.GetVideoDevice());
                if (isFirstResolutionSelected)
                {
                    CameraConfig_Comm obj = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera");
                }
            }
        }

        /// <summary>
        /// 获取摄像头支持的分辨率
        /// </summary>
        /// <param name="videoDevice"></param>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            // Reads the device's capability list. Any error is shown and logged.
            try
            {
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;
                foreach (VideoCapabilities item in videoCapabilities)
                {
                }
                if (videoCapabilities.Length == 0)
                {
                   
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(ex);
            }
        }

        /// <summary>
        /// Shared between both selection handlers. The first resolution selection only closes the
        /// camera and clears this flag. Later selections reopen it.
        /// </summary>
        bool isFirstResolutionSelected = true;

        /// <summary>
        /// Ignored until the camera reports capabilities. Each change closes the stream, and every
        /// change after the first opens it again.
        /// </summary>
        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (camera.videoCapabilities != null && camera.videoCapabilities.Length != 0)
            {
                camera.Close();
                if (isFirstResolutionSelected)
                {
                    isFirstResolutionSelected = false;
                }
                else
                    camera.Open();
            }
        }

        /// <summary>
        /// Runs once a second from the InitCamera loop and reads the capability at
        /// camera.ResultionIndex for the current device.
        /// </summary>
        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }
                VideoCapabilities vc = (camera.GetVideoDevice()).VideoCapabilities[camera.ResultionIndex];
                int width = 0;
                int height = 0;
                double r = 1;
                // For a 90 or 270 degree rotation the width is derived from the height. Otherwise
                // the height is derived from the width, scaling both by the frame's aspect ratio.
                if (camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._270 || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转._90)
                {
                    height = 0;
                    width = 0; r = 1;
                    r = (double)height / vc.FrameSize.Height;
                    width = (int)(vc.FrameSize.Width * r);
                    r = (double)width / vc.FrameSize.Width;
                    height = (int)(vc.FrameSize.Height * r);
                }
                else
                {
                    width = 0;
                    height = 0; r = 1;
                    r = (double)width / vc.FrameSize.Width;
                    height = (int)(vc.FrameSize.Height * r);
                    r = (double)height / vc.FrameSize.Height;
                    width = (int)(vc.FrameSize.Width * r);
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as ResultionIndex being outside the device's capability list,
                // resets the index to 0 for the next pass.
                camera.ResultionIndex = 0;
            }
        }

      
    }
}
