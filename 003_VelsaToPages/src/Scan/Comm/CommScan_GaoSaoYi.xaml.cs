/*
 * Lets a user choose a material row in a grid and collect images for it from a hosted scanning
 * ActiveX control, from local files or from a server download, then edit them and send every
 * pending change to the server. Images are tracked as ImageInfo entries held by one
 * LocalPathFileManageWPF per DJBH; NeedUpLoad marks pending work and DeleteFlag turns that work
 * into a server delete. OpenAndShowCLID picks or creates the manager for the selected row and
 * downloads that material's images. SetIndexValue then makes the material current, and OpenPic and
 * AddNavigate refresh the thumbnails and the editor. Node must be set before the control loads,
 * because loading hands HasFileNotUpload and Dispose to the ScanWork object and fills the grid
 * through it. Worker methods return bool and leave their error text in m_strErrorMsg for the click
 * handlers to show.
 */
using AForge.Video.DirectShow;
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using PhotoSprite;
using SolvaBex;
using SouthCameraScan;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using Forms = System.Windows.Forms;
using Keys = System.Windows.Input.Key;
using TextBox = System.Windows.Controls.TextBox;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan_GaoSaoYi.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan_GaoSaoYi : UserControl
    {
        public int KeyID;
        /// <summary>
        /// Scanning ActiveX control hosted in WPF through _winHost; its EXPORTDIRECTORY plus
        /// "\PowerScan" is the folder that several handlers read scanned images from and then
        /// empty.
        /// </summary>
        private AxSmartScan.AxSmartScanActiveX _axWebOffice;
        private System.Windows.Forms.Integration.WindowsFormsHost _winHost;
        /// <summary>
        /// Material rows, replaced by RefrashData or SetArgs; SetNavigatorState reads the DJBH
        /// column of every row.
        /// </summary>
        private DataTable m_dtData { get; set; }
        /// <summary>
        /// Snapshot copy of m_dtData, taken each time RefrashData rebinds the grid.
        /// </summary>
        private DataTable m_dtBackUp { get; set; }
        /// <summary>
        /// Set by the bool-returning worker methods when they fail; click handlers clear it before
        /// the call and display it when the call returns false.
        /// </summary>
        private string m_strErrorMsg = string.Empty;//错误信息
                                                    /// <summary>
                                                    /// 本地文件管理对象
                                                    /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();

        /// <summary>
        /// 本次文件管理对象
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;

        /// <summary>
        /// Write-only; it must be assigned before Loaded fires, since UserControl_Loaded and
        /// RefrashData dereference m_cls.
        /// </summary>
        public ScanWork Node
        {
            set
            {
                m_cls = value;
            }
        }


        public string DJBH = "";

        /// <summary>
        /// Rebuilt by SetNavigatorState from the distinct DJBH values in m_dtData; InitBusiness
        /// creates one file manager per entry.
        /// </summary>
        public List<string> DJBHList = new List<string>();

        #region 变量定义
        private ScanWork m_cls = null;//扫描业务对象
        /// <summary>
        /// SetIndexValue shifts this value into m_iLastSelIndex before storing the new grid index;
        /// -1 means no row has been made current yet.
        /// </summary>
        private int m_iCurSelIndex = -1;//当前DataGrial的行下标
        private int m_iLastSelIndex = -1;//上一次操作DataGrial的行下标
        /// <summary>
        /// Key for image lookups in m_curPFM, used by OpenPic, DelImages, the thumbnail click and
        /// the scan import.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;//当前DataGrial的材料id
        /// <summary>
        /// Joined with the CLID as "SJMC_CLID" to name a material's local and download folders.
        /// </summary>
        private string m_strCurSelSJMC = "";
        /// <summary>
        /// Updated only when the row's YS value is non-empty, so an empty YS keeps the previous
        /// material's count.
        /// </summary>
        private int m_iCurSelCLYS = 0;//当前材料应缴份数
        /// <summary>
        /// Replaced in SetIndexValue by GetImageList for the current material; AddNavigate shows it
        /// and counts its pending entries, and the scan import appends to it.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();//当前扫描材料对应的图片列表
        #endregion
        /// <summary>
        /// Image editor shown in ImgSpriteHost; UserControl_Loaded wires its save and delete
        /// callbacks to ImageEndEdit and DelImages.
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();

        #region 初始化
        /// <summary>
        /// Builds the WinForms host around the ActiveX control and places it in showPdfPanel1;
        /// thumbnail clicks are routed to m_imgList_CellClick.
        /// </summary>
        public CommScan_GaoSaoYi( )
        {
            InitializeComponent();
            this.m_imgList.ItemClick += this.m_imgList_CellClick;

            _winHost = new System.Windows.Forms.Integration.WindowsFormsHost();

            // Any child already in the host is disposed and detached before the ActiveX control is
            // attached, so the host holds only this control.
            _axWebOffice = new AxSmartScan.AxSmartScanActiveX();
            //宿主对象
            if ( _winHost.Child != null )
            {
                _winHost.Child.Dispose();
                _winHost.Child = null;
            }
            _winHost.Child = _axWebOffice;

            ( ( System.ComponentModel.ISupportInitialize )( _axWebOffice ) ).BeginInit();
            // The control is added to the panel between BeginInit and EndInit, so its
            // initialization completes once it is inside the host.
            this.showPdfPanel1.Children.Add( _winHost );
            ( ( System.ComponentModel.ISupportInitialize )_axWebOffice ).EndInit();
            //文件保存地址
            _axWebOffice.EXPORTDIRECTORY = @"C:\temp";
        }

        /// <summary>
        /// WPF can raise Loaded more than once for the same control; the isLoad guard makes the
        /// setup below run a single time.
        /// </summary>
        private void UserControl_Loaded( object sender, RoutedEventArgs e )
        {
            if ( isLoad ) return;
            this.ImgSpriteHost.Child = m_aximage;
            m_aximage.New();
            this.m_aximage.AfterImageSaved = new ImgSprite.ImageSavedHandler( ImageEndEdit );
            this.m_aximage.ImageDelete = new ImgSprite.ImageDeleteHandler( DelImages );

            // Gives the ScanWork object the pending-upload check and the teardown method; m_cls
            // must already be set through Node.
            m_cls.CheckUpload = HasFileNotUpload;
            m_cls.Dispose = Dispose;
            // The camera starts before InitBusiness loads the grid data and builds the per-DJBH
            // file managers.
            InitCamera();
            InitBusiness();
            isLoad = true;
        }
        /// <summary>
        /// Editor callback after an image is saved. An empty preCLID falls back to the current
        /// material. A file that m_curPFM.IsNew rejects is copied into the folder that
        /// GetLocalFilePath gives for its file name, and its entry is repointed there before the
        /// original is deleted. The entry is then marked for upload and reopened, and the method
        /// always reports true.
        /// </summary>
        private bool ImageEndEdit( string strFileName, string preCLID )
        {
            ImageInfo curImageInfo = m_curPFM.GetImageInfoByPath( string.IsNullOrEmpty( preCLID ) ? m_strCurSelCLID : preCLID, strFileName );
            if ( !m_curPFM.IsNew( strFileName ) )
            {
                if ( !m_curPFM.IsNew( strFileName ) )
                {
                    //先拷贝到正常路径，然后删除
                    string dstPath = System.IO.Path.Combine( System.IO.Path.GetDirectoryName( m_curPFM.GetLocalFilePath( System.IO.Path.GetFileName( strFileName ) ) ), System.IO.Path.GetFileName( strFileName ) );
                    DalteTia.FileLib.CopyFile( strFileName, dstPath, true );
                    // FilePath is repointed before the source is deleted, so the entry never
                    // refers to a file that has already been removed.
                    curImageInfo.FilePath = dstPath;
                    DalteTia.FileLib.DeleteFile( strFileName );
                }
            }
            curImageInfo.NeedUpLoad = true;

            // Selecting the saved file before OpenPic makes OpenPic reopen it in the editor when
            // the preview tab is active.
            m_imgList.SelectedFileName = curImageInfo.FilePath;
            OpenPic();

            return true;
        }
        /// <summary>
        /// 设置参数
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs( object[] oValue )
        {
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }
        #endregion

        #region 初始化camera
        /// <summary>
        /// Uses the same section name that InitCamera later reads the saved device settings from.
        /// </summary>
        ScanCamera_Comm camera = new ScanCamera_Comm( "CameraConfig_CommScan" );
        /// <summary>
        /// Initializes the camera, compares each video device with the first saved device name, and
        /// starts a background loop that calls ResizeVideo once a second until camera.isDispose is
        /// true.
        /// </summary>
        private void InitCamera()
        {
            camera.Init();
            string selectName = "";
            var commsetting = MySetting.Get<CameraConfig_Comm>( new CameraConfig_Comm(), "CameraConfig_CommScan", "Camera" );
            if ( camera.GetVideoDevices().Count != 0 )
            {
                foreach ( FilterInfo videoDevice in camera.GetVideoDevices() )
                {
                    // The saved setting needs at least one entry in Name; an empty array throws
                    // here.
                    if ( videoDevice.Name == commsetting.Name[0] )
                    {
                        selectName = commsetting.Name[0];
                    }
                }
            }

            // The loop runs on a thread-pool thread, so ResizeVideo must not touch WPF elements.
            Task.Factory.StartNew( () =>
            {
                while ( !camera.isDispose )
                {
                    ResizeVideo();
                    Thread.Sleep( 1000 );
                }

            } );
        }

        /// <summary>
        /// LoadData fills the grid and m_dtData, and SetNavigatorState then rebuilds DJBHList from
        /// it. Only after that are the managers created, one per DJBH.
        /// </summary>
        private void InitBusiness()
        {
            LoadData();
            //初始化导航坐标
            SetNavigatorState();
            if ( DJBHList.Count > 0 )
            {
                DJBHList.ForEach( o => m_lsPFM.Add( new LocalPathFileManageWPF( o ) ) );
                // SetArgs runs for each manager in turn, so m_curPFM ends as the last one; with
                // DJBH values A and B it is B's manager.
                foreach ( var pfm in m_lsPFM )
                {
                    SetArgs( new object[] { m_dtData, pfm } );
                }

            }
        }
        #endregion



        #region 导航按钮状态改变
        /// <summary>
        /// 设置导航按钮的状态
        /// </summary>
        private void SetNavigatorState()
        {
            // With no table or no rows, DJBHList keeps its previous contents.
            if ( m_dtData == null || m_dtData.Rows.Count == 0 )
                return;
            string strValue = string.Empty;
            List<string> lstDJBH = new List<string>();
            // Collects distinct DJBH values in first-seen row order; rows with A, A and B give the
            // list A, B.
            foreach ( System.Data.DataRow row in m_dtData.Rows )
            {
                strValue = row["DJBH"].ToString();
                if ( !lstDJBH.Contains( strValue ) )
                {
                    lstDJBH.Add( strValue );
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange( lstDJBH );
            if ( lstDJBH.Count < 2 ) return;
            lstDJBH.Insert( 0, "全部" );

        }

        /// <summary>
        /// Editor delete callback. Nothing is removed from disk or the server here: after an
        /// OK/Cancel prompt that defaults to Cancel, each selected image is flagged for deletion,
        /// and UploadAllImages later performs the delete. It returns false on cancel, an empty list
        /// or no selection, and true after flagging or after an exception.
        /// </summary>
        private bool DelImages()
        {
            if ( Forms.MessageBox.Show( "是否删除当前图片？", "提示", Forms.MessageBoxButtons.OKCancel, Forms.MessageBoxIcon.Question,
                Forms.MessageBoxDefaultButton.Button2 ) == Forms.DialogResult.OK )
            {
                try
                {
                    int iCellCount = this.m_imgList.CellsCount;
                    if ( iCellCount == 0 )
                    {
                        MessageHelper.instanse.Info( "提示", "当前图形列表为空，无需执行删除操作" );
                        return false;
                    }
                    string strFileName = string.Empty;
                    ImageInfo curImageInfo = null;
                    string[] selFiles = this.m_imgList.SelectedFileNames;
                    if ( selFiles == null || selFiles.Length == 0 )
                    {
                        MessageHelper.instanse.Info( "提示", "请在图片列表选择要删除的图片" );
                        return false;
                    }
                    foreach ( var file in selFiles )
                    {
                        // Selected files are resolved within the current material only, by
                        // m_strCurSelCLID.
                        curImageInfo = m_curPFM.GetImageInfoByPath( m_strCurSelCLID, file );
                        curImageInfo.DeleteFlag = true;
                        curImageInfo.NeedUpLoad = true;

                    }
                    // Clearing the selection makes OpenPic reset the editor to a blank image.
                    this.m_imgList.SelectedFileName = "";
                    OpenPic();
                    return true;
                }
                catch ( Exception ex )
                {
                    MessageHelper.instanse.Error( "异常", ex.Message );
                    return true;
                }

            }
            return false;
        }
        /// <summary>
        /// Changing rows first clears the ActiveX pages and deletes jpg and png files left in the
        /// export folder. This keeps earlier scans from being imported into the newly chosen
        /// material.
        /// </summary>
        private void dgSJCL_SelectedCellsChanged_1( object sender, SelectedCellsChangedEventArgs e )
        {
            Cursor = Cursors.Wait;
            _axWebOffice.ClearPages();
            var directory = _axWebOffice.EXPORTDIRECTORY + @"\PowerScan";
            if ( Directory.Exists( directory ) )
            {
                var dir = new DirectoryInfo( directory );
                var files = dir.GetFiles();
                foreach ( var file in files )
                {
                    // EndsWith here is case-sensitive, so files ending in ".JPG" or ".jpeg" stay
                    // in the folder.
                    if ( file.Name.EndsWith( ".jpg" ) || file.Name.EndsWith( ".png" ) )
                    {
                        file.Delete();
                    }
                }
            }
            // "XZCL" lets OpenAndShowCLID skip the reload when the same CLID and DJBH are chosen
            // again.
            OpenAndShowCLID( "XZCL" );
            Cursor = Cursors.Arrow;
        }
        #endregion



        /// <summary>
        /// 打开影像目录下的图片
        /// </summary>
        /// <returns></returns>
        private bool OpenPic()
        {
            // Always refreshes the thumbnail list. The editor is touched only when tab 1, the
            // preview tab, is active: it opens the selected file or is reset when nothing is
            // selected or the list is empty. Any exception is shown, and the method returns false.
            try
            {
                string strFileDir = m_curPFM.GetCurSLCLDir( m_strCurSelCLID ); //扫描材料的本地缓存目录
                AddNavigate( strFileDir );
                if ( tabCamAndView.SelectedIndex == 1 ) //选择图片预览
                {
                    if ( m_imgList.CellsCount > 0 )
                    {
                        if ( m_imgList.CellsCount > 0 && !string.IsNullOrEmpty( m_imgList.SelectedFileName ) )
                        {
                            m_aximage.OpenPic( m_imgList.SelectedFileName, m_strCurSelCLID );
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
            catch ( Exception ex )
            {
                MessageHelper.instanse.Show( "异常", "打开图片失败：" + ex.Message, NotificationImage.Error );
                return false;
            }
        }
        /// <summary>
        /// 将图像文件添加到系统中
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate( string strFileDir )
        {

            // The whole ImageList is handed to the thumbnail control before the counts are taken.
            m_imgList.AddFiles( ImageList );
            // Only entries with NeedUpLoad are counted, split by DeleteFlag. Two pending entries,
            // one of them flagged, give "1张待传,1张待删". An empty ImageList leaves the label as it
            // was.
            if ( ImageList.Count > 0 )
            {
                int iCount_Upload = 0; int iCount_Delete = 0;
                foreach ( ImageInfo curImageInfo in ImageList )
                {
                    if ( curImageInfo.NeedUpLoad )
                    {
                        if ( curImageInfo.DeleteFlag )
                        {
                            iCount_Delete++;
                        }
                        else
                        {
                            iCount_Upload++;
                        }
                    }
                }
                if ( iCount_Upload > 0 || iCount_Delete > 0 )
                    lblDiscription.Text = string.Format( "{0}张待传,{1}张待删", iCount_Upload, iCount_Delete );
                else
                    lblDiscription.Text = "";
            }

        }

        /// <summary>
        /// 判断是否有图片未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Walks every manager and every material list and returns true at the first entry with
            // NeedUpLoad set. Entries flagged for deletion count too, since their server delete is
            // still pending.
            foreach ( LocalPathFileManageWPF pfm in m_lsPFM )
            {
                Dictionary<string, List<ImageInfo>> dicImageList = pfm.DicImageList;
                List<ImageInfo> lstImage = new List<ImageInfo>();
                foreach ( KeyValuePair<string, List<ImageInfo>> kp in dicImageList )
                {
                    lstImage = kp.Value;
                    foreach ( ImageInfo imageInfo in lstImage )
                    {
                        if ( imageInfo.NeedUpLoad )
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// 全部上传
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            // Stops before any transfer when m_cls.IsForbidden reports true. Each material list is
            // then walked twice. The first pass deletes flagged entries on the server and drops
            // each success from the list. The second pass uploads the remaining pending entries.
            // Failed items keep NeedUpLoad, so the final HasFileNotUpload check turns any failure
            // into a partial-failure message.
            try
            {
                if ( m_cls.IsForbidden() )
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                foreach ( LocalPathFileManageWPF pfm in m_lsPFM )
                {
                    Dictionary<string, List<ImageInfo>> dicImageList = pfm.DicImageList;
                    List<ImageInfo> lstImage = new List<ImageInfo>();
                    foreach ( KeyValuePair<string, List<ImageInfo>> kp in dicImageList )
                    {
                        lstImage = kp.Value;
                        //其中过滤掉被删除的条目
                        for ( int i = lstImage.Count - 1; i >= 0; i-- )
                        {
                            // The list is walked from the end so that RemoveAt does not shift
                            // entries that are still to be visited. An entry without IMGID is
                            // deleted by DJBH, CLID and file name, and one with IMGID by that id.
                            if ( lstImage[i].NeedUpLoad && lstImage[i].DeleteFlag )
                            {
                                //删除操作
                                if ( string.IsNullOrEmpty( lstImage[i].IMGID )
                                    ? m_cls.YW.DelFileImageWithFileName( pfm.DJBH, lstImage[i].CLID, System.IO.Path.GetFileName( lstImage[i].FilePath ) )
                                    : m_cls.YW.DelFileImageWithImgid( lstImage[i].IMGID ) )
                                {
                                    lstImage.RemoveAt( i );
                                }
                            }
                        }
                        //遍历无删除标志的内容
                        for ( int i = lstImage.Count - 1; i >= 0; i-- )
                        {
                            // Entries whose delete failed in the first pass still carry DeleteFlag
                            // and are skipped here.
                            if ( lstImage[i].NeedUpLoad && !lstImage[i].DeleteFlag )
                            {
                                if ( m_cls.YW.SaveFileImageWithGDFile( lstImage[i] ) )
                                {
                                    // Clearing NeedUpLoad after a successful save is what takes
                                    // the entry out of HasFileNotUpload and the pending counts.
                                    lstImage[i].NeedUpLoad = false;

                                    //上传完毕后将图片从temp转移到download目录中
                                    DirectoryInfo dir = new DirectoryInfo( System.IO.Path.GetDirectoryName( lstImage[i].FilePath ) );


                                    // For a file at ...\X\Y\3.jpg, dir is Y and dir.Parent.Name is
                                    // X. CLID holds X only while MoveImageInfo2Download runs and
                                    // is restored afterwards.
                                    var curCLID = lstImage[i].CLID;
                                    lstImage[i].CLID = dir.Parent.Name;
                                    pfm.MoveImageInfo2Download( lstImage[i] );
                                    lstImage[i].CLID = curCLID;



                                }
                            }
                        }
                    }
                }
                // Clears the thumbnail selection so the following OpenPic shows a blank editor.
                m_imgList.SelectedFileName = "";
                if ( HasFileNotUpload() )
                {
                    m_strErrorMsg = "部分图片上传或删除失败，请重试。";
                    return false;
                }
                return true;
            }
            catch ( Exception ex )
            {
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log( "文件上传出现异常", ex );
                return false;
            }
        }


        /// <summary>
        /// 下载当前材料的影像文件列表
        /// </summary>
        /// <returns></returns>
        private bool DownLoadImages( string strDJBH, string strCLID, string strSJMC )
        {
            try
            {

                // The download folder is keyed by "SJMC_CLID". If it already exists, the material
                // counts as downloaded and no server call is made, so each material is fetched at
                // most once while the folder remains.
                string strFileDir = m_curPFM.GetDownLoadFileDir( strSJMC + "_" + strCLID );
                if ( Directory.Exists( strFileDir ) )
                {
                    return true;
                }
                // The DJBH sent is m_curPFM.DJBH, which OpenAndShowCLID sets to the manager of the
                // row's DJBH before calling this method.
                List<ImageInfo> lstImageInfo = m_cls.YW.GetGDFileImages( strFileDir, m_curPFM.DJBH, strCLID );
                // A null result is the failure case and copies the YW error text. An empty list
                // still succeeds but adds nothing. A non-empty list is appended to, or becomes,
                // DicImageList[strCLID].
                if ( lstImageInfo != null )
                {
                    if ( lstImageInfo.Count > 0 )
                    {
                        if ( m_curPFM.DicImageList.ContainsKey( strCLID ) )
                        {
                            m_curPFM.DicImageList[strCLID].AddRange( lstImageInfo );
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lstImageInfo;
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
            catch ( Exception ex )
            {
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + ex.Message;
                return false;
            }
        }

        /// <summary>
        /// 本地
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            try
            {
                // Needs a selected row and a current manager. CLID and DJBH come from the row, and
                // a blank CLID is rejected before the dialog opens.
                if ( dgSJCL.SelectedItem == null )
                {
                    m_strErrorMsg = "请在材料列表选择目标材料。";
                    return false;
                }
                if ( m_curPFM == null )
                {
                    m_strErrorMsg = "未能获取当前的目录管理类。";
                    return false;
                }
                DataRowView current = dgSJCL.SelectedItem as DataRowView;

                string strCLID = current["clid"].ToString();
                string strDJBH = current["djbh"].ToString();
                if ( string.IsNullOrEmpty( strCLID ) )
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                CommonSetting ss = MySetting.Get<CommonSetting>( new CommonSetting(), "" );

                #region 选择图片
                Forms.OpenFileDialog openFileDialog = new Forms.OpenFileDialog();
                // The dialog starts in the folder saved from the previous import, or in My
                // Pictures the first time.
                openFileDialog.InitialDirectory = string.IsNullOrEmpty( ss.LastUploadFilePath ) ? Environment.GetFolderPath( Environment.SpecialFolder.MyPictures ) : ss.LastUploadFilePath;
                openFileDialog.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                openFileDialog.Multiselect = true;
                openFileDialog.FilterIndex = 1;

                // Cancelling the dialog returns true with nothing changed.
                if ( openFileDialog.ShowDialog() == Forms.DialogResult.OK )
                {
                    string[] strFileNames = openFileDialog.FileNames;
                    string strSourcePath = string.Empty;
                    string strDestPath = string.Empty;
                    List<ImageInfo> lstImage = m_curPFM.GetImageList( strCLID );
                    for ( int i = 0; i < strFileNames.Length; i++ )
                    {
                        // The next XH is read again for each file, after the previous file's entry
                        // has been added. The copy is named by that number with the source
                        // extension, such as 6.png.
                        int iMaxXH = m_curPFM.GetMaxXH( strCLID );
                        strSourcePath = strFileNames[i];
                        // The folder name uses m_strCurSelSJMC from the last SetIndexValue
                        // together with the row's CLID.
                        strDestPath = System.IO.Path.Combine( m_curPFM.GetLocalFileDir( m_strCurSelSJMC + "_" + strCLID ), iMaxXH.ToString() + Path.GetExtension( strSourcePath ) );
                        DalteTia.FileLib.CopyFile( strSourcePath, strDestPath, true );
                        ImageInfo curImageInfo = new ImageInfo();
                        curImageInfo.DJBH = strDJBH;
                        curImageInfo.CLID = strCLID;
                        curImageInfo.FilePath = strDestPath;
                        curImageInfo.XH = iMaxXH;
                        curImageInfo.NeedUpLoad = true;
                        lstImage.Add( curImageInfo );
                    }
                    // With several files selected, FileName is the first one, so its folder is
                    // saved for next time.
                    ss.LastUploadFilePath = Path.GetDirectoryName( openFileDialog.FileName );
                    MySetting.Save<CommonSetting>( ss, "" );
                }
                #endregion
                return true;
            }
            catch ( Exception ex )
            {
                m_strErrorMsg = "选择本地文件出现异常->" + ex.Message;
                MyLog.Log( "选择本地文件出现异常", ex );
                return false;
            }
        }
        /// <summary>
        /// A thumbnail click clears the ActiveX pages and the export folder's images, switches to
        /// the preview tab and opens the clicked file under the current material.
        /// </summary>
        private void m_imgList_CellClick()
        {
            _axWebOffice.ClearPages();
            var directory = _axWebOffice.EXPORTDIRECTORY + @"\PowerScan";
            if ( Directory.Exists( directory ) )
            {
                var dir = new DirectoryInfo( directory );
                var files = dir.GetFiles();
                foreach ( var file in files )
                {
                    if ( file.Name.EndsWith( ".jpg" ) || file.Name.EndsWith( ".png" ) )
                    {
                        file.Delete();
                    }
                }
            }

            Cursor = Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;
            int iSelCellIndex = m_imgList.SelectedIndex;
            string strFileName = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strFileName, m_strCurSelCLID);
            Cursor = Cursors.Arrow;
        }
        /// <summary>
        /// 初始化数据
        /// </summary>
        /// <returns></returns>
        private bool LoadData()
        {
            // Rebinds the grid through RefrashData; any exception is shown and logged, and the
            // method returns false.
            try
            {
                RefrashData();
                // SelectedValuePath makes the grid's SelectedValue the row's CLID.
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch ( Exception ex )
            {
                MessageHelper.instanse.Show( "异常", "加载数据出现异常：" + ex.Message, NotificationImage.Error );
                MyLog.Log( "加载扫描材料列表出现异常", ex );
                return false;
            }
        }
        /// <summary>
        /// 获取扫描材料列表数据
        /// </summary>
        /// <returns></returns>
        private bool RefrashData()
        {
            // The grid is bound to the DataView itself, and m_dtData is its underlying table.
            System.Data.DataView dataView = m_cls.YW.GetDACL();
            m_dtData = dataView.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dataView;
            return true;
        }

        #region 全部上传
        /// <summary>
        /// On success OpenPic refreshes the thumbnails and the pending counts before the completion
        /// message is shown.
        /// </summary>
        private void btnUploadALL_Click_1( object sender, RoutedEventArgs e )
        {
            Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if ( !UploadAllImages() )
            {
                MessageHelper.instanse.Error( "上传", m_strErrorMsg );
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info( "扫描", "全部上传完成" );
            }
            Cursor = Cursors.Arrow;
        }
        #endregion

        #region 打开本地
        /// <summary>
        /// A successful import is followed by OpenPic, which shows the new entries and their
        /// pending count.
        /// </summary>
        private void btnOpenLocal_Click_1( object sender, RoutedEventArgs e )
        {
            Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if ( !OpenLocalFile() )
            {
                MessageHelper.instanse.Error( "打开本地", m_strErrorMsg );
            }
            else
            {
                OpenPic();
            }
            Cursor = Cursors.Arrow;
        }
        #endregion
        /// <summary>
        /// 销毁
        /// </summary>
        /// <returns></returns>
        internal bool Dispose()
        {
            try
            {
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach( o => o.DelCurYWScanDir() );
                return true;
            }
            catch ( Exception ex )
            {
                MyLog.Log( ex );
                return false;
            }
        }
        #region 刷新按钮
        private void btnLoad_Click( object sender, RoutedEventArgs e )
        {
            // Reloads the grid; a failure shows m_strErrorMsg.
            this.Cursor = Cursors.Wait;
            if ( !LoadData() )
            {
                MessageHelper.instanse.Error( "刷新", m_strErrorMsg );
            }
            this.Cursor = Cursors.Arrow;
        }
        #endregion

        #region 不知干嘛
        /// <summary>
        /// 设置预览
        /// </summary>
        private void ResizeVideo()
        {
            // Called from the background loop each second. It returns when no device is present.
            // Any exception, such as a ResultionIndex beyond VideoCapabilities or a CameraIndex
            // beyond CameraRotate, resets ResultionIndex to 0, so the next pass reads the first
            // capability.
            try
            {
                if ( camera.GetVideoDevice() == null )
                {
                    return;
                }
                var capabilities = camera.GetVideoDevice().VideoCapabilities[camera.ResultionIndex];
                if ( camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.顺时针90度 || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.逆时针90度 )
                {
                    int hei = 0;
                    int wid = 0;
                    double rat = 1;
                    rat = ( double )hei / capabilities.FrameSize.Height;
                    wid = ( int )( capabilities.FrameSize.Width * rat );
                    rat = ( double )wid / capabilities.FrameSize.Width;
                    hei = ( int )( capabilities.FrameSize.Height * rat );
                }
                else
                {
                    int wid = 0;
                    int hei = 0;
                    double rat = 1;
                    rat = ( double )wid / capabilities.FrameSize.Width;
                    hei = ( int )( capabilities.FrameSize.Height * rat );
                    rat = ( double )hei / capabilities.FrameSize.Height;
                    wid = ( int )( capabilities.FrameSize.Width * rat );
                }

            }
            catch ( Exception )
            {
                camera.ResultionIndex = 0;
            }
        }
        #endregion

        #region 不知干嘛
        /// <summary>
        /// Imports scanned images for the current material and runs when SetIndexValue receives
        /// "SCJH". Each jpg or png in the export folder is copied into the material's local folder
        /// under a new XH number with a .jpg extension. An ImageInfo marked for upload is appended
        /// to ImageList for each file.
        /// </summary>
        private void axSmartScanActiveX1_OnSubmit()
        {
            try
            {
                string folder = m_curPFM.GetLocalFileDir( m_strCurSelSJMC + "_" + m_strCurSelCLID );
                DirectoryInfo temp = new DirectoryInfo( folder );
                if ( !temp.Exists )
                {
                    temp.Create();
                }
                var max = m_curPFM.GetMaxXH( m_strCurSelCLID );
                // The material's local folder is deleted here only when it holds no files, after
                // the next sequence number has been read; the number is taken before the delete so
                // new files continue the existing numbering.
                if ( temp.GetFileSystemInfos().Length == 0 )
                    temp.Delete( true );
                var directory = _axWebOffice.EXPORTDIRECTORY + @"\PowerScan";
                if ( !Directory.Exists( directory ) )
                    return;
                var dir = new DirectoryInfo( directory );
                var files = dir.GetFiles();

                foreach ( var file in files )
                {
                    if ( file.Name.EndsWith( ".jpg" ) || file.Name.EndsWith( ".png" ) )
                    {
                        // Numbers run on from GetMaxXH: with max 4 and two scans, the files become
                        // 4.jpg and 5.jpg.
                        var filepath = m_curPFM.GetFilePath( folder, max + ".jpg" );
                        var source = file.FullName;
                        if ( File.Exists( source ) )
                        {
                            DalteTia.FileLib.CopyFile( source, filepath, true );
                        }
                        ImageInfo info = new ImageInfo();

                        info.CLID = m_strCurSelCLID;
                        info.FilePath = filepath;
                        info.XH = max;
                        info.NeedUpLoad = true;
                        ImageList.Add( info );
                        max++;
                    }
                }
                // The ActiveX pages and the export folder's images are cleared after the import so
                // the same scans are not imported twice.
                _axWebOffice.ClearPages();
                var directory2 = _axWebOffice.EXPORTDIRECTORY + @"\PowerScan";
                if ( Directory.Exists( directory2 ) )
                {
                    var dir2 = new DirectoryInfo( directory2 );
                    var files2 = dir2.GetFiles();
                    foreach ( var file in files2 )
                    {
                        if ( file.Name.EndsWith( ".jpg" ) || file.Name.EndsWith( ".png" ) )
                        {
                            file.Delete();
                        }
                    }
                }
            }
            catch ( Exception ex )
            {
                MessageHelper.instanse.Show( "异常", "拍照出现异常：" + ex.Message, NotificationImage.Error );
            }
        }

        #endregion

        #region 调用第三方拍摄
        /// <summary>
        /// With no thumbnail selected, the click runs OpenAndShowCLID with "SCJH", which imports
        /// new scans. With a thumbnail selected, the export folder's images overwrite that file and
        /// it is relocated, marked for upload and reopened as in ImageEndEdit.
        /// </summary>
        private void Btn_Interaction_Click( object sender, EventArgs e )
        {
            try
            {
                this.Cursor = Cursors.Wait;
                string strFileName = m_imgList.SelectedFileName;
                if ( string.IsNullOrEmpty( strFileName ) )
                {
                    OpenAndShowCLID( "SCJH" );
                }
                else
                {
                    ImageInfo curImageInfo = m_curPFM.GetImageInfoByPath( m_strCurSelCLID, strFileName );//设置了文件扫描对象的.SelectedFileName之后，可以通过此方法查找到对应的ImageInfo
                    var directory = _axWebOffice.EXPORTDIRECTORY + @"\PowerScan";
                    if ( !Directory.Exists( directory ) )
                        return;
                    var dir = new DirectoryInfo( directory );
                    var files = dir.GetFiles();
                    string source = "";
                    // Each image copies over the same target in turn, so the last file listed by
                    // GetFiles is the one kept.
                    foreach ( var file in files )
                    {
                        if ( file.Name.EndsWith( ".jpg" ) || file.Name.EndsWith( ".png" ) )
                        {
                            source = file.FullName;
                            if ( File.Exists( source ) )
                            {
                                DalteTia.FileLib.CopyFile( source, strFileName, true );
                            }

                        }
                    }
                    _axWebOffice.ClearPages();
                    // A file that IsNew rejects is copied to its GetLocalFilePath folder under the
                    // same name, repointed, and the original is deleted, matching ImageEndEdit.
                    if ( !m_curPFM.IsNew( strFileName ) )
                    {
                        if ( !m_curPFM.IsNew( strFileName ) )
                        {
                            //先拷贝到正常路径，然后删除
                            string dstPath = System.IO.Path.Combine( Path.GetDirectoryName( m_curPFM.GetLocalFilePath( Path.GetFileName( strFileName ) ) ), Path.GetFileName( strFileName ) );
                            DalteTia.FileLib.CopyFile( strFileName, dstPath, true );
                            curImageInfo.FilePath = dstPath;
                            DalteTia.FileLib.DeleteFile( strFileName );
                        }
                    }
                    curImageInfo.NeedUpLoad = true;
                    m_imgList.SelectedFileName = curImageInfo.FilePath;
                    OpenPic();
                }
                this.Cursor = Cursors.Arrow;
            }
            catch ( Exception ex )
            {
                MessageHelper.instanse.Show( "异常", "拍照出现异常：" + ex.Message, NotificationImage.Error );
            }
        }

        #endregion

        #region 窗体加载
        /// <summary>
        /// Last CLID and DJBH loaded by OpenAndShowCLID, used to detect a repeated selection.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        /// <summary>
        /// Loads the selected row's material. It finds or creates the manager for the row's DJBH,
        /// downloads the material's images and passes the row values to SetIndexValue.
        /// </summary>
        private void OpenAndShowCLID( string CZLX = "" )
        {
            string strDJBH;
            #region 检查td
            // A negative SelectedIndex means no row is selected, and nothing changes.
            if ( dgSJCL.SelectedIndex < 0 )
            {
                //越界，没有行被选中
                return;
            }
            #endregion

            DataRowView current = dgSJCL.SelectedItem as DataRowView;
            string strCLID = current["CLID"].ToString();
            strDJBH = current["DJBH"].ToString();
            // Column names are read as CLID, DJBH, SJMC and YS; a table without them throws here.
            string strSJMC = current["SJMC"].ToString();
            #region 切换，加载对应的扫描文件列表
            //当前下标不同，点击导航才有效
            if ( m_strPreCLID.Equals( strCLID ) && m_strPreDJBH.Equals( strDJBH ) && CZLX.Equals( "XZCL" ) )
            {
                // Only "XZCL" skips a repeat of the same CLID and DJBH; "SCJH" and other values
                // always reload.
                return;
            }

            // A database null in YS gives an empty string through DBNull.ToString, which leaves
            // m_iCurSelCLYS unchanged.
            string strYS = current["YS"] == null ? "" : current["YS"].ToString();

            // The file manager is chosen by the row's DJBH; if no manager in m_lsPFM has that
            // DJBH, one is created for it.
            m_curPFM = m_lsPFM.Find( o => o.DJBH == strDJBH );
            if ( m_curPFM == null )
            {
                m_curPFM = new LocalPathFileManageWPF( strDJBH );
                m_lsPFM.Add( m_curPFM );
                SetArgs( new object[] { m_dtData, m_curPFM } );
            }
            // A failed download is reported, but the material still becomes current with whatever
            // images its list already holds.
            bool isOk = DownLoadImages( strDJBH, strCLID, strSJMC );
            if ( !isOk )
            {
                MessageHelper.instanse.Error( "扫描", m_strErrorMsg );
            }
            m_curPFM.CLID = strCLID;
            m_strPreCLID = strCLID;
            m_strPreDJBH = strDJBH;
            #endregion

            string czlx = CZLX;
            // SetIndexValue reads this array by position: grid index, CLID, YS, SJMC, then CZLX.
            SetIndexValue( new object[] { dgSJCL.SelectedIndex, strCLID, strYS, strSJMC, czlx } );

        }
        #endregion

        #region 设置当前行的参数值
        /// <summary>
        /// 设置当前行的参数值
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue( object[] oValue )
        {
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32( oValue[0] );
            m_strCurSelCLID = oValue[1].ToString();//CLID
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strCLYS = oValue[2].ToString();
            if ( !string.IsNullOrEmpty( strCLYS ) )
                m_iCurSelCLYS = Convert.ToInt32( oValue[2] );
            ImageList = m_curPFM.GetImageList( m_strCurSelCLID );
            m_imgList.SelectedFileName = "";
            string CZLX = oValue[4] == null ? "" : oValue[4].ToString();
            if ( CZLX.Equals( "SCJH" ) )
            {
                axSmartScanActiveX1_OnSubmit();
            }
            OpenPic();

        }

        #endregion

        /// <summary>
        /// Set at the end of the first Loaded to block repeated setup.
        /// </summary>
        private bool isLoad = false;
    }
}
