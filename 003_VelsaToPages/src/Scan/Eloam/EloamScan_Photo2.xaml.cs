/*
 * Runs a WPF page that lists the rows from m_cls.YW.GetSJCL in the dgSJCL grid, captures or
 * imports photos for the selected row, lets them be edited in an ImgSprite, and sends or deletes
 * them through m_cls.YW. The owner sets Node before the control loads. UserControl_Loaded then
 * hosts the camera control, wires the editor and workflow callbacks, and builds one
 * LocalPathFileManageWPF per distinct DJBH. Selecting a row makes that row's manager active
 * through SetArgs, fetches images unless its download directory already exists, and loads its
 * ImageList, which OpenPic pushes into the thumbnails. Taking, importing, editing and deleting
 * images only set NeedUpLoad and DeleteFlag on ImageInfo entries, and the upload buttons later act
 * on those flags.
 */
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using PhotoSprite;
using SouthCameraScan;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using Xceed.Wpf.AvalonDock.Layout;

namespace VelsaTo.Pages.Scan.Eloam
{
    /// <summary>
    /// EloamScan_Photo.xaml 的交互逻辑
    /// </summary>
    public partial class EloamScan_Photo2 : UserControl
    {

        #region 字段

        public int KeyID;     // 材料ID,用于检查数据加载用

        /// <summary>
        /// Failure text shared between the bool-returning worker methods and their click handlers.
        /// The upload and import handlers set it to empty, call the worker, and show it only when
        /// the worker returns false, so a worker must write it before returning false.
        /// </summary>
        private string m_strErrorMsg = string.Empty;

        /// <summary>
        /// Row source for the page. RefrashData replaces it with the table behind the DataView from
        /// YW.GetSJCL, and SetArgs overwrites it with whatever DataTable it is handed.
        /// </summary>
        private DataTable m_dtData; // 加载的数据

        /// <summary>
        /// A DataTable.Copy taken at each refresh, so later edits made through the grid's view do
        /// not reach it.
        /// </summary>
        private DataTable m_dtBackUp; //备份的数据，用于刷新

        /// <summary>
        /// 缓存图片路径
        /// </summary>
        private LocalPathFileManageWPF m_LocalPathFileManage;
        /// <summary>
        ///     图片管理列表,界面显示图片路径获取目录每次要重新初始化
        ///     每次切换原来的要保存
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();

        /// <summary>
        ///     当前使用的目录管理类
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;
        public string DJBH = "";

        /// <summary>
        ///     业务登记号列表
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        ///     所属的业务流程类
        /// </summary>
        private ScanWork_Photo2 m_cls = null;

        /// <summary>
        /// 当前选择的行
        /// </summary>
        private int m_iCurSelIndex = -1;

        /// <summary>
        /// 上一次选择的行
        /// </summary>
        private int m_iLastSelIndex = -1;

        /// <summary>
        /// 当前页码
        /// </summary>
        private int m_iCurSelPageIndex = 1;

        /// <summary>
        /// 当前选择的材料ID
        /// </summary>
        private string m_strCurSelCLID = String.Empty;

        /// <summary>
        /// 当前选择的材料应收份数
        /// </summary>
        private int m_iCurSelCLYS = 0;
        /// <summary>
        /// 当前印章图片列表
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// 图像对象
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();

        /// <summary>
        /// 摄像机头
        /// </summary>
        protected readonly VelsaTo.Camera.ScanCamera camera;

        /// <summary>
        /// 上一次打开的图片ID
        /// </summary>
        private string m_strPreIMGID = string.Empty;

        /// <summary>
        /// 上一次打开的登记号
        /// </summary>
        private string m_strPreDJBH = string.Empty;

        private int m_iLastImageIndex = -1;

        #endregion


        #region 窗体加载事件
        /// <summary>
        /// Write-only hookup to the workflow object. It must be set before the Loaded event fires,
        /// because the load handler registers callbacks on m_cls and every YW call in this page
        /// goes through m_cls.
        /// </summary>
        public VelsaTo.Pages.Scan.Work.ScanWork_Photo2 Node
        {
            set
            {
                m_cls = value;

            }
        }

        /// <summary>
        /// 初始化
        /// </summary>
        public EloamScan_Photo2() : this(new VelsaTo.Camera.ScanCamera_Eloam()) { }

        /// <summary>
        /// 通用摄像头页面（CommScan_Photo2）换用自己的摄像头
        /// </summary>
        protected EloamScan_Photo2(VelsaTo.Camera.ScanCamera camera)
        {
            // The parameterless constructor passes a ScanCamera_Eloam, and this protected overload
            // lets a derived page supply a different camera. The load handler later hosts the
            // control returned by camera.GetCameraControl().
            this.camera = camera;
            InitializeComponent();
            // m_imgList exists only after InitializeComponent has run, so the subscription has to
            // come after it.
            m_imgList.ItemClick += new VelsaTo.Common.ImageThumbs.ImageItemClick(m_imgList_CellClick);
        }

