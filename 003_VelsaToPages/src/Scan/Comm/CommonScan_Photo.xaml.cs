/*
 * Runs a WPF photo-capture page where each material row gets its photo from a camera, a local file
 * or the image editor, and pending changes are later synced with a server through m_cls.YW.
 * Selecting a row in dgSJCL finds or creates a LocalPathFileManageWPF for its document number. It
 * downloads that material's images unless a local download folder already exists, and loads them
 * into ImageList and the thumbnail list. Capture, local-file import, edit and delete do not call
 * the server; they set NeedUpLoad and DeleteFlag on ImageInfo entries. The upload methods act on
 * those flags, running deletions before uploads. Failing methods return false and leave their text
 * in m_strErrorMsg for the click handlers to show.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using AForge.Video.DirectShow;
using VelsaTo.Camera;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using PhotoSprite;
using SouthCameraScan;
using DalteTia;
using System.Windows;
using System.Windows.Controls;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan_Photo.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan_Photo
    {
        /// <summary>
        /// Wires a thumbnail click to m_imgList_CellClick, which switches to the view tab and opens
        /// that file in the editor.
        /// </summary>
        public CommScan_Photo()
        {
            InitializeComponent();
            m_imgList.ItemClick += m_imgList_CellClick;
        }
        /// <summary>
        /// Write-only and required before Loaded. UserControl_Loaded assigns callbacks on m_cls,
        /// and LoadData reads m_cls.YW, so leaving it unset makes both fail.
        /// </summary>
        public ScanWork_Photo Node { set { m_cls = value; } } //业务类

        /// <summary>
        /// Set by the bool-returning methods when they fail. Each click handler clears it before
        /// the call and shows it only when the call returns false.
        /// </summary>
        private string m_strErrorMsg = string.Empty; //最后的错误消息
        public int KeyID;

        /// <summary>
        /// 扫描材料档案管理
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>(); //档案管理类
        /// <summary>
        /// The manager last passed through SetArgs. Photo capture and local-file import build file
        /// paths from it, while lookups and uploads use m_curPFM. After OpenAndShowCLID, both
        /// fields refer to the same object.
        /// </summary>
        private LocalPathFileManageWPF m_LocalPathFileManage;   //档案管理类
        /// <summary>
        /// Stays null until the first material row is opened. OpenPic, DelImages, ImageEndEdit and
        /// the upload and download methods dereference it.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null; //当前档案管理类

        /// <summary>
        /// 外部参数
        /// </summary>
        public string DJBH = ""; //档案编号
        /// <summary>
        /// LX column of the selected row, used as the prefix of new file names. For example, LX
        /// "A", material id "7" and sequence 1 give the base name "A71"… more exactly "A7_1".
        /// </summary>
        private string m_strLX = ""; //区分扫描
        /// <summary>
        /// SetNavigatorState replaces its content with the distinct DJBH values of the loaded
        /// table. When the table is null or empty, the list keeps whatever the caller put in it,
        /// and InitBusiness builds one manager per entry.
        /// </summary>
        public List<String> DJBHList = new List<string>();//多档案号

        /// <summary>
        /// Replaced on every RefrashData and again by each SetArgs call.
        /// </summary>
        private DataTable m_dtData;
        /// <summary>
        /// Independent copy of the table taken at each load by DataTable.Copy, so later edits to
        /// m_dtData do not reach it.
        /// </summary>
        private DataTable m_dtBackUp;

        private ScanWork_Photo m_cls = null; //业务类

        /// <summary>
        /// 选择的数据书签
        /// </summary>
        private int m_iCurSelIndex = -1;
        /// <summary>
        /// SetIndexValue moves the previous current index here before storing the new one.
        /// </summary>
        private int m_iLastSelIndex = -1;
        /// <summary>
        /// Material id of the opened row. It is the key for image lookups, file directories, new
        /// file names and the editor's OpenPic calls.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        private int m_iCurSelCLYS = 0;

        /// <summary>
        /// 当前材料中的文件列表
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        #region 控件

        /// <summary>
        /// Image editor hosted in ImgSpriteHost. Its save and delete callbacks are routed to
        /// ImageEndEdit and DelImages in UserControl_Loaded.
        /// </summary>
        public ImgSprite m_aximage=new ImgSprite();
        /// <summary>
        /// The section name "CameraConfig_CommPhoto1" is also used by InitCamera,
        /// cbxCamera_SelectionChanged and btnSetting_Click, so all of them read and write the same
        /// camera settings.
        /// </summary>
        private ScanCamera_Comm camera = new ScanCamera_Comm("CameraConfig_CommPhoto1"); //摄像头
        /// <summary>
        /// Loaded can be raised again when the control re-enters the visual tree; this flag keeps
        /// hosting, callback binding and data loading to a single run.
        /// </summary>
        private bool isLoad = false;
        #endregion

        /// <summary>
        /// Order matters here. The editor and m_cls callbacks are bound first, then InitCamera
        /// fills cbxCamera, whose selection change opens the device and lists resolutions.
        /// InitBusiness then loads the material table. The flag is set only at the end.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            //加载一次
            if(isLoad) return;


            //摄像头初始化
            CameraHost.Child = camera.GetCameraControl();
            //图像精灵
            ImgSpriteHost.Child = m_aximage;
            // Starts the editor on a blank image before any material is chosen.
            m_aximage.New();
            m_aximage.AfterImageSaved = ImageEndEdit;
            m_aximage.ImageDelete=DelImages;

            //绑定关键方法
            m_cls.CheckUpload = HasFileNotUpload;
            // Hands teardown to the business object. It closes the camera, clears the editor and
            // deletes each manager's scan folder.
            m_cls.Dispose = Dispose;

            InitCamera();
            InitBusiness();

            isLoad = true;
        }

        /// <summary>
        /// 图片编辑保存后
        /// </summary>
        /// <param name="strFileName"></param>
        /// <param name="preCLID"></param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            // A non-empty preCLID selects the material the edited image belongs to; otherwise the
            // current material is used. When m_curPFM does not treat the file as new, the edited
            // file is copied into the folder m_curPFM gives for that file name. The entry is then
            // repointed to the copy and the edited file is deleted.
            ImageInfo imageInfo = m_LocalPathFileManage.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_curPFM.IsNew(strFileName))
            {
                string strNewFile = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, strNewFile, true);
                imageInfo.FilePath = strNewFile;
                FileLib.DeleteFile(strFileName);
            }
            // Flags the entry so the next upload sends the edited version; AddNavigate then counts
            // it as pending.
            imageInfo.NeedUpLoad = true;
            // Reselecting the file makes OpenPic reopen it in the editor when the view tab is
            // active.
            m_imgList.SelectedFileName = imageInfo.FilePath;
            OpenPic();
            return true;
        }



        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        /// <summary>
        /// Stays true until the first cbxResolution change. While it is true, a camera change
        /// applies the saved resolution index, and a resolution change only records the index
        /// without reopening the camera.
        /// </summary>
        private bool isFirstResolutionSelected = true;//用以区分是第一次选择摄像头分辨率或是第一次改变选择摄像头分辨率
        /// <summary>
        /// 初始化摄像头
        /// </summary>
        private void InitCamera()
        {
            // Only the first saved camera name is matched against the device names. Without a
            // match, index 0 is selected, which is either the first device or the "not found"
            // placeholder. Setting the selection raises cbxCamera_SelectionChanged, which does
            // nothing when there are no devices.
            camera.Init();

            string CameraName = "";
            //读取配置文件
            CameraConfig_Comm camConfig = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommPhoto1", @"Camera");
            if (camera.GetVideoDevices().Count != 0)
            {
                foreach (FilterInfo device in camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(device.Name);
                    if (device.Name == camConfig.Name[0])
                    {
                        CameraName = camConfig.Name[0];
                    }
                }
            }
            else
            {
                cbxCamera.Items.Add("未找到设备！");
            }

            if (!string.IsNullOrEmpty(CameraName))
            {
                cbxCamera.SelectedItem = CameraName;
            }
            else
            {
                cbxCamera.SelectedIndex = 0;
            }

        }

        #region 基础设置
        /// <summary>
        /// 1.加载核心数据集
        /// 2.绑定执行方法
        /// </summary>
        /// <returns></returns>
        private void InitBusiness()
        {
            //0.加载材料数据
            LoadData();

            //1.获取材料列表
            SetNavigatorState();

            // Runs after LoadData and SetNavigatorState have refilled DJBHList from the table.
            // SetArgs is called for each new manager in turn, so m_LocalPathFileManage ends up as
            // the last one in the list.
            if (DJBHList.Count>0)
            {
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (var pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }

        /// <summary>
        /// 设置扫描状态
        /// </summary>
        private void SetNavigatorState()
        {
            // Deduplicates with List.Contains and keeps first-seen order. For example, rows with
            // DJBH "A", "B", "A" give DJBHList ["A", "B"].
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            var strDJBH = string.Empty;
            var lstrDJBH = new List<string>();
            foreach (DataRow dataRow in m_dtData.Rows)
            {
                strDJBH = dataRow["DJBH"].ToString();
                if (!lstrDJBH.Contains(strDJBH))
                {
                    lstrDJBH.Add(strDJBH);
                }
            }
            DJBHList.Clear();
            DJBHList.AddRange(lstrDJBH);

            if (lstrDJBH.Count<2) return;
            lstrDJBH.Insert(0,"全部");
        }

        /// <summary>
        /// Expects a DataTable at index 0 and a LocalPathFileManageWPF at index 1; other types
        /// throw InvalidCastException. SetIndexValue reads m_LocalPathFileManage, so SetArgs must
        /// run first.
        /// </summary>
        public void SetArgs(object[] oValue)
        {
            m_dtData = (DataTable)oValue[0];
            m_LocalPathFileManage = (LocalPathFileManageWPF)oValue[1];
            m_LocalPathFileManage.FileType = "jpg";

            m_aximage.DJBH = m_LocalPathFileManage.DJBH;
            m_aximage.Type = "SCAN";
        }
        #endregion

        #region 图片处理

        /// <summary>
        /// 删除图片
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // Asks for confirmation with Cancel as the default button and returns false unless OK
            // is pressed. Nothing is removed from disk or the server here; the selected entries
            // are only flagged, and the upload methods carry out the deletion.
            if (System.Windows.Forms.DialogResult.OK != System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2)) return false;

            try
            {
                // An empty thumbnail list and an empty selection are both reported to the user and
                // return false.
                int count = m_imgList.CellsCount;
                if (count == 0)
                {
                    MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                    return false;
                }
                string strSelFile = string.Empty;
                ImageInfo imageInfo = null;

                string[] selFileNames = m_imgList.SelectedFileNames;
                if (selFileNames == null || selFileNames.Length==0)
                {
                    MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                    return false;
                }               
                //删除文件处理
                foreach (var filename in selFileNames)
                {
                    // Entries are looked up in m_curPFM under the current material id, so only
                    // that material's images can be flagged.
                    imageInfo = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, filename);
                    imageInfo.DeleteFlag = true;
                    imageInfo.NeedUpLoad = true;
                }

                // Clearing the selection makes OpenPic show a blank editor instead of a file just
                // flagged for deletion.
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
        #endregion

        #region 材料列表事件
        //点击材料列表
        private void OpenAndShowCLID()
        {
            // Does nothing unless a row is selected and has a current cell. The material id is
            // read from the XM2 column, and the document number and LX from their own columns.
            if (this.dgSJCL.SelectedIndex < 0 || this.dgSJCL.CurrentCell == null)
            {
                return;
            }

            DataRowView drv = (DataRowView)this.dgSJCL.SelectedItem;

            string strCLID = drv["XM2"].ToString();
            var strDJBH = drv["DJBH"].ToString();
            // Re-selecting the same material id under the same document number does nothing.
            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
            {
                return;
            }
            string strLX = drv["LX"].ToString();


            // A document number missing from m_lsPFM gets a new manager that is registered in the
            // list. Registration puts its images under HasFileNotUpload, UploadAllImages and
            // Dispose.
            m_curPFM=m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM==null)
            {
                m_curPFM=new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
            }
            // Makes the found manager the target of path building too, so m_LocalPathFileManage
            // and m_curPFM agree.
            SetArgs(new object[] {m_dtData,m_curPFM});


            //判断是否已经下载
            bool bDownladSuccess = DownLoadImages(strDJBH,strCLID, strLX);
            // A download failure is only shown; the material still opens with whatever images are
            // already held locally.
            if (!bDownladSuccess)
            {
                MessageHelper.instanse.Error("扫描", m_strErrorMsg);
            }
            this.m_curPFM.CLID = strCLID;
            // Passes row index, material id and LX; SetIndexValue loads the image list and
            // refreshes the display.
            SetIndexValue(new object[] { this.dgSJCL.SelectedIndex, strCLID ,strLX});

            //记录前一次
            m_strPreCLID = strCLID;
            // Recorded only after the row has been fully opened, so the early return above
            // compares against the last row that completed this path.
            m_strPreDJBH = strDJBH;
            // Re-enables the toolbar, which RefrashData or LoadData may have disabled.
            ScanEnable(true);
        }

        /// <summary>
        /// Shows a wait cursor while the row opens, since opening may include a server download.
        /// </summary>
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            Cursor = System.Windows.Input.Cursors.Wait;
            OpenAndShowCLID();
            Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// 选择文件类型编号
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            // Expects [row index, material id, LX]. Convert.ToInt32 and ToString throw on null
            // entries.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_LocalPathFileManage.CLID = m_strCurSelCLID;

            m_strLX = oValue[2].ToString();

            // ImageList now holds this material's entries from m_LocalPathFileManage;
            // btnTakePhoto_Click adds new captures to it.
            ImageList = m_LocalPathFileManage.GetImageList(m_strCurSelCLID);

            m_imgList.SelectedFileName = "";
            OpenPic();
        }



        /// <summary>
        /// 显示图片
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                // Refreshes the thumbnails from ImageList. Only when the view tab (index 1) is
                // active does it open the selected file or start a blank image; on the camera tab
                // the editor is left untouched. Exceptions are shown and return false.
                string strImageDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strImageDir);

                if (tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {
                        if (m_imgList.CellsCount > 0 && !String.IsNullOrEmpty(m_imgList.SelectedFileName))
                        {
                            m_aximage.OpenPic(m_imgList.SelectedFileName,m_strCurSelCLID);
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
        /// 图片导航
        /// </summary>
        /// <param name="dirs"></param>
        public void AddNavigate(string strFileDir)
        {
            // All ImageList entries go to the thumbnail list, including those flagged for
            // deletion. Only entries with NeedUpLoad are counted, split by DeleteFlag. For
            // example, one entry flagged for upload and delete, one for upload only and one
            // unflagged give "1张待传,1张待删". When ImageList is empty, the label is left as it was.
            m_imgList.AddFiles(ImageList);

            if (ImageList.Count > 0)
            {//部门有未上传的文件
                var up = 0;
                var del = 0;
                foreach (var imageInfo in ImageList)
                {
                    if (imageInfo.NeedUpLoad)  //标记当前可视化节点存在待上传的文件
                    {
                        if(imageInfo.DeleteFlag)
                        {
                            del++;
                        }
                        else
                        {
                            up++;
                        }                        
                    }
                }
                if (up > 0 || del > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删",up,del);
                else
                    lblDiscription.Text = "";
            }

        }
        #endregion

        #region 事件和方法

        /// <summary>
        /// Exposed to m_cls as CheckUpload. It scans every material list of every manager in
        /// m_lsPFM and returns true at the first entry with NeedUpLoad, so pending deletions count
        /// as well.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach (var localPathFileManageWPF in m_lsPFM)
            {
                var dicMainKeys = localPathFileManageWPF.DicImageList;
                var lsImageInfos = new List<ImageInfo>();
                foreach (var dicMainKey in dicMainKeys)
                {
                    lsImageInfos = dicMainKey.Value;
                    foreach (var imageInfo in lsImageInfos)
                    {
                        if (imageInfo.NeedUpLoad)
                        {//当前节点有待上传的文件
                            return true;
                        }
                    }
                }
            }
           
            return false;
        }


        /// <summary>
        /// 将当前类的文件全部上传
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            // Checks server access first, then handles each manager and each material. Failures
            // are gathered rather than stopping the loop, and the method returns true only when
            // nothing failed. Two failures, for example, give a text that begins with a line break
            // and then has one line per file.
            try
            {
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strErrorMsg = string.Empty;
                foreach (var localPathFileManageWPF in m_lsPFM)
                {
                    var dicMainKeys = localPathFileManageWPF.DicImageList;
                    var lsImageInfos = new List<ImageInfo>();
                    foreach (var dicMainKey in dicMainKeys)
                    {
                        lsImageInfos = dicMainKey.Value;

                        //删除文件处理[必须以全局主键删除，不能依赖可视化节点文件名称。]
                        for (int i = lsImageInfos.Count - 1; i >= 0; i--)
                        {
                            // Deletions run before uploads, so an entry marked both for deletion
                            // and for upload is removed from the server and the list, and is never
                            // re-sent. Entries whose delete call fails keep both flags and are
                            // skipped by the upload loop below.
                            if (lsImageInfos[i].NeedUpLoad && lsImageInfos[i].DeleteFlag)
                            {//待删除文件
                                // Deletes go by the server-side image id when there is one, and
                                // by the local file name otherwise.
                                if (string.IsNullOrEmpty(lsImageInfos[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(localPathFileManageWPF.DJBH, lsImageInfos[i].CLID, Path.GetFileName(lsImageInfos[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lsImageInfos[i].IMGID))
                                {
                                    // The loop runs backwards so that RemoveAt does not shift the
                                    // next entry to be checked.
                                    lsImageInfos.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsImageInfos[i].FilePath) + @"]删除出错。";
                                }
                            }
                        }
                        for (int i = lsImageInfos.Count - 1; i >= 0; i--)
                        {
                            if (lsImageInfos[i].NeedUpLoad && !lsImageInfos[i].DeleteFlag)
                            {//待上传文件
                                // Successful saves clear NeedUpLoad and are handed to the
                                // manager's download set. Failed ones keep the flag, so
                                // HasFileNotUpload still reports them and the next upload retries
                                // them.
                                if (m_cls.YW.SaveFileImageWithFile(lsImageInfos[i]))
                                {
                                    lsImageInfos[i].NeedUpLoad = false;
                                    localPathFileManageWPF.MoveImageInfo2Download(lsImageInfos[i]);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(lsImageInfos[i].FilePath) + @"]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Clears the thumbnail selection; the click handler calls OpenPic only on success.
                m_imgList.SelectedFileName = "";
                m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                // The exception text replaces any failures gathered so far.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 上传当前材料的文件
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // The id comes from the CLID column through SelectedValuePath, set in LoadData, while
            // OpenAndShowCLID keys by the XM2 column. The lookup below uses this value, and when
            // m_curPFM has no list under it, nothing is sent and the method returns true.
            if ((this.dgSJCL.SelectedValue) == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }

            string strCLID = this.dgSJCL.SelectedValue.ToString();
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

                string strErrorMsg = string.Empty;

                //获取当前材料的图像信息
                Dictionary<string, List<ImageInfo>> dictionary = m_curPFM.DicImageList;
                var strDJBH = m_curPFM.DJBH;
                if (dictionary.ContainsKey(strCLID))
                {
                    List<ImageInfo> ilist = dictionary[strCLID];
                    string localFileName = string.Empty;

                    //删除文件处理[必须以全局主键删除，不能依赖可视化节点文件名称。]
                    for (int i = ilist.Count - 1; i >= 0; i--)
                    {
                        if (ilist[i].NeedUpLoad && ilist[i].DeleteFlag)
                        {//待删除文件
                            // Taken before the branch so both failure messages can name the file.
                            localFileName = Path.GetFileName(ilist[i].FilePath);

                            //修改文件数据状态                                   
                            if (string.IsNullOrEmpty(ilist[i].IMGID))
                            {
                                // Without a server image id, the delete goes by document number,
                                // material id and local file name.
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, ilist[i].CLID, localFileName))
                                {
                                    ilist.RemoveAt(i);
                                }
                                else
                                {
                                    // Failures are collected rather than aborting, so one bad file
                                    // does not stop the rest. The method then returns false, and
                                    // the collected text is left in m_strErrorMsg.
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + localFileName + @"]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(ilist[i].IMGID))
                                {
                                    ilist.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + localFileName + @"]删除出错。";
                                }
                            }
                        }
                    }
                    for (int i = ilist.Count - 1; i >= 0; i--)
                    {
                        if (ilist[i].NeedUpLoad && !ilist[i].DeleteFlag)
                        {//待上传文件
                            //修改文件数据状态                                
                            if (m_cls.YW.SaveFileImageWithFile(ilist[i]))
                            {
                                ilist[i].NeedUpLoad = false;
                                // After a successful save, the entry leaves the pending state
                                // exactly as in UploadAllImages.
                                m_curPFM.MoveImageInfo2Download(ilist[i]);
                            }
                            else
                            {
                                strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(ilist[i].FilePath) + @"]上传出错。";
                            }
                        }
                    }
                }
                m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                // The message and the log name the material id, and the exception text replaces
                // any failures gathered earlier.
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 加载该材料的所有图片
        /// </summary>
        /// <param name="strCLID"></param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strLX = "")
        {
            // An existing download folder counts as already downloaded, so the server is not asked
            // again for this material. The document number sent is m_curPFM.DJBH, so m_curPFM must
            // already be set, as OpenAndShowCLID does.
            try
            {
                string localDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(localDir)) //本地存在
                {
                    return true;
                }

                // Fetches the material's images into localDir. A null result is a failure that
                // carries the business object's message. An empty list succeeds and leaves the
                // dictionary unchanged.
                List<ImageInfo> ilist = m_cls.YW.GetFileImages(localDir, m_curPFM.DJBH, strCLID, strLX);
                if (ilist != null)
                {
                    if (ilist.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            // Appends when the material already has entries, for example local
                            // captures made before the download; otherwise the fetched list
                            // becomes the material's list.
                            m_curPFM.DicImageList[strCLID].AddRange(ilist);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = ilist;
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
        /// 手动选择本地文件
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            // Validates the grid selection and m_curPFM, then lets the user pick a single image.
            // The copy goes under the current material's folder as a new entry flagged for upload.
            // Cancelling the dialog still returns true.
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



                DataRowView dataRow = (DataRowView)this.dgSJCL.SelectedItem;
                string strCLID = dataRow["xm2"].ToString();

                var strDJBH =dataRow["djbh"].ToString();
                if (String.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                // The last used folder is the dialog's start folder; when it is empty, the user's
                // Pictures folder is used.
                CommonSetting commonSetting = MySetting.Get(new CommonSetting(), "");

                var ofd = new System.Windows.Forms.OpenFileDialog();
                ofd.InitialDirectory = string.IsNullOrEmpty(commonSetting.LastUploadFilePath) ?
                   System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures) : commonSetting.LastUploadFilePath;
                ofd.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                ofd.CheckFileExists = true;
                ofd.CheckPathExists = true;
                ofd.Multiselect = true;
                ofd.FilterIndex = 1;
                //允许多选 
                if (ofd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    var files = ofd.FileNames;
                    var strFullFileName = string.Empty;
                    var strCurImgFile = string.Empty;
                    List<ImageInfo> ilist = m_curPFM.GetImageList(strCLID);

                    // The dialog allows several files, but more than one is rejected with the
                    // one-photo message.
                    if (files.Length>1)
                    {
                        m_strErrorMsg= "当前模式下（人像采集），该人员只能有一张照片！";
                        return false;
                    }
                    for (int i = 0; i < files.Length; i++)
                    {
                        // GetMaxXH must return 1. That value becomes both the sequence number and
                        // the suffix of the file name, so any other value rejects the file.
                        int iFileCount = m_curPFM.GetMaxXH(strCLID);

                        //校验照片数量
                        if (iFileCount != 1)
                        {
                            m_strErrorMsg = "当前模式下（人像采集），该人员只能有一张照片！";
                            return false;
                        }

                        strFullFileName = files[i];

                        //保存文件
                        string strFileDir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                        // The path is built from m_LocalPathFileManage, m_strCurSelCLID and
                        // m_strLX, set by the last SetIndexValue. After OpenAndShowCLID these
                        // match the selected row. With LX "A" and material "7", the base name is
                        // "A7_1".
                        strCurImgFile = m_LocalPathFileManage.GetFilePath(strFileDir, m_strLX + m_strCurSelCLID + "_" + iFileCount);
                        // Overwrites any file already at that path.
                        FileLib.CopyFile(strFullFileName, strCurImgFile, true);

                        ImageInfo imageInfo = new ImageInfo();
                        imageInfo.DJBH = strDJBH;
                        imageInfo.CLID = strCLID;
                        imageInfo.FilePath = strCurImgFile;
                        imageInfo.XH = iFileCount;
                        imageInfo.NeedUpLoad = true;
                        // Added to the list m_curPFM holds for the material and flagged so the
                        // next upload sends it.
                        ilist.Add(imageInfo);


                    }
                    // FileName is the first picked file; its folder is saved as the start folder
                    // for the next import.
                    commonSetting.LastUploadFilePath = Path.GetDirectoryName(ofd.FileName);
                    MySetting.Save<CommonSetting>(commonSetting, "");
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

        #region [工具栏事件]
        /// <summary>
        /// 拍摄图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            // Requires a connected camera and a GetMaxXH value of "1" for the current material.
            // The photo goes to the path built from LX, material id and that number. It is added
            // to ImageList flagged for upload, and a failed capture returns silently.
            try
            {
                //判断摄像头是否连接
                if (camera.isConnected == false)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                //获取要存储的位置
                string strFileDir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                var strImageDir = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);

                string strMax = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID).ToString();
                if (strMax != "1")
                {
                    MessageHelper.instanse.Warning("提示", "当前模式下（人像采集），该人员只能拍摄一张照片！");
                    return;
                }

                string strCurImgFile = m_LocalPathFileManage.GetFilePath(strFileDir, m_strLX + m_strCurSelCLID + "_" + strMax);
                FileLib.CreateDirectory(strCurImgFile);

                //拍照
                bool bFlag = camera.TakePhoto(strCurImgFile);
                if (bFlag == false) return;
                //记录文档文件信息
                ImageInfo imageInfo = new ImageInfo();
                imageInfo.DJBH = m_LocalPathFileManage.DJBH;
                imageInfo.CLID = m_strCurSelCLID;
                imageInfo.FilePath = strCurImgFile;
                imageInfo.XH = int.Parse(strMax);
                imageInfo.NeedUpLoad = true;

                ImageList.Add(imageInfo);

                // Refreshes the thumbnails and the pending-count label; the editor changes only
                // when the view tab is active.
                OpenPic();


            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 点击列表图形
        /// </summary>
        private void m_imgList_CellClick()
        {
            // Switches to the view tab (index 1) before opening the file, so later OpenPic calls
            // also drive the editor.
            Cursor = System.Windows.Input.Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;

            var iIndex = m_imgList.SelectedIndex;
            string filename = m_imgList.SelectedFileName;
            m_aximage.OpenPic(filename, m_strCurSelCLID);
            Cursor = System.Windows.Input.Cursors.Arrow;
        }





        #endregion

        #region 加载排列列表

        /// <summary>
        /// After loading, SelectedValuePath makes dgSJCL.SelectedValue return the CLID column,
        /// which UploadSelectedImages reads. Exceptions are shown, logged, disable the toolbar and
        /// return false.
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
            this.toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        /// Binds the grid to the view from GetSJCL and keeps its table plus a copy. An empty table
        /// disables the toolbar until a row is opened.
        /// </summary>
        private bool RefrashData()
        {
            DataView view = m_cls.YW.GetSJCL();
            m_dtData = view.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = view;

            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }
        #endregion
        #region [摄像头依赖事件]


        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // Sizes the preview for the current resolution before toggling camera power.
            ResizeVideo();
            camera.Power();
        }
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // The button is disabled during the switch and re-enabled, with the normal cursor,
                // on both the success path and the error path.
                Cursor = System.Windows.Input.Cursors.Wait;
                btnSwitch.IsEnabled = false;
                camera.Switch();
                Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }


        #endregion
        #region 工具栏处理
        /// <summary>
        /// 删除选择的图片
        /// </summary>
        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }
        /// <summary>
        /// 上传当前材料文件
        /// </summary>
        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            // The message is cleared first so text left by an earlier call is not shown. A failure
            // shows the gathered text, and success refreshes the display.
            Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();//刷新显示
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            Cursor = System.Windows.Input.Cursors.Arrow;
        }
        /// <summary>
        /// 上传全部材料新增或删除文件
        /// </summary>
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;

            // Same flow as the single-material upload, but it covers every manager and reports
            // failures as errors.
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);

            }
            else
            {
                OpenPic();//刷新显示
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            Cursor = System.Windows.Input.Cursors.Arrow;
        }


        /// <summary>
        /// 打开本地文件
        /// </summary>
        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // On success, including a cancelled dialog, OpenPic refreshes the thumbnails with any
            // newly added entry.
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                OpenPic();//刷新显示
            }
            Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {

        }
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The settings form gets the same section name as the camera and the current device
            // list.
            if (camera.GetVideoDevices().Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
            }
            else
            {
                FormConfig_Comm formConfig = new FormConfig_Comm();
                formConfig.Name = "CameraConfig_CommPhoto1";
                formConfig.videoDevices = camera.GetVideoDevices();
                formConfig.ShowDialog();
            }
        }
        #endregion
        #region 接口方法

        /// <summary>
        /// 释放资源
        /// </summary>
        /// <returns></returns>
        private bool Dispose()
        {
            // Exposed to m_cls as Dispose. Each manager's scan folder is deleted, including files
            // not yet uploaded, so callers can check HasFileNotUpload first. An exception skips
            // the remaining steps, is logged and returns false.
            try
            {
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o=>o.DelCurYWScanDir());
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }

        /// <summary>
        /// 重新加载当前扫描材料列表
        /// </summary>
        /// <returns></returns>
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            // Reloads only the grid data; m_lsPFM and the managers built at load time are kept.
            Cursor = System.Windows.Input.Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// 切换摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The combobox index maps to the device list because InitCamera added names in that
            // order. The current device is closed, replaced and its resolutions listed. Clearing
            // the resolution list raises a change with index -1, which the resolution handler
            // ignores.
            if (camera.GetVideoDevices().Count != 0)
            {
                camera.Close();
                camera.SetVideoDevice(new VideoCaptureDevice(camera.GetVideoDevices()[cbxCamera.SelectedIndex].MonikerString));
                EnumeratedSupportedFrameSizes((VideoCaptureDevice)camera.GetVideoDevice());
                camera.CameraIndex = cbxCamera.SelectedIndex;

                // Before any resolution change, the saved resolution index is applied. The
                // resolution handler treats that first change as setup and only records it.
                if (isFirstResolutionSelected)
                {
                    CameraConfig_Comm camConfig = MySetting.Get<CameraConfig_Comm>(new CameraConfig_Comm(), "CameraConfig_CommPhoto1", @"Camera");
                    cbxResolution.SelectedIndex = camConfig.ResultionIndex[0];
                }
            }
        }

        /// <summary>
        /// Adds one "W x H" entry per capability, for example "1920 x 1080", so each item index
        /// equals the capability index that ResultionIndex relies on. A device with no capabilities
        /// gets a "Not supported" placeholder. Exceptions are shown and logged.
        /// </summary>
        private void EnumeratedSupportedFrameSizes(VideoCaptureDevice videoDevice)
        {
            cbxResolution.Items.Clear();
            try
            {
                // get resolution capabilities
                VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;
                foreach (VideoCapabilities capabilty in videoCapabilities)
                {
                    cbxResolution.Items.Add(string.Format("{0} x {1}", capabilty.FrameSize.Width, capabilty.FrameSize.Height));
                }
                if (videoCapabilities.Length == 0)
                {
                    cbxResolution.Items.Add("Not supported");
                }
            }
            catch (Exception e)
            {
                MessageHelper.instanse.Error("异常", "加载摄像头分辨率异常！");
                MyLog.Log(e);
            }
        }

        /// <summary>
        /// 切换分辨率
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Acts only when capabilities exist and an item is selected. The camera is closed and
            // the index stored. After the first change, the preview is resized and the camera
            // reopened at the new resolution.
            if (camera.videoCapabilities != null && camera.videoCapabilities.Length != 0 && cbxResolution.SelectedIndex != -1)
            {
                camera.Close();
                camera.ResultionIndex = cbxResolution.SelectedIndex;
                if (isFirstResolutionSelected)
                {
                    isFirstResolutionSelected = false;
                }
                else
                {
                    ResizeVideo();
                    camera.Open();
                }
            }
        }

        /// <summary>
        /// 根据宽度/高度/视频比例调整视频画面大小
        /// </summary>
        private void ResizeVideo()
        {
            // Fits the frame into border_camera while keeping its aspect ratio. WPF units are
            // converted to pixels with DpiX/96, for example 1.5 at 144 DPI. Width is filled first,
            // and if the height overflows, height is fitted instead.
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }
                VideoCapabilities resolution = ((VideoCaptureDevice)camera.GetVideoDevice()).VideoCapabilities[camera.ResultionIndex];
                System.Drawing.Graphics graphics;
                graphics = System.Drawing.Graphics.FromHwnd(CameraHost.Handle);
                float dpiRate = graphics.DpiX / 96;

                int initWidth = (int)(border_camera.ActualWidth * dpiRate);
                int initHeight = (int)(border_camera.ActualHeight * dpiRate);

                double per;

                // A 90-degree rotation swaps the frame's sides. At 96 DPI, an 800x600 border and a
                // 1920x1080 frame give width 800 and scale 800/1080. That makes height 1422, which
                // overflows, so height becomes 600, the scale 600/1920 and the width 337.
                if (camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.左旋90度 || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.右旋90度)
                {
                    int newWidth = 0;
                    int newHeight = 0;
                    per = 1;
                    newWidth = (int)(border_camera.ActualWidth * dpiRate);
                    per = (double)newWidth / resolution.FrameSize.Height;
                    newHeight = (int)(resolution.FrameSize.Width * per);
                    if (newHeight > border_camera.ActualHeight * dpiRate)
                    {
                        newHeight = (int)(border_camera.ActualHeight * dpiRate);
                        per = (double)newHeight / resolution.FrameSize.Width;
                        newWidth = (int)(resolution.FrameSize.Height * per);
                    }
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
                    per = 1;
                    // Unrotated example at 96 DPI: an 800x600 border and a 1920x1080 frame give
                    // scale 800/1920, height 450 (which fits), and a final size of 800x450.
                    newWidth = (int)(border_camera.ActualWidth * dpiRate);
                    per = (double)newWidth / resolution.FrameSize.Width;
                    newHeight = (int)(resolution.FrameSize.Height * per);

                    if (newHeight > border_camera.ActualHeight * dpiRate)
                    {
                        newHeight = (int)(border_camera.ActualHeight * dpiRate);
                        per = (double)newHeight / resolution.FrameSize.Height;
                        newWidth = (int)(resolution.FrameSize.Width * per);
                    }
                    // The hosted control's Width and Height are in pixels, hence the DPI scaling;
                    // they are applied later through the dispatcher.
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        CameraHost.Child.Width = newWidth;
                        CameraHost.Child.Height = newHeight;
                    }));
                }
            }
            catch (Exception ex)
            {
                // Any failure, such as a stored index outside the capability array, resets the
                // resolution index to 0 and leaves the size unchanged.
                camera.ResultionIndex = 0;
            }
        }

        #endregion
    }
}
