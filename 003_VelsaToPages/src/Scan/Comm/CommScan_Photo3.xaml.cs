/*
 * Drives a scanning page. The user picks a material row in a grid, captures photos from a
 * DirectShow camera or imports local images for it, edits them or marks them for deletion in an
 * image editor, and sends the pending changes to a back end through the linked ScanWork_Photo3
 * object's YW member. Each registration number gets its own LocalPathFileManageWPF in m_lsPFM,
 * which keeps image lists keyed by material ID, with NeedUpLoad and DeleteFlag marking pending
 * work; m_curPFM is the manager for the opened row. Node must be assigned before the control
 * loads, because UserControl_Loaded wires callbacks into it and loads the grid through it. Opening
 * a row downloads its images when needed, points ImageList at them and refreshes the view through
 * OpenPic. Uploads handle deletions before saves and report per-file failures in m_strErrorMsg.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DalteTia;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Data;
using System.IO;
using VelsaTo.Camera;
using SouthCameraScan;
using VelsaTo.Notify;
using VelsaTo.Common.Models;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;

namespace VelsaTo.Pages.Scan.Comm
{
    /// <summary>
    /// CommScan_Photo3.xaml 的交互逻辑
    /// </summary>
    public partial class CommScan_Photo3 : UserControl
    {
        public int KeyID;
        /// <summary>
        /// 错误信息
        /// </summary>
        private string m_strErrorMsg = string.Empty;

        /// <summary>
        /// 本地文件管理
        /// </summary>
        private LocalPathFileManageWPF m_LocalPathFileManage;

        /// <summary>
        /// 所有的本地文件管理器。1个不动产单元可能有2个受理单、三原权证
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// 当前的文件管理器
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;

        /// <summary>
        /// 数据存储
        /// </summary>
        private DataTable m_dtData;
        /// <summary>
        /// 用于查询对比的数据对象
        /// </summary>
        private DataTable m_dtBackUp;
        /// <summary>
        /// 当前打开的登记编号
        /// </summary>
        public string DJBH = "";
        /// <summary>
        /// 加载类型('BEFORE', 'AFTER', IMGID)
        /// </summary>
        private string m_strLX = "";

        /// <summary>
        /// Write-only link to the owning work object, stored in m_cls. UserControl_Loaded,
        /// RefrashData and every upload or download call dereference m_cls, so it has to be set
        /// before the control is loaded.
        /// </summary>
        public VelsaTo.Pages.Scan.Work.ScanWork_Photo3 Node
        {
            set
            {
                m_cls = value;
            }
        }

        /// <summary>
        /// Filled by SetNavigatorState with each distinct DJBH value from m_dtData, in first-seen
        /// order. InitBusiness then creates one file manager per entry.
        /// </summary>
        public List<string> DJBHList = new List<string>();
        /// <summary>
        /// 关联类的对象
        /// </summary>
        private VelsaTo.Pages.Scan.Work.ScanWork_Photo3 m_cls = null;
        /// <summary>
        /// 当前选中行
        /// </summary>
        private int m_iCurSelIndex = -1;
        /// <summary>
        /// Receives the previous m_iCurSelIndex each time SetIndexValue runs.
        /// </summary>
        private int m_iLastSelIndex = -1;
        /// <summary>
        /// 当前选中材料内容
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        /// <summary>
        /// 当前选中材料内容上传状态
        /// </summary>
        private int m_iCurSelCLYS = 0;
        /// <summary>
        /// 当前选中材料图片列表
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// 图片加载控件
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();

        //***************************************海康摄像头对象====================================

        private ScanCamera_Comm camera = new ScanCamera_Comm(_CameraConfigName);

        /// <summary>
        /// Set at the end of the first Loaded handling. A later Loaded event returns at once, so
        /// camera hosts, callbacks and file managers are not created a second time.
        /// </summary>
        private bool isLoad = false;

        /// <summary>
        /// Material ID and registration number last opened by OpenAndShowCLID. A selection change
        /// that lands on the same pair returns without downloading or refreshing.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;

        /// <summary>
        /// Stays true until the first resolution choice arrives. While it is true,
        /// cbxCamera_SelectionChanged applies the saved resolution index and
        /// cbxResolution_SelectionChanged only records the index without reopening the camera.
        /// </summary>
        private bool isFirstResolutionSelected = true;

        /// <summary>
        /// Settings key shared by the camera wrapper, the config lookups in InitCamera and
        /// cbxCamera_SelectionChanged, and the configuration dialog. All of them use the same
        /// section name.
        /// </summary>
        private const string _CameraConfigName = "CameraConfig_CommPhoto3";
        /// <summary>
        /// Null until TALNOTIX_ShowToDevice first routes the view to the device. After that it is
        /// kept and restarted rather than recreated.
        /// </summary>
        private TimerTask timerTask;

        public CommScan_Photo3()
        {
            InitializeComponent();
            // Clicking a cell in the image strip opens that file in the editor through
            // m_imgList_CellClick.
            m_imgList.ItemClick += m_imgList_CellClick;
        }

        /// <summary>
        /// 页面初始化
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            // The camera's control and the image editor are placed in their WPF hosts before any
            // camera or editor call uses them; New starts the editor on a blank image.
            CameraHost.Child = camera.GetCameraControl();
            ImgSpriteHost.Child = m_aximage;
            m_aximage.New();
            // The editor calls ImageEndEdit after saving an edit and DelImages when the user
            // deletes from inside it.
            m_aximage.AfterImageSaved = ImageEndEdit;
            m_aximage.ImageDelete = DelImages;
            // Gives the linked object a way to ask whether unsent changes remain and to release
            // the camera and scan folders through this control.
            m_cls.CheckUpload = HasFileNotUpload;
            m_cls.Dispose = Dispose;
            // InitCamera fills cbxCamera, and setting its selection opens a device. InitBusiness
            // then loads the grid rows and builds the per-registration file managers.
            InitCamera();
            InitBusiness();

            isLoad = true;
        }

        /// <summary>
        /// 编辑后保存时移动文件并标记为待上传
        /// </summary>
        /// <param name="strFileName"></param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            // Looks up the edited image's record in m_LocalPathFileManage under preCLID when one
            // is given, otherwise under the current material; the lines below dereference the
            // result.
            ImageInfo curInfo = m_LocalPathFileManage.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);

            // When m_curPFM does not treat the saved file as new, the file is copied into the
            // folder of its managed local path, the record is repointed at that copy and the
            // original is deleted. New files stay where they are.
            if (!m_curPFM.IsNew(strFileName))
            {
                //移动文件后删除源文件
                string strNewFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(m_curPFM.GetLocalFilePath(System.IO.Path.GetFileName(strFileName))), System.IO.Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, strNewFile, true);

                curInfo.FilePath = strNewFile;
                FileLib.DeleteFile(strFileName);
            }
            // In both cases the record is flagged for upload and becomes the strip's selected
            // file, so OpenPic reopens it in the editor when the view tab is active.
            curInfo.NeedUpLoad = true;
            m_imgList.SelectedFileName = curInfo.FilePath;

            //强制刷新页面
            OpenPic();

            // Always reports success to the editor. Exceptions from the lookup or the file copy
            // propagate to the editor's caller.
            return true;
        }

        /// <summary>
        /// 设置扫描材料
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(object[] oValue)
        {
            // Expects oValue[0] to be a DataTable and oValue[1] a LocalPathFileManageWPF. The
            // manager becomes m_LocalPathFileManage, which SetIndexValue, the photo button and
            // local import use for folders, names and image lists; m_curPFM is set separately by
            // OpenAndShowCLID.
            m_dtData = oValue[0] as DataTable;
            m_LocalPathFileManage = oValue[1] as LocalPathFileManageWPF;
            // The file type is forced to jpg on the manager before any path is built from it.
            m_LocalPathFileManage.FileType = "jpg";

            // The editor is told which registration number it serves and that it runs in SCAN
            // mode.
            m_aximage.DJBH = m_LocalPathFileManage.DJBH;
            m_aximage.Type = "SCAN";
        }

        #region 摄像头相关初始化

        private void InitCamera()
        {
            // The camera wrapper is initialized before its device list is queried.
            camera.Init();

            string cameraName = string.Empty;

            // Saved camera settings for this page. Only entry 0 of their Name list is matched
            // against the present device names.
            var config = MySetting.Get(new CameraConfig_Comm(), _CameraConfigName, "Camera");

            // GetVideoDevices is cast to AForge's FilterInfoCollection. With no devices, a
            // placeholder text becomes the only combo item.
            if (((AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices()).Count != 0)
            {
                foreach (AForge.Video.DirectShow.FilterInfo device in (AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices())
                {
                    cbxCamera.Items.Add(device.Name);
                    //当可用摄像头名称与已存储名称相等时，赋值
                    if (device.Name == config.Name[0])
                    {
                        cameraName = config.Name[0];
                    }
                }
            }
            else
            {
                cbxCamera.Items.Add("未找到设备！");
            }

            //当已存储摄像头存在时，则赋值Index=0的配置摄像头
            if (!string.IsNullOrEmpty(cameraName))
            {
                // A stored name that matches a present device is selected; otherwise index 0 is
                // chosen, which is the first device or the placeholder. Either assignment raises
                // cbxCamera_SelectionChanged, which switches the camera to that device.
                cbxCamera.SelectedItem = cameraName;
            }
            else
            {
                cbxCamera.SelectedIndex = 0;
            }
        }

        #endregion 摄像头相关初始化

        /// <summary>
        /// 业务数据初始化
        /// </summary>
        private void InitBusiness()
        {
            //加载业务数据
            LoadData();
            //设置导航状态
            SetNavigatorState();

            // LoadData and SetNavigatorState have just filled DJBHList. Each manager is passed
            // through SetArgs in turn, so m_LocalPathFileManage ends up as the manager for the
            // last registration number until a row is opened.
            if (DJBHList.Count > 0)
            {
                //将所有业务受理单 添加本地文件管理文件夹
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }

        /// <summary>
        /// 设置导航的状态
        /// </summary>
        private void SetNavigatorState()
        {
            // Missing or empty data returns early and leaves DJBHList as it was. Example: rows
            // with DJBH values A, B, A give DJBHList [A, B].
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string strDJBH = string.Empty;
            List<string> ls = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                strDJBH = dr["DJBH"].ToString();
                if (!ls.Contains(strDJBH))
                {
                    ls.Add(strDJBH);
                }
            }

            DJBHList.Clear();
            DJBHList.AddRange(ls);
            if (ls.Count < 2) return;
            //设置下载表单
            ls.Insert(0, "全部");
        }

        /// <summary>
        /// 删除图片事件
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // The default button is Cancel (Button2), so pressing Enter does not delete. Any
            // answer but OK returns false with nothing changed.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    // An empty strip or an empty selection shows an info message and returns
                    // false.
                    int iSum = m_imgList.CellsCount;
                    if (0 == iSum)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    string strFileName = string.Empty;
                    ImageInfo fnf = null;
                    string[] selImgs = m_imgList.SelectedFileNames;
                    if (selImgs == null || selImgs.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }

                    // Deletion is deferred. Each selected file's record is looked up under the
                    // current material in m_curPFM and flagged DeleteFlag plus NeedUpLoad; the
                    // server delete happens on upload, and AddNavigate counts these records as
                    // pending deletions.
                    foreach (string filePath in selImgs)
                    {
                        fnf = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, filePath);
                        fnf.DeleteFlag = true;
                        fnf.NeedUpLoad = true;
                    }

                    // Clearing the selection makes OpenPic show a blank editor instead of the
                    // removed image.
                    m_imgList.SelectedFileName = "";
                    OpenPic();
                    return true;
                }
                catch (Exception e)
                {
                    // Any exception in the flagging is shown as an error and still returns true.
                    MessageHelper.instanse.Error("异常", e.Message);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 选取材料并且展示
        /// </summary>
        private void OpenAndShowCLID()
        {
            // index 0 means a grid row is selected and runs the default branch. Index 1 means
            // nothing is selected, and the method does nothing.
            int index = -1;
            string strDJBH = string.Empty;
            if (dgSJCL.SelectedIndex >= 0)
            {
                index = 0;
                var t = dgSJCL.CurrentCell;
            }
            else index = 1;
            switch (index)
            {
                case 1:
                    break;

                default:
                    //打开图片列表管理器
                    DataRowView dr = dgSJCL.SelectedItem as DataRowView;

                    // XM2 gives the material ID, djbh the registration number and LX the load type
                    // that is passed on to the download and to SetIndexValue.
                    string strCLID = dr["XM2"].ToString();
                    strDJBH = dr["djbh"].ToString();
                    // Selecting another cell of the same row, or any row with the same material
                    // and registration number, changes nothing.
                    if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
                    {
                        return;
                    }
                    string strLX = dr["LX"].ToString();
                    // The registration number's manager is reused, or created and added to
                    // m_lsPFM. SetArgs then also makes it m_LocalPathFileManage, so both fields
                    // refer to the same manager.
                    m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                    if (m_curPFM == null)
                    {
                        m_curPFM = new LocalPathFileManageWPF(strDJBH);
                        m_lsPFM.Add(m_curPFM);
                    }
                    SetArgs(new object[] { m_dtData, m_curPFM });

                    //下载文件
                    bool bSuccess = DownLoadImages(strDJBH, strCLID, strLX);
                    // A failed download is reported, but the material is still opened so that
                    // local images can be worked on.
                    if (!bSuccess)
                    {
                        MessageHelper.instanse.Error("扫描", m_strErrorMsg);
                    }

                    // SetIndexValue loads the material's image list and refreshes the view. The
                    // previous pair is stored only after that, and then the toolbar is enabled.
                    m_curPFM.CLID = strCLID;
                    //操作索引事件
                    SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strLX});
                    m_strPreCLID = strCLID;
                    m_strPreDJBH = strDJBH;
                    ScanEnable(true);
                    break;
            }
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the possibly slow download and refresh in OpenAndShowCLID.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 设置索引
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            // Expects oValue as {row index, material ID, load type}. ImageList is taken from
            // m_LocalPathFileManage for that material, and the strip selection is cleared so
            // OpenPic opens no particular file.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_LocalPathFileManage.CLID = m_strCurSelCLID;

            m_strLX = oValue[2].ToString();
            ImageList = m_LocalPathFileManage.GetImageList(m_strCurSelCLID);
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
                // The strip and the pending counts are refreshed first. The editor is touched only
                // when the view tab (index 1) is active: it opens the selected file, or resets to
                // a blank image when the strip is empty or nothing is selected.
                string curDirPath = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(curDirPath);
                if (tabCamAndView.SelectedIndex == 1)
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
            catch (Exception e)
            {
                // On failure a notification is shown and false is returned.
                MessageHelper.instanse.Show("异常", "打开图片失败：" + e.Message, NotificationImage.Error);
                return false;
            }
        }

        /// <summary>
        /// 添加临时结果集
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate(string strFileDir)
        {
            //加载目录下文件
            m_imgList.AddFiles(ImageList);

            // Only records flagged NeedUpLoad are counted: those also flagged DeleteFlag are
            // pending deletions, the rest pending uploads. Example: two records flagged for upload
            // and one flagged for both upload and deletion give "2张待传,1张待删". No flagged records
            // clear the label, and an empty ImageList leaves the label unchanged.
            if (ImageList.Count > 0)
            {
                int iNeedUploadNum = 0;
                int iRecentRecordNum = 0;
                foreach (var item in ImageList)
                {
                    if (item.NeedUpLoad)
                    {
                        if (item.DeleteFlag)
                        {
                            iRecentRecordNum++;
                        }
                        else
                        {
                            iNeedUploadNum++;
                        }
                    }
                }

                if (iNeedUploadNum > 0 || iRecentRecordNum > 0) lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iNeedUploadNum, iRecentRecordNum);
                else lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// 校验是否有文件未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Walks every manager and every material list and returns true at the first NeedUpLoad
            // record, including records that only wait for deletion. It returns false when there
            // are no managers or no flagged records.
            foreach (var pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dic = pfm.DicImageList;
                List<ImageInfo> lsTempData = new List<ImageInfo>();
                foreach (var item in dic)
                {
                    lsTempData = item.Value;
                    foreach (ImageInfo fnf in lsTempData)
                    {
                        if (fnf.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        #region *****上传
        /// <summary>
        /// 上传本地全部的编辑和解除关联
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // Returns before any server call when the linked object reports access as
                // forbidden.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strError = string.Empty;
                foreach (var pfm in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dic = pfm.DicImageList;
                    List<ImageInfo> lsTempData = new List<ImageInfo>();
                    foreach (var item in dic)
                    {
                        lsTempData = item.Value;

                        //先 处理删除标识
                        for (int i = lsTempData.Count - 1; i >= 0; i--)
                        {
                            // The deletion pass runs first and walks backwards, so RemoveAt after
                            // a successful delete does not shift records not yet visited. A failed
                            // delete keeps the record and its flags, so the next upload tries it
                            // again.
                            if (lsTempData[i].NeedUpLoad && lsTempData[i].DeleteFlag)
                            {
                                // Records without an IMGID are deleted on the server by
                                // registration number, material ID and file name; the others are
                                // deleted by IMGID.
                                bool bDel = string.IsNullOrEmpty(lsTempData[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, lsTempData[i].CLID, Path.GetFileName(lsTempData[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lsTempData[i].IMGID);
                                if (bDel)
                                {
                                    lsTempData.RemoveAt(i);
                                }
                                else
                                {
                                    strError = strError + Environment.NewLine + "文件[" + Path.GetFileName(lsTempData[i].FilePath) + "]删除出错。";
                                }
                            }
                        }

                        // The second pass saves the remaining flagged records. On success the flag
                        // is cleared and the record is handed to MoveImageInfo2Download; a failure
                        // adds one line to strError, and the loop goes on with the other files.
                        for (int i = lsTempData.Count - 1; i >= 0; i--)
                        {
                            if (lsTempData[i].NeedUpLoad && !lsTempData[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(lsTempData[i]))
                                {
                                    lsTempData[i].NeedUpLoad = false;

                                    pfm.MoveImageInfo2Download(lsTempData[i]);
                                }
                                else
                                {
                                    strError = strError + Environment.NewLine + "文件[" + Path.GetFileName(lsTempData[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Every manager is processed before any error is returned, so one failing file
                // does not stop the rest. Any collected error text makes the result false.
                m_imgList.SelectedFileName = "";
                if (!string.IsNullOrEmpty(strError))
                {
                    m_strErrorMsg = strError;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                // An exception stops the remaining uploads, keeps any flags not yet cleared, and
                // is logged and stored as the error message.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 只上传当前材料
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // LoadData sets the grid's SelectedValuePath to CLID, so SelectedValue is the row's
            // CLID column. That value is the key into m_curPFM's image dictionary.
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
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strError = string.Empty;
                // Only m_curPFM, the manager of the last opened row, is used. A material with no
                // dictionary entry uploads nothing and returns true.
                Dictionary<string, List<ImageInfo>> dic = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                if (dic.ContainsKey(strCurCLID))
                {
                    List<ImageInfo> lsTempData = dic[strCurCLID];
                    string tempFileName = string.Empty;
                    //先处理删除文件
                    for (int i = lsTempData.Count - 1; i >= 0; i--)
                    {
                        if (lsTempData[i].NeedUpLoad && lsTempData[i].DeleteFlag)
                        {
                            tempFileName = Path.GetFileName(lsTempData[i].FilePath);
                            // Same rule as for all materials: without an IMGID the server file is
                            // removed by registration number, material ID and file name, otherwise
                            // by IMGID. Records are removed only after the server confirms.
                            if (string.IsNullOrEmpty(lsTempData[i].IMGID))
                            {
                                //获取失败，则直接删除服务器上文件
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, lsTempData[i].CLID, tempFileName))
                                {
                                    lsTempData.RemoveAt(i);
                                }
                                else
                                {
                                    strError = strError + Environment.NewLine + "文件[" + tempFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lsTempData[i].IMGID))
                                {
                                    lsTempData.RemoveAt(i);
                                }
                                else
                                {
                                    strError = strError + Environment.NewLine + "文件[" + tempFileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    //处理需要上传文件
                    for (int i = lsTempData.Count - 1; i >= 0; i--)
                    {
                        if (lsTempData[i].NeedUpLoad && !lsTempData[i].DeleteFlag)
                        {
                            // Saved records lose their upload flag and go to
                            // MoveImageInfo2Download; a failed save keeps the flag for a later
                            // attempt.
                            tempFileName = Path.GetFileName(lsTempData[i].FilePath);
                            if (m_cls.YW.SaveFileImageWithFile(lsTempData[i]))
                            {
                                lsTempData[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lsTempData[i]);
                            }
                            else
                            {
                                strError = strError + Environment.NewLine + "文件[" + tempFileName + "]上传出错。";
                            }
                        }
                    }
                }
                // Partial failures are collected in the message and reported by returning false.
                m_strErrorMsg = strError;
                return string.IsNullOrEmpty(strError);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strCurCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCurCLID + "]上传出现异常", ex);
                return false;
            }
        }

        #endregion *****上传

        #region *****加载已有图片
        /// <summary>
        /// 下载扫描件，只在材料内容切换时由OpenAndShowCLID触发
        /// </summary>
        private bool DownLoadImages(string strDJBH, string strCLID, string strLX = "")
        {
            try
            {
                // An existing download folder for the material counts as already downloaded, and
                // the method returns true without asking the server.
                string path = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(path))
                {
                    return true;
                }
                // GetFileImages gets the target folder and returns the image records. A null
                // result means failure, and the service's error text is copied.
                List<ImageInfo> tmpList = m_cls.YW.GetFileImages(path, m_curPFM.DJBH, strCLID, strLX);

                if (tmpList != null)
                {
                    // An empty list is a success that adds nothing. Otherwise the records are
                    // appended to the material's existing list, or become its list.
                    if (tmpList.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(tmpList);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = tmpList;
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
            catch (Exception e)
            {
                m_strErrorMsg = "下载当前业务对应扫描材料[" + strCLID + "]出现错误->" + e.Message;
                return false;
            }
        }

        #endregion *****加载已有图片

        #region ***** 使用本地图片

        /// <summary>
        /// 使用本地文件添加
        /// </summary>
        /// <returns></returns>
        private bool OpenLocalFile()
        {
            //读取配置
            try
            {
                // A selected grid row and a current manager are both required before the file
                // dialog opens.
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

                DataRowView dr = dgSJCL.SelectedItem as DataRowView;
                string strCLID = dr["xm2"].ToString();
                string strDJBH = dr["djbh"].ToString();

                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                // The dialog starts in the last folder used for imports, or in the user's Pictures
                // folder when none has been saved.
                var config = MySetting.Get(new CommonSetting(), "");
                System.Windows.Forms.OpenFileDialog openFileDialog = new System.Windows.Forms.OpenFileDialog();
                openFileDialog.InitialDirectory = string.IsNullOrEmpty(config.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : config.LastUploadFilePath;
                openFileDialog.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                openFileDialog.Multiselect = true;
                openFileDialog.FilterIndex = 1;
                if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] fileNames = openFileDialog.FileNames;
                    string fileName = string.Empty;
                    string newFileName = string.Empty;

                    List<ImageInfo> lsTemp = m_curPFM.GetImageList(strCLID);

                    for (int i = 0; i < fileNames.Length; i++)
                    {
                        // GetMaxXH is called again for each chosen file to get that file's
                        // sequence number. The base name passed to GetFilePath is load type,
                        // material ID, "_" and that number; for example LX "AFTER", material "7"
                        // and XH 2 give "AFTER7_2".
                        int xh = m_curPFM.GetMaxXH(strCLID);
                        fileName = fileNames[i];

                        // Folder and name come from m_LocalPathFileManage and m_strCurSelCLID,
                        // while the record's CLID and target list come from the row's xm2 and
                        // m_curPFM. After OpenAndShowCLID these refer to the same manager and
                        // material.
                        string dirPath = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);

                        newFileName = m_LocalPathFileManage.GetFilePath(dirPath, m_strLX + m_strCurSelCLID + "_" + xh);

                        FileLib.CopyFile(fileName, newFileName, true);
                        ImageInfo f = new ImageInfo();
                        f.DJBH = strDJBH;
                        f.CLID = strCLID;
                        f.FilePath = newFileName;
                        f.XH = xh;
                        f.NeedUpLoad = true;

                        lsTemp.Add(f);
                    }

                    // FileName is the first chosen file, and its folder is saved for next time.
                    // Cancelling the dialog still returns true.
                    config.LastUploadFilePath = Path.GetDirectoryName(openFileDialog.FileName);
                    MySetting.Save(config, "");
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

        #endregion ***** 使用本地图片

        #region other

        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Capturing needs an open camera connection.
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                string dirPath = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                string dirPlainPath = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);

                // The file is named like a local import: load type, current material ID, "_" and
                // the next sequence number. FileLib.CreateDirectory is given the full target path
                // before the camera writes the file.
                string xh = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID).ToString();
                string newFileName = m_LocalPathFileManage.GetFilePath(dirPath, m_strLX + m_strCurSelCLID + "_" + xh);
                FileLib.CreateDirectory(newFileName);

                bool bRes = camera.TakePhoto(newFileName);
                // A failed capture returns silently without adding a record.
                if (!bRes) return;

                ImageInfo fnf = new ImageInfo();
                // The record's registration number comes from the public DJBH field, and the
                // record is added to ImageList, which OpenPic shows in the strip.
                fnf.DJBH = DJBH;
                fnf.CLID = m_strCurSelCLID;
                fnf.FilePath = newFileName;
                fnf.XH = int.Parse(xh);
                fnf.NeedUpLoad = true;

                ImageList.Add(fnf);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        private void m_imgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            // Switches to the view tab, then opens the clicked file in the editor under the
            // current material.
            tabCamAndView.SelectedIndex = 1;
            int iTemp = m_imgList.SelectedIndex;

            string fileFullName = m_imgList.SelectedFileName;

            m_aximage.OpenPic(fileFullName, m_strCurSelCLID);
            this.Cursor = Cursors.Arrow;
        }

        #endregion

        #region *****加载扫描材料 业务

        private bool LoadData()
        {
            try
            {
                // SelectedValuePath is set to CLID only after the refresh succeeds. On an
                // exception the toolbar is disabled and false is returned.
                RefrashData();
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception e)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + e.Message, NotificationImage.Error);
                MyLog.Log("加载扫描材料列表出现异常", e);
                ScanEnable(false);
                return false;
            }
        }

        /// <summary>
        /// 扫描按钮状态改变操作
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            // The whole toolbar is enabled or disabled together.
            toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        /// 刷新数据
        /// </summary>
        /// <returns></returns>
        private bool RefrashData()
        {
            //重新加载数据
            DataView dv = m_cls.YW.GetSJCL();
            // m_dtBackUp is a detached copy taken at load time, while the grid binds to the view
            // itself.
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();

            dgSJCL.ItemsSource = dv;

            // Empty data disables the toolbar. The method returns true whether or not there are
            // rows.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
                return true;
            }
            return true;
        }

        /// <summary>
        /// 电源开关设置
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // The host is resized to the current resolution, and the external device view is
            // updated before Power toggles the camera. TALNOTIX_ShowToDevice reads isConnected
            // before the toggle, so a connected camera sends the device home and a disconnected
            // one starts streaming.
            ResizeVideo();

            TALNOTIX_ShowToDevice();
            camera.Power();
        }

        /// <summary>
        /// 加载摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            // Restarts the camera wrapper with no argument.
            camera.Restart(null);
        }

        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            // The button is disabled during the switch and enabled again on both the success and
            // the error path, so repeated clicks cannot overlap.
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
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }

        /// <summary>
        /// 删除图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // Errors from uploading the current material are shown as info messages. On success
            // OpenPic refreshes the pending counts.
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                //刷新图片列表
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 上传扫描件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // Uploads pending changes of every manager and every material. Errors are shown as an
            // error message, and success refreshes the view.
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                //刷新图片列表
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // After a successful import OpenPic redraws the strip with the new records.
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                //刷新图片列表
                OpenPic();
            }
            this.Cursor = Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // The configuration dialog needs at least one device, and it gets the same settings
            // key and device list that this page uses.
            if (((AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices()).Count == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Comm formConfig = new FormConfig_Comm();

            formConfig.Name = _CameraConfigName;

            formConfig.videoDevices = (AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices();

            formConfig.ShowDialog();
        }

        /// <summary>
        /// Registered as the linked object's Dispose callback. It releases the camera, clears the
        /// editor, then calls DelCurYWScanDir on every manager; an exception skips the remaining
        /// steps, is logged and returns false.
        /// </summary>
        private bool Dispose()
        {
            try
            {
                camera.Dispose();

                m_aximage.Clear();

                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                return true;
            }
            catch (Exception e)
            {
                MyLog.Log(e);
                return false;
            }
        }

        #endregion

        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Reloads the grid from the service through LoadData.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }

        #region 摄像头操作相关事件

        private void cbxCamera_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Runs only when devices exist, so the placeholder item never gets here. It closes the
            // current stream, builds a capture device from the moniker at the combo's index, lists
            // its frame sizes and records CameraIndex.
            if (((AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices()).Count != 0)
            {
                camera.Close();

                camera.SetVideoDevice(new AForge.Video.DirectShow.VideoCaptureDevice(((AForge.Video.DirectShow.FilterInfoCollection)camera.GetVideoDevices())[cbxCamera.SelectedIndex].MonikerString));
                EnumeratedSupportedFrameSizes((AForge.Video.DirectShow.VideoCaptureDevice)camera.GetVideoDevice());
                camera.CameraIndex = cbxCamera.SelectedIndex;

                // On the first pass the saved resolution index is selected, which raises
                // cbxResolution_SelectionChanged. Later camera changes leave cbxResolution cleared
                // with no selection.
                if (isFirstResolutionSelected)
                {
                    var config = (CameraConfig_Comm)MySetting.Get(new CameraConfig_Comm(), _CameraConfigName, "Camera");
                    cbxResolution.SelectedIndex = config.ResultionIndex[0];
                }
            }
        }

        /// <summary>
        /// Adds one "W x H" entry per capability in device order, so the combo index equals the
        /// capability index later stored in ResultionIndex. A device with no capabilities gets a
        /// single "Not supported" entry.
        /// </summary>
        private void EnumeratedSupportedFrameSizes(AForge.Video.DirectShow.VideoCaptureDevice videoDevice)
        {
            cbxResolution.Items.Clear();
            try
            {
                AForge.Video.DirectShow.VideoCapabilities[] videoCapabilities = videoDevice.VideoCapabilities;
                foreach (AForge.Video.DirectShow.VideoCapabilities videoCap in videoCapabilities)
                {
                    cbxResolution.Items.Add(string.Format("{0} x {1}", videoCap.FrameSize.Width, videoCap.FrameSize.Height));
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

        private void cbxResolution_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Acts only when the camera has capabilities and an item is selected. The first call
            // only stores the index and clears the flag; later calls resize the host and reopen
            // the camera at the new resolution.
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

        private void ResizeVideo()
        {
            try
            {
                if (camera.GetVideoDevice() == null)
                {
                    return;
                }
                // The capability at ResultionIndex gives the frame size. Any exception here or
                // below lands in the catch block, which resets ResultionIndex to 0.
                AForge.Video.DirectShow.VideoCapabilities resolution = ((AForge.Video.DirectShow.VideoCaptureDevice)camera.GetVideoDevice()).VideoCapabilities[camera.ResultionIndex];

                var g = System.Drawing.Graphics.FromHwnd(CameraHost.Handle);
                // Converts the border size to device pixels. For example, at 144 DPI the scale is
                // 1.5, so a 400-unit-wide border becomes 600 pixels.
                double scale = (g.DpiX / 96.0);
                int bw = (int)(border_camera.ActualWidth * scale);
                int bh = (int)(border_camera.ActualHeight * scale);


                //图像需要等比例缩放，因为差异小可忽略。
                if (camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.旋转90度
                    || camera.config.CameraRotate[camera.CameraIndex] == 摄像头旋转.旋转270度)
                {
                    // With 90 or 270 degree rotation, frame width and height swap roles. Example:
                    // border 800x450 pixels and frame 1920x1080 give width 800 and height 1422,
                    // which is too tall, so height becomes 450 and width 1080x450/1920 = 253.
                    int newWidth = 0;
                    int newHeight = 0;

                    double scaleRate = 1.0;
                    newWidth = (int)(border_camera.ActualWidth * scale);
                    scaleRate = newWidth * 1.0 / resolution.FrameSize.Height;
                    newHeight = (int)(resolution.FrameSize.Width * scaleRate);

                    if (newHeight > border_camera.ActualHeight * scale)
                    {
                        newHeight = (int)(border_camera.ActualHeight * scale);
                        scaleRate = newHeight * 1.0 / resolution.FrameSize.Width;
                        newWidth = (int)(resolution.FrameSize.Height * scaleRate);
                    }

                    // The sizes are set through BeginInvoke, so they take effect on the dispatcher
                    // after this method returns.
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        CameraHost.Child.Width = newWidth;
                        CameraHost.Child.Height = newHeight;
                    }));
                }
                else
                {
                    // The width is fitted first and the height second if the image is too tall.
                    // Example: border 800x450 and frame 1280x1024 give height 640, which is too
                    // tall, so height becomes 450 and width 1280x450/1024 = 562.
                    int newWidth = 0;
                    int newHeight = 0;

                    double scaleRate = 1.0;
                    newWidth = (int)(border_camera.ActualWidth * scale);
                    scaleRate = newWidth * 1.0 / resolution.FrameSize.Width;
                    newHeight = (int)(resolution.FrameSize.Height * scaleRate);

                    if (newHeight > border_camera.ActualHeight * scale)
                    {
                        newHeight = (int)(border_camera.ActualHeight * scale);
                        scaleRate = newHeight * 1.0 / resolution.FrameSize.Height;
                        newWidth = (int)(resolution.FrameSize.Width * scaleRate);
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
                camera.ResultionIndex = 0;
            }
        }

        #endregion 摄像头操作相关事件

        #region 海亮电子台的电源开关设置

        /// <summary>
        /// 显示内容到设备端
        /// </summary>
        /// <param name="isToOpen"></param>
        private void TALNOTIX_ShowToDevice(bool isToOpen = false)
        {
            MyLog.Log("ShowToDevice");
            string strCurCameraName = cbxCamera.Text;
            // Acts only when the camera combo text equals a fixed device name, compared without
            // regard to case; any other camera returns at once.
            if (strCurCameraName.ToUpperInvariant() != "TCF281-Col".ToUpperInvariant())
            {
                return;
            }

            // With isToOpen false and the camera connected, streaming stops and the device is sent
            // to its home view. Otherwise the device is routed to its camera view and streaming
            // starts or resumes.
            if (!isToOpen && camera.isConnected)
            {
                timerTask?.Stop();
                VelsaTo.Server.Project.TALNOTIX.TALNOTIXApiService.Home();
                return;
            }

            VelsaTo.Server.Project.TALNOTIX.TALNOTIXApiService.Route(TinyTerminalServiceApi.DataMode.RouteType.MobileCamera);
            // An existing timer is reused (restarted if stopped) instead of creating a second one,
            // so the visibility handler below is attached only once.
            if (timerTask != null)
            {
                if (timerTask.IsStop) timerTask.Start();
                return;
            }
            timerTask = new TimerTask();

            // When the hosting window becomes hidden, streaming stops and the device returns to
            // its home view.
            Window parentForm = GetWindow(this);

            parentForm.IsVisibleChanged += (obj, e) =>
            {
                if (!(bool)e.NewValue)
                {
                    timerTask?.Stop();
                    VelsaTo.Server.Project.TALNOTIX.TALNOTIXApiService.Home();
                }
            };

            // The tick callback, started with an interval argument of 300, queues a frame grab on
            // the UI dispatcher while the camera is connected. Non-null frames go to VideoShow;
            // null frames are logged and skipped.
            timerTask.Start((obj, se) =>
            {
                //从摄像头里获取图片并展示在海亮
                if (camera.isConnected)
                {
                    System.Drawing.Bitmap img = null;
                    this.Dispatcher.BeginInvoke(new Action(() =>
                    {
                        img = camera.GetPhoto();
                        if (img == null)
                        {
                            MyLog.Log("有赋值内容，但img是空的");
                            return;
                        }
                        VelsaTo.Server.Project.TALNOTIX.TALNOTIXApiService.VideoShow(img);
                    }));
                }
            }, 300);
        }

        private Window GetWindow(DependencyObject parent)
        {
            // Climbs the logical parents until Window.GetWindow finds a window, and returns the
            // first one found.
            var win = Window.GetWindow(parent);
            if (win == null)
            {
                return GetWindow(((FrameworkElement)parent).Parent);
            }
            return win;
        }

        #endregion 海亮电子台的电源开关设置
    }
}