        /// <summary>
        /// 是否已经加载
        /// </summary>
        bool isLoad = false;

        public string CONNECTIONID { get; set; }
        /// <summary>
        /// 窗体加载完事件
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {            
            // WPF can raise Loaded again when the control is re-attached to the visual tree. The
            // flag limits camera init, callback wiring and InitBusiness to one run, and it is set
            // only at the end, so a throw before then lets the next Loaded repeat the sequence.
            if (isLoad)
                return;

            // The camera control is created only while the host is empty, so one control instance
            // stays in place.
            if(CameraHost.Child==null)
                 CameraHost.Child = camera.GetCameraControl();

            ImgSpriteHost.Child = m_aximage;
            // After a save the editor calls ImageEndEdit, and on delete it calls DelImages. Both
            // act on the current CLID and the active manager.
            m_aximage.AfterImageSaved = new ImgSprite.ImageSavedHandler(ImageEndEdit);  //图片编辑完成情况
            m_aximage.ImageDelete = new ImgSprite.ImageDeleteHandler(DelImages);        //演示删除
            
            //注册业务类中的方法
            m_cls.CheckUpload = new ScanWork_Photo2.Event(HasFileNotUpload);
            // From here on, m_cls.CheckUpload runs HasFileNotUpload, and m_cls.Dispose runs this
            // page's Dispose.
            m_cls.Dispose = new ScanWork_Photo2.Event(Dispose);

            //初始化摄像头
            camera.Init();

            this.InitBusiness();

            isLoad = true;
        }

        /// <summary>
        /// 图片编辑完成事件
        /// </summary>
        /// <param name="strFileName">文件路径</param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName,string preCLID)
        {

            // Finds the edited file's ImageInfo under preCLID when the editor supplies one, and
            // otherwise under m_strCurSelCLID.
            ImageInfo info = m_LocalPathFileManage.GetImageInfoByPath(String.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);

            // A file the manager does not report as new is moved. Only the directory of its
            // GetLocalFilePath result is kept, and the file name stays the same, so an edited
            // 3.jpg lands in that directory as 3.jpg and the entry is repointed there.
            if (!m_LocalPathFileManage.IsNew(strFileName))
            {
                string strNewPath = Path.Combine(Path.GetDirectoryName(m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                // The copy overwrites and runs before the delete, so if the copy throws, the
                // edited file is still in its old place.
                DalteTia.FileLib.CopyFile(strFileName, strNewPath, true);
                info.FilePath = strNewPath;
                DalteTia.FileLib.DeleteFile(strFileName);
            }
            // Every edit flags the entry, whether it was moved or not, so the next upload sends it
            // and AddNavigate counts it as pending.
            info.NeedUpLoad = true;

            // The edited file is selected before OpenPic, so the editor reopens that file instead
            // of starting a blank image.
            m_imgList.SelectedFileName = info.FilePath;

            this.OpenPic();
            
            return true;
        }

        #endregion

        #region 初始化参数数据

        /// <summary>
        /// 设置界面初始化参数
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(object[] oValue)
        {
            // oValue[0] is the row table and oValue[1] is the manager to make active. Any value in
            // slot 1 that is not a LocalPathFileManageWPF leaves m_LocalPathFileManage null, and
            // the next line then throws. Both callers pass m_dtData as slot 0.
            m_dtData = oValue[0] as DataTable;
            m_LocalPathFileManage = oValue[1] as LocalPathFileManageWPF;
            m_LocalPathFileManage.FileType = "jpg";

            // Each SetArgs call gives the editor the active manager's DJBH and the fixed PHOTO
            // type.
            m_aximage.DJBH = m_LocalPathFileManage.DJBH;
            m_aximage.Type = "PHOTO";
        }

        #endregion

        #region 业务处理
        /// <summary>
        /// 初始化业务
        /// </summary>
        private void InitBusiness()
        {
            // 加载数据
            this.LoadData();
            //设置导航
            this.SetNavigatorState();

            // 组织一个图片管理类，存储一个登记号对应的文件管理
            if (DJBHList.Count > 0)
            {
                // Adds one manager per DJBH, in DJBHList order, and makes the first one active
                // until a row selection picks another. If DJBHList is empty, nothing becomes
                // active, and m_LocalPathFileManage stays null until a row is opened.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));

                this.SetArgs(new object[] { m_dtData, m_lsPFM[0] });
            }
        }
        /// <summary>
        ///     导航状态设置
        /// </summary>
        private void SetNavigatorState()
        {
            // Collects the distinct DJBH values in first-seen row order: rows with A, B, A give
            // DJBHList [A, B]. A null or empty table returns before the clear, so DJBHList keeps
            // its old contents.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
                return;
            string strDJBH = string.Empty;
            List<string> lsDJBH = new List<string>();

            foreach (DataRow row in m_dtData.Rows)
            {
                strDJBH = row["DJBH"].ToString();
                if (!lsDJBH.Contains(strDJBH))
                {
                    lsDJBH.Add(strDJBH);
                }
            }

            DJBHList.Clear();
            DJBHList.AddRange(lsDJBH);
            if( lsDJBH.Count < 2 )
                return;
            lsDJBH.Insert(0, "全部");
        }

        #endregion

        #region 图像刷新操作
        /// <summary>
        /// 删除文件
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // The dialog's default button is Cancel (Button2), so pressing Enter keeps the images.
            // Returning false tells the editor callback that nothing was flagged.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iCount = m_imgList.CellsCount;

                    if (iCount == 0) // 存储的图片为0，则创建一个空图片
                    {
                        VelsaTo.Notify.MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    else
                    {
                        string str = string.Empty;
                        ImageInfo info = null;
                        string[] strFiles = m_imgList.SelectedFileNames;
                        if (strFiles == null || strFiles.Length == 0)
                        {
                            VelsaTo.Notify.MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                            return false;
                        }

                        // Nothing is removed from disk or from the list here. Each selected entry
                        // under the current CLID is flagged DeleteFlag and NeedUpLoad, and the
                        // next upload calls YW's delete methods and drops the entry only when the
                        // delete succeeds.
                        foreach (string strFile in strFiles)
                        {
                            info = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFile);
                            info.DeleteFlag = true;
                            info.NeedUpLoad = true;
                        }
                        // Clearing the selection makes OpenPic start a blank editor when the image
                        // tab is showing.
                        m_imgList.SelectedFileName = "";
                        this.OpenPic();
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Error("异常", ex.Message);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 打开并且显示CLID
        /// </summary>
        private void OpenAndShowCLID()
        {
            // Runs on every cell-selection change. A row whose IMGID matches the last opened one
            // is skipped, so moving between cells of the same row does nothing.
            if (dgSJCL.SelectedIndex < 0)
                return;

            DataRowView row = dgSJCL.SelectedItem as DataRowView;

            // The row's IMGID is the CLID key for the manager, the download directory,
            // SetIndexValue and the uploads.
            string strIMGID = row["IMGID"].ToString();

            string strDJBH = row["DJBH"].ToString();

            if (m_strPreIMGID.Equals(strIMGID))
            {
                return;
            }

            // LX goes to SetIndexValue as its third element, where a non-empty value passes
            // through Convert.ToInt32 and so must be numeric.
            string strLX=row["LX"].ToString();

            // Reuses the manager already built for this DJBH, or creates one and keeps it. Each
            // DJBH therefore keeps one manager, with its pending flags, across row switches.
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM == null)
            {
                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
            }

            // The manager must become active before SetIndexValue runs, because SetIndexValue
            // reads the image list from m_LocalPathFileManage.
            this.SetArgs(new object[] { m_dtData, m_curPFM });

            //文件名
            string strFileName = Path.GetFileName(row["FILEPATH"].ToString());

            // A download failure is shown but does not stop the row from opening. The row is
            // listed with whatever images the manager already holds.
            bool bResult = DownLoadImage(strDJBH, strIMGID, strFileName);
            if (!bResult)
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("扫描", m_strErrorMsg);
            }

            m_curPFM.CLID = strIMGID;

            // Makes the grid index, IMGID and LX current, which reloads ImageList and the
            // thumbnails.
            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strIMGID, strLX });

            // Stored only after the open completes. m_strPreDJBH later supplies the DJBH for
            // images taken with the camera or imported for this row.
            m_strPreIMGID = strIMGID;
            m_strPreDJBH = strDJBH;

            //扫描使能
            ScanEnable(true);
        }

        /// <summary>
        /// Grid selection handler. It shows a wait cursor while the row's images are fetched and
        /// listed.
        /// </summary>
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// 请求后台下载已经上传过的图片
        /// </summary>
        /// <param name="strCLID">材料ID</param>
        /// <returns></returns>
        private bool DownLoadImage(string strDJBH, string strIMGID, string fileName)
        {
            try
            {
                // An existing download directory for this IMGID counts as already downloaded, so
                // the method returns true without calling YW.GetFileImage. Only a missing
                // directory triggers a fetch.
                string strDir = m_curPFM.GetDownLoadFileDir(strIMGID);
                if (Directory.Exists(strDir))
                {
                    return true;
                }

                // Fetched entries are appended to the manager's list for this IMGID, or become
                // that list. A null or empty result is not treated as an error, and the method
                // still returns true.
                List<ImageInfo> lsImg = m_cls.YW.GetFileImage(strDir, m_curPFM.DJBH, strIMGID, fileName);
                if (lsImg != null)
                {
                    if (lsImg.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strIMGID))
                        {
                            m_curPFM.DicImageList[strIMGID].AddRange(lsImg);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strIMGID] = lsImg;
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // The text names the IMGID, and OpenAndShowCLID shows it as an error notice.
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strIMGID + "]出现错误->" + ex.Message;
                return false;
            }
        }

        #endregion

        #region 处理属性

        /// <summary>
        /// 设置当前窗体内属性值
        /// </summary>
        public void SetIndexValue(object[] oValue)
        {
            // Moves the current grid index into m_iLastSelIndex before storing the new one. Slot 1
            // becomes the CLID on both this page and the active manager. Slot 2 is optional, and
            // an empty string leaves m_iCurSelCLYS at its previous value.
            this.m_iLastSelIndex = this.m_iCurSelIndex;
            this.m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            this.m_strCurSelCLID = oValue[1].ToString();
            this.m_LocalPathFileManage.CLID = this.m_strCurSelCLID;
            string strYS = oValue[2].ToString();
            if (!string.IsNullOrEmpty(strYS))
                this.m_iCurSelCLYS = Convert.ToInt32(oValue[2]);

            //获取图片列表
            this.ImageList = this.m_LocalPathFileManage.GetImageList(this.m_strCurSelCLID);
            // ImageList now holds what the manager returns for this CLID. Clearing the thumbnail
            // selection first makes the editor start blank instead of showing an image from the
            // previous row.
            m_imgList.SelectedFileName = "";
            this.OpenPic();
        }

        /// <summary>
        /// 打开图片，如果当前还没有图片，但是要处理当前业务
        /// </summary>
        /// <returns></returns>
        private bool OpenPic()
        {
            try
            {
                // The directory for the current CLID is handed to AddNavigate, which refreshes the
                // thumbnails and the pending label from ImageList.
                string strDir = this.m_LocalPathFileManage.GetCurSLCLDir(this.m_strCurSelCLID);

                //刷新摄像列表
                this.AddNavigate(strDir);

                // 如果切换到图片视图
                if (this.tabCamAndView.SelectedIndex == 1)
                {
                    // The editor is touched only while the image tab (index 1) is showing. A
                    // selected thumbnail opens its file, and anything else starts a blank image.
                    if (m_imgList.CellsCount > 0)
                    {
                        if (m_imgList.CellsCount > 0 && !string.IsNullOrEmpty(m_imgList.SelectedFileName))
                        {
                            this.m_aximage.OpenPic(m_imgList.SelectedFileName, m_strCurSelCLID);
                        }
                        else
                        {
                            this.m_aximage.New();
                        }
                    }
                    else
                    {
                        this.m_aximage.New();
                    }
                }
                // Returns true whether or not the image tab is showing. False only comes from an
                // exception, after a warning notice.
                return true;
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, VelsaTo.Notify.NotificationImage.Warning);
                return false;
            }
        }

        /// <summary>
        /// Loads ImageList into the thumbnails and counts the NeedUpLoad entries, split by
        /// DeleteFlag. For three entries with one new and one marked for deletion, the label reads
        /// 1张待传,1张待删. With nothing flagged the label is cleared, and an empty ImageList leaves its
        /// old text. Entries with DeleteFlag but no NeedUpLoad are not counted.
        /// </summary>
        public void AddNavigate(string strFileDir)
        {
            //增加图片到活动列表
            m_imgList.AddFiles(ImageList);

            //获取待传数据
            if (ImageList.Count > 0)
            {
                int iCountUpload = 0; //待上传图片数
                int iCountDelete = 0; //待删除图片数
                foreach (ImageInfo info in ImageList)
                {
                    if (info.NeedUpLoad)
                    {
                        if (info.DeleteFlag)
                        {
                            iCountDelete++;
                        }
                        else
                        {
                            iCountUpload++;
                        }
                    }
                }
                if (iCountUpload > 0 || iCountDelete > 0)
                    lblDiscription.Text = String.Format("{0}张待传,{1}张待删", iCountUpload, iCountDelete);
                else
                    lblDiscription.Text = "";
            }
        }

        #endregion

        #region 3个过程函数，用户在业务处理过程中进行内部调用

        /// <summary>
        /// 材料是否未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            //遍历所有管理类
            foreach (LocalPathFileManageWPF file in m_lsPFM)
            {
                // Walks every manager and every CLID list and returns true at the first NeedUpLoad
                // entry. That includes entries waiting only to be deleted, and rows that are not
                // currently shown.
                Dictionary<string, List<ImageInfo>> dicImage = file.DicImageList;
                List<ImageInfo> listImg = new List<ImageInfo>();
                foreach (var v in dicImage)
                {
                    listImg = v.Value;
                    foreach (ImageInfo info in listImg)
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
        ///     非单个选择的调用。
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {

                // When IsForbidden returns true, nothing is sent and no flag changes.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                // Failures do not stop the loops. Every manager and CLID list is processed, and
                // each failed file adds one line to strError.
                string strError = string.Empty;
                //遍历所有管理类
                foreach (LocalPathFileManageWPF file in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dicImage = file.DicImageList;
                    List<ImageInfo> listImg = new List<ImageInfo>();
                    foreach (var v in dicImage)
                    {
                        listImg = v.Value;
                        // Deletes run first and walk backwards, because RemoveAt shifts every
                        // later entry down one place. For [a, b, c] with b removed at index 1, the
                        // walk moves on to index 0 (a) and skips nothing. A forward walk would
                        // skip the entry after each removal.
                        for (int i = listImg.Count - 1; i >= 0; i--)
                        {
                            if (listImg[i].NeedUpLoad && listImg[i].DeleteFlag)
                            {
                                // Images with no IMGID are deleted by file name. A delete that
                                // fails leaves the image in the list, still flagged.
                                if (string.IsNullOrEmpty(listImg[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(file.DJBH, listImg[i].CLID, System.IO.Path.GetFileName(listImg[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(listImg[i].IMGID))
                                {
                                    listImg.RemoveAt(i);
                                }
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + System.IO.Path.GetFileName(listImg[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        // This pass takes only entries without DeleteFlag, so an entry whose
                        // delete just failed is not sent as an upload. A successful send clears
                        // NeedUpLoad and hands the entry to MoveImageInfo2Download.
                        for (int i = listImg.Count - 1; i >= 0; i--)
                        {
                            if (listImg[i].NeedUpLoad && !listImg[i].DeleteFlag)
                            {
                                // A failed upload leaves NeedUpLoad set, so the next upload
                                // retries it. Failures here are collected, and the method then
                                // returns false.
                                if (m_cls.YW.SaveFileImageWithFile(listImg[i]))
                                {
                                    listImg[i].NeedUpLoad = false;
                                    file.MoveImageInfo2Download(listImg[i]);
                                }
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + System.IO.Path.GetFileName(listImg[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Clears the thumbnail selection, so the OpenPic that follows a successful run
                // starts a blank editor.
                m_imgList.SelectedFileName = "";

                this.m_strErrorMsg = strError;
                // One failed delete and one failed upload give two newline-led lines and a false
                // result. Successes from the same run stay applied.
                return string.IsNullOrEmpty(strError);
            }
            catch (Exception ex)
            {
                // An exception stops the run part-way. Entries removed and flags cleared before it
                // stay that way.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;

                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        ///     单个材料的调用
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // Works only on the selected row. Its IMGID is the key into m_curPFM.DicImageList, and
            // the DJBH comes from m_curPFM, so the row must already have been opened by a
            // selection.
            if (dgSJCL.SelectedItem == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            DataRowView row = dgSJCL.SelectedItem as DataRowView;
            string strCLID = row["IMGID"].ToString();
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

                string strError = string.Empty;

                Dictionary<string, List<ImageInfo>> dicImage = m_curPFM.DicImageList;
                string DJBH = m_curPFM.DJBH;
                // A row with no list in DicImageList has nothing to send. strError stays empty,
                // the method returns true, and the handler reports the upload as complete.
                if (dicImage.ContainsKey(strCLID))
                {
                    List<ImageInfo> listImg = dicImage[strCLID];
                    string strFileName = string.Empty;
                    // Walks backwards, as in UploadAllImages, so RemoveAt cannot shift entries
                    // that have not been checked yet.
                    for (int i = listImg.Count - 1; i >= 0; i--)
                    {
                        if (listImg[i].NeedUpLoad && listImg[i].DeleteFlag)
                        {
                            strFileName = System.IO.Path.GetFileName(listImg[i].FilePath);

                            if (string.IsNullOrEmpty(listImg[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(DJBH, listImg[i].CLID, strFileName))
                                {
                                    listImg.RemoveAt(i);
                                }
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(listImg[i].IMGID))
                                {
                                    listImg.RemoveAt(i);
                                }
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    // A successful send clears NeedUpLoad and passes the entry to
                    // MoveImageInfo2Download, so HasFileNotUpload no longer counts it.
                    for (int i = listImg.Count - 1; i >= 0; i--)
                    {
                        if (listImg[i].NeedUpLoad)
                        {
                            if (m_cls.YW.SaveFileImageWithFile(listImg[i]))
                            {
                                listImg[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(listImg[i]);
                            }
                            else
                            {
                                strError += Environment.NewLine + "文件[" + System.IO.Path.GetFileName(listImg[i].FilePath) + "]上传出错。";
                            }
                        }
                    }
                }

                // Per-file failures are joined into the message, and the method then returns
                // false so the caller shows them.
                this.m_strErrorMsg = strError;

                return string.IsNullOrEmpty(strError);
            }
            catch (Exception ex)
            {
                // Both the message and the log entry name the row's IMGID, not a file name.
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        ///     请求后台下载对应业务对应的材料的图片
        /// </summary>
        /// <param name="strCLID">材料ID</param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID)
        {
            try
            {
                // Uses the same directory check as DownLoadImage. Unlike DownLoadImage, it calls
                // YW.GetFileImages with an empty file name, and a null result copies YW's
                // m_strErrorMsg and returns false.
                string strDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(strDir))
                {
                    // 已经加载完成
                    return true;
                }

                List<ImageInfo> lsImg = m_cls.YW.GetFileImages(strDir, m_curPFM.DJBH, strCLID, "");
                if (lsImg != null)
                {
                    if (lsImg.Count > 0)
                    {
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

        #endregion

        #region 选择本地文件

        /// <summary>
        ///     单个材料的调用,打开本地文件，可以选择多个文件
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            try
            {
                // Needs a selected row and an active manager. m_curPFM is set only once
                // OpenAndShowCLID has opened a row.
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
                DataRowView row = dgSJCL.SelectedItem as DataRowView;
                // The "djbh" column name is lower-case here while other methods use
                // "DJBH". DataRow column lookup falls back to a case-insensitive
                // match, so each read resolves to whichever column the table holds under that
                // name.
                string strCLID = row["IMGID"].ToString();
                string DJBH = row["djbh"].ToString();
                // A row without an IMGID cannot take files, because IMGID is the key for the
                // destination directory and the image list.
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                // The dialog starts in the folder of the last import, or in My Pictures when no
                // folder is saved.
                CommonSetting comset = VelsaTo.Common.Helpers.MySetting.Get<CommonSetting>(new CommonSetting());
                System.Windows.Forms.OpenFileDialog of = new System.Windows.Forms.OpenFileDialog();
                of.InitialDirectory = string.IsNullOrEmpty(comset.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : comset.LastUploadFilePath;
                of.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                of.Multiselect = true;
                of.FilterIndex = 1;

                if (of.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strFileNames = of.FileNames;
                    string strSourceFile = string.Empty;
                    string strDestFile = string.Empty;
                    // Imported entries go into the list the manager returns for this CLID, each
                    // flagged NeedUpLoad, so the next upload sends them.
                    List<ImageInfo> lsImg = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < strFileNames.Length; i++)
                    {
                        // GetMaxXH is called again for each file, and the XH becomes the
                        // destination name with the source extension kept: XH 4 and photo.png give
                        // 4.png in the CLID's local directory. The copy overwrites any file with
                        // that name.
                        int curXH = m_curPFM.GetMaxXH(strCLID);

                        strSourceFile = strFileNames[i];
                        strDestFile = Path.Combine(m_curPFM.GetLocalFileDir(strCLID), curXH.ToString() + System.IO.Path.GetExtension(strSourceFile));
                        FileLib.CopyFile(strSourceFile, strDestFile, true);

                        ImageInfo info = new ImageInfo();
                        // The DJBH comes from m_strPreDJBH, the DJBH of the row last opened by
                        // OpenAndShowCLID.
                        info.DJBH = m_strPreDJBH;
                        info.CLID = strCLID;
                        info.FilePath = strDestFile;
                        info.XH = curXH;
                        info.NeedUpLoad = true;

                        lsImg.Add(info);
                    }

                    // FileName is the first selected file, so its folder becomes the next starting
                    // folder. The setting is saved only after a confirmed dialog.
                    comset.LastUploadFilePath = System.IO.Path.GetDirectoryName(of.FileName);

                    VelsaTo.Common.Helpers.MySetting.Save(comset);
                }

                // A cancelled dialog also returns true, and the handler then only refreshes with
                // OpenPic.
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

        #region 菜单事件

        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Nothing is written while the camera is not connected.
                if (!camera.isConnected)
                {
                    VelsaTo.Notify.MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                string strDir = this.m_LocalPathFileManage.GetLocalFileDir(this.m_strCurSelCLID);
                string strDir2 = this.m_LocalPathFileManage.GetCurSLCLDir(this.m_strCurSelCLID);
                // The same XH string is passed to GetFilePath with the CLID's local directory, and
                // later parsed back into ImageInfo.XH.
                string strXH = (this.m_LocalPathFileManage.GetMaxXH(this.m_strCurSelCLID)).ToString();
                string strFile = this.m_LocalPathFileManage.GetFilePath(strDir, strXH);

                FileLib.CreateDirectory(strFile);

                bool bReturn = camera.TakePhoto(strFile);

                // A failed capture returns without a notice and adds no entry.
                if (!bReturn) return;

                ImageInfo file = new ImageInfo();
                file.CLID = this.m_strCurSelCLID;
                file.DJBH = this.m_strPreDJBH;
                file.FilePath = strFile;
                file.XH = int.Parse(strXH);
                file.NeedUpLoad = true;

                // The entry goes into ImageList, which SetIndexValue loaded for the current CLID.
                // OpenPic then shows it in the thumbnails and in the pending count.
                this.ImageList.Add(file);

                this.OpenPic();
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, VelsaTo.Notify.NotificationImage.Warning);
                return;
            }
        }

        /// <summary>
        /// Clicking a thumbnail switches to the image tab (index 1) first, then opens the clicked
        /// file in the editor under the current CLID.
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            this.tabCamAndView.SelectedIndex = 1;

            int iInActive = this.m_imgList.SelectedIndex;
            string strFileName = this.m_imgList.SelectedFileName;

            m_aximage.OpenPic(strFileName, m_strCurSelCLID);

            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        #endregion

        #region 界面事件响应

        /// <summary>
        ///     加载数据
        /// </summary>
        /// <returns></returns>
        private bool LoadData()
        {

            try
            {
                //获取所有的收件材料
                this.RefrashData();

                // Set after the refresh, so the grid's SelectedValue reads the XM column.
                this.dgSJCL.SelectedValuePath = "XM";
                return true;
            }
            catch (Exception ex)
            {
                // A load failure disables the toolbar, and opening a row turns it back on.
                VelsaTo.Notify.MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, VelsaTo.Notify.NotificationImage.Warning);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                ScanEnable(false);
                return false;
            }
        }

        /// <summary>
        ///     总开关 
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            // The whole toolbar works as one switch. RefrashData and LoadData turn it off on empty
            // data or failure, and OpenAndShowCLID turns it on.
            toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        ///     重新获取存储数据
        /// </summary>
        /// <returns></returns>
        private bool RefrashData()
        {
            // The grid is bound to the DataView itself, so the grid and m_dtData share one table.
            DataView dv = m_cls.YW.GetSJCL();

            m_dtData = dv.Table;

            //备份数据
            m_dtBackUp = m_dtData.Copy();

            dgSJCL.ItemsSource = dv;

            // An empty result disables the toolbar. A non-empty result leaves it as it was, so it
            // comes back on only when a row is opened.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }

            return true;
        }

        /// <summary>
        /// 打开视频事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // Element 1 of the Eloam config's CameraIndex array becomes the camera index before
            // power is toggled. The cast throws InvalidCastException for any other camera type,
            // and the handler is virtual so a derived page can replace it.
            camera.CameraIndex = ((VelsaTo.Camera.ScanCamera_Eloam)camera).config.CameraIndex[1];
            camera.Power();
        }

        /// <summary>
        /// 视频设备搜索事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void btnReload_Click(object sender, RoutedEventArgs e)
        {
            // Sets the same CameraIndex element as btnPower_Click, then calls Restart(null).
            camera.CameraIndex = ((VelsaTo.Camera.ScanCamera_Eloam)camera).config.CameraIndex[1];
            camera.Restart(null);
        }


        /// <summary>
        /// Runs the same flag-only delete as the editor's delete callback. The result is not used
        /// here.
        /// </summary>
        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            this.DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            // m_strErrorMsg is cleared first, so only this run's failures are shown. On success,
            // OpenPic refreshes the thumbnails and the pending count before the notice.
            this.m_strErrorMsg = string.Empty;
            if (!this.UploadSelectedImages())
            {
                VelsaTo.Notify.MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                this.OpenPic();
                VelsaTo.Notify.MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// Uses the same pattern across every manager, but shows failures as an error notice
        /// instead of an info notice.
        /// </summary>
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            this.m_strErrorMsg = string.Empty;
            if (!this.UploadAllImages())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                this.OpenPic();
                VelsaTo.Notify.MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// A cancelled file dialog still counts as success here and only refreshes the view.
        /// </summary>
        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            this.m_strErrorMsg = string.Empty;
            if (!this.OpenLocalFile())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                this.OpenPic();
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        #endregion

        #region 调用方法

        /// <summary>
        /// 显示属性
        /// </summary>
        protected virtual void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            ((VelsaTo.Camera.ScanCamera_Eloam)camera).ShowProperty();
        }

        /// <summary>
        /// 高拍仪设置
        /// </summary>
        protected virtual void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // Needs an Eloam camera for the cast. With no device attached, a notice is shown and
            // the configuration dialog is not opened.
            eloamComLib.EloamDevice[] edev = (eloamComLib.EloamDevice[])((VelsaTo.Camera.ScanCamera_Eloam)camera).GetVideoDevices();
            if (edev.Length == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            // FormConfig_Eloam receives the device array and is shown modally.
            FormConfig_Eloam fc = new FormConfig_Eloam();
            fc.eloamDevice = edev;
            fc.ShowDialog();
        }

        /// <summary>
        /// 释放摄像与临时文件
        /// </summary>
        /// <returns></returns>
        private bool Dispose()
        {
            // Reached through m_cls.Dispose. The camera is released first, then the editor, then
            // each manager's scan directory. An exception skips the remaining steps, is logged,
            // and makes the method return false.
            try
            {
                //释放摄像
                camera.Dispose();

                //释放图片
                m_aximage.Clear();

                //清除临时文件夹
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

        /// <summary>
        /// Reloads the grid rows and leaves the managers and their pending flags as they were.
        /// </summary>
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            if (!this.LoadData())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void btnSave_Click_1(object sender, RoutedEventArgs e)
        {
        }


        /// <summary>
        /// Runs AddSJCL and shows its m_strErrorMsg on failure. A cancelled dialog counts as
        /// success.
        /// </summary>
        private void btnAdd_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            if (!this.AddSJCL())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("添加材料", m_strErrorMsg);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }
        /// <summary>
        /// 添加收件材料
        /// </summary>
        /// <returns></returns>
        private bool AddSJCL()
        {
            try
            {
                var win = new WinPersonPicture();
                // The owner is the parent when the parent is a Window, and otherwise the
                // application's main window.
                win.Owner = this.Parent is Window ? this.Parent as Window : Application.Current.MainWindow;
                if ((bool)win.ShowDialog())
                {
                    Common.Models.YW_PERSONPICTURES data = win.DATA;
                    // A failed add is reported and the list is left as it was.
                    bool bResult = m_cls.YW.SePersonPicture(data, "add");
                    if (!bResult)
                    {
                        m_strErrorMsg = m_cls.YW.m_strErrorMsg;
                        return false;
                    }
                    this.RefrashData();
                    // After the refresh, the row at index Rows.Count - 1 of the default view is
                    // selected. With 5 rows that is index 4.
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

        private void btnDelete_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            if (!this.DoDelete())
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("删除材料", m_strErrorMsg);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private bool DoDelete()
        {
            try
            {
                if (dgSJCL.SelectedItem == null)
                {
                    return false;
                }

                DataRowView row = dgSJCL.SelectedItem as DataRowView;

                string strCLMC = row["XM"].ToString();
                string strCLID = row["imgid"].ToString();

                // Uses the WPF MessageBox. Any answer other than Yes sets the cancel text, which
                // the handler shows as an error notice.
                if (MessageBoxResult.Yes != MessageBox.Show("删除人员[" + strCLMC + "]，会连同删除当前人员的扫描图片，是否继续删除?",
                "删除", MessageBoxButton.YesNo, MessageBoxImage.Question))
                {
                    m_strErrorMsg = "操作已取消";
                    return false;
                }

                if (!m_cls.YW.DeletePersonPicture(row["DJBH"].ToString(), strCLID))
                {
                    m_strErrorMsg = m_cls.YW.m_strErrorMsg;
                    return false;
                }

                // Local files are removed only after DeletePersonPicture returns true. m_curPFM is
                // the manager of the last opened row, which is the selected row after a normal
                // selection.
                m_curPFM.DelCurSLCLDir(strCLID);

                this.RefrashData();

                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "材料删除出现错误->" + ex.Message;
                return false;
            }
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = System.Windows.Input.Cursors.Wait;
                // The button is disabled during camera.Switch. It is re-enabled, and the cursor
                // reset, on both the success path and the exception path.
                btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                VelsaTo.Notify.MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }
    }
}
