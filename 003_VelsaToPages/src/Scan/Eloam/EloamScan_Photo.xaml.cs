/*
 * Hosts an Eloam camera preview and an ImgSprite image editor beside a grid of materials, so
 * photos can be taken, imported, edited, deleted and uploaded per material. Selecting a grid row
 * finds or creates the LocalPathFileManageWPF for that row's DJBH and downloads the material's
 * server images unless its download directory already exists. It then passes the CLID to
 * SetIndexValue, which loads the thumbnails and calls OpenPic. Capture, editing and deletion only
 * change local files and the ImageInfo flags NeedUpLoad and DeleteFlag; the upload methods later
 * send flagged deletions first and then flagged uploads through m_cls.YW. The Node setter must run
 * before the Loaded event, because loading wires the node's CheckUpload and Dispose slots and
 * reads the material list through it, and the button handlers clear m_strErrorMsg before each
 * worker call and show it afterwards.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using VelsaTo.Common;
using System.Windows.Controls;
using SouthCameraScan;
using System.Windows.Forms;
using VelsaTo.Notify;
using System.Windows.Input;
using System.Windows;
using System.IO;
using VelsaTo.Camera;
using VelsaTo.Pages.Scan.Work;
using VelsaTo.Common.Models;
using VelsaTo.Common.Helpers;
using PhotoSprite;
using UserControl = System.Windows.Controls.UserControl;
using Cursors = System.Windows.Input.Cursors;

namespace VelsaTo.Pages.Scan.Eloam
{
    /// <summary>
    /// Interaction logic for EloamScan_Photo.xaml
    /// </summary>
    public partial class EloamScan_Photo : UserControl
    {
        /// <summary>
        /// Material rows from the last RefrashData. SetNavigatorState reads its DJBH column, and
        /// SetArgs stores it again each time it runs.
        /// </summary>
        private DataTable m_dtData = null;

        //备份用，方便搜索
        private DataTable m_dtBackUp = null;

        /// <summary>
        /// Directory manager made current by SetArgs. Capture, thumbnail loading, editing and
        /// deletion all read it, so it must be set before any of them runs. Before a row is opened
        /// it is m_lsPFM[0]; after a row is opened it is the same object as m_curPFM.
        /// </summary>
        private LocalPathFileManageWPF m_LocalPathFileManage;

        /// <summary>
        /// Error text written by the download, upload and import helpers and shown by the button
        /// handlers. The handlers clear it before each call so an earlier message is not shown
        /// again.
        /// </summary>
        private string m_strErrorMsg = string.Empty;

        /// <summary>
        /// 存储当前业务主体Id组合的Guid集合
        /// </summary>
        private List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();

        /// <summary>
        /// 当前的目录管理类
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;

        /// <summary>
        /// Stamped as the DJBH of each photo taken with the camera in btnTakePhoto_Click.
        /// </summary>
        public string DJBH = "";//当前的yw

        public int KeyID;

        // 类型
        private string m_strLX = "";

        /// <summary>
        /// 对应的业务节点
        /// </summary>
        public ScanWork_Photo Node
        {
            // Only a setter exists. The node is read through m_cls and must be assigned before the
            // Loaded event, which dereferences it.
            set { m_cls = value; }
        }
        /// <summary>
        /// 共同操作一个yw集合的key值
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Backing field for Node. It supplies the server calls (YW), the permission check and the
        /// callback slots that this control fills.
        /// </summary>
        private ScanWork_Photo m_cls = null;

        #region 定义栏目变量
        /// <summary>
        /// 当前选择的类型索引
        /// </summary>
        int m_iCurSelIndex = -1;

        /// <summary>
        /// 前一个状态下的选择的类型索引（引入它是因为双击事件调用
        /// 的仍然是单击事件响应函数,在累计影像有无时需要知道上一个状态，
        /// </summary>
        int m_iLastSelIndex = -1;

        //导览模式下的当前选项
        int m_iCurSelPageIndex = 1;

        /// <summary>
        /// CLID of the selected material, set in SetIndexValue. Capture, thumbnail loading, editing
        /// and deletion use it as the key into the directory manager.
        /// </summary>
        string m_strCurSelCLID = string.Empty;

        int m_iCurSelCLYS = 0;

        /// <summary>
        /// Image list of the selected material, taken from the directory manager in SetIndexValue.
        /// New camera photos are appended here, and AddNavigate shows and counts this list.
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();
        #endregion 定义栏目变量

        /// <summary>
        /// 扫描用的图片控件
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();

        /// <summary>
        /// 摄像头设备
        /// </summary>
        private ScanCamera_Eloam camera = new ScanCamera_Eloam();

        /// <summary>
        /// Guards UserControl_Loaded. WPF can raise Loaded again when the control re-enters the
        /// visual tree, and the setup must run only once.
        /// </summary>
        private bool isLoad = false;

        public EloamScan_Photo()
        {
            this.InitializeComponent();

            // A thumbnail click switches to the editor tab and opens the clicked image.
            m_imgList.ItemClick += new ImageThumbs.ImageItemClick(m_imgList_CellClick);
        }

        #region 加载界面

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (isLoad) return;
            //摄像头
            if (this.CameraHost.Child == null)
                this.CameraHost.Child = camera.GetCameraControl();
            //拍照
            this.ImgSpriteHost.Child = m_aximage;
            // After a save the editor calls ImageEndEdit, and on delete it calls DelImages, so
            // both paths end in the same flagging and refresh as the toolbar buttons.
            m_aximage.AfterImageSaved = new ImgSprite.ImageSavedHandler(ImageEndEdit);
            m_aximage.ImageDelete = new ImgSprite.ImageDeleteHandler(DelImages);

            // Lets the node ask whether any image, across every DJBH handled here, is still
            // waiting for upload.
            m_cls.CheckUpload = new ScanWork_Photo.Event(HasFileNotUpload);

            // Lets the node release the camera, clear the editor and remove the scan directories
            // through this control's Dispose.
            m_cls.Dispose = new ScanWork_Photo.Event(Dispose);

            camera.Init();

            // Fills the material grid and creates one directory manager per DJBH found in it. It
            // needs m_cls, which the Node setter provided.
            InitBusiness();
            isLoad = true;
        }

        /// <summary>
        /// Save callback from the editor. preCLID, when given, names the material the image belongs
        /// to; otherwise the current CLID is used. A file that the manager does not report as new
        /// is moved, under the same name, into the directory GetLocalFilePath gives for that name.
        /// The entry is then flagged for upload and reopened as the selected thumbnail.
        /// </summary>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            //下载到本地
            ImageInfo ii = m_LocalPathFileManage.GetImageInfoByPath(
                string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            if (!m_LocalPathFileManage.IsNew(strFileName))
            {
                // The target keeps the saved file's name but takes its directory from the
                // manager's local path for that name. After the copy, the entry points there and
                // the saved file is deleted.
                string strOriginFile = Path.Combine(Path.GetDirectoryName(m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));

                DalteTia.FileLib.CopyFile(strFileName, strOriginFile, true);
                ii.FilePath = strOriginFile;
                DalteTia.FileLib.DeleteFile(strFileName);
            }
            // Edited images, new or not, are sent again on the next upload.
            ii.NeedUpLoad = true;

            // Selecting the saved file before OpenPic makes the editor reopen it instead of
            // starting a blank image.
            m_imgList.SelectedFileName = ii.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// 设置成员变量
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(object[] oValue)
        {
            // oValue must hold the material table at index 0 and the directory manager at index 1.
            // The next line dereferences the manager, so a missing one throws here.
            m_dtData = oValue[0] as DataTable;
            m_LocalPathFileManage = oValue[1] as LocalPathFileManageWPF;
            m_LocalPathFileManage.FileType = "jpg";

            // Keeps the editor's DJBH in step with the manager each time the current manager
            // changes.
            m_aximage.DJBH = m_LocalPathFileManage.DJBH;
            m_aximage.Type = "SCAN";
        }

        private void InitBusiness()
        {
            // LoadData fills m_dtData, which SetNavigatorState needs to build DJBHList.
            LoadData();
            SetNavigatorState();
            // When DJBHList ends up empty, no manager is made current here, and
            // m_LocalPathFileManage stays unset until a row is opened.
            if (DJBHList.Count > 0)
            {
                // One manager is created per DJBH, in list order. The first becomes current so the
                // editor has a DJBH before any row is selected.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                SetArgs(new object[] { m_dtData, m_lsPFM[0] });
            }
        }

        /// <summary>
        /// 设置导览模式下的导览状态。
        /// </summary>
        private void SetNavigatorState()
        {
            // With no table or no rows, DJBHList is left exactly as it was.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string strYWZTTxt = string.Empty;
            List<string> lsYWZTS = new List<string>();
            // Collects distinct DJBH values in the order their rows appear. For example, rows with
            // A, B, A yield [A, B].
            foreach (DataRow r in m_dtData.Rows)
            {
                strYWZTTxt = r["DJBH"].ToString();
                if (!lsYWZTS.Contains(strYWZTTxt))
                {
                    lsYWZTS.Add(strYWZTTxt);
                }
            }
            // DJBHList is replaced, not appended to, so it matches the current table.
            DJBHList.Clear();
            DJBHList.AddRange(lsYWZTS);
            if (lsYWZTS.Count < 2) return;
            lsYWZTS.Insert(0, "全部");
        }

        /// <summary>
        /// Delete callback for the editor and the delete button. After confirmation (Cancel is the
        /// default button), each selected thumbnail's entry is only flagged with DeleteFlag and
        /// NeedUpLoad. No file is removed here; the server delete happens at upload. Returns false
        /// when cancelled, when the list is empty or when nothing is selected.
        /// </summary>
        private bool DelImages()
        {
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.OK)
            {
                try
                {
                    // Despite its name, iIndex holds the number of thumbnails shown.
                    int iIndex = m_imgList.CellsCount;

                    if (iIndex == 0)
                    {
                        Notify.MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    string strFilePath = string.Empty;
                    ImageInfo ii = null;
                    string[] strSelects = m_imgList.SelectedFileNames;
                    if (strSelects == null || strSelects.Length == 0)
                    {
                        Notify.MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    foreach (string strFileName in strSelects)
                    {
                        // Entries are looked up under the current CLID, so the selection must
                        // belong to the material now open.
                        ii = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFileName);
                        ii.DeleteFlag = true;
                        ii.NeedUpLoad = true;
                    }
                    // Clearing the selection makes OpenPic show a blank editor instead of
                    // reopening an image that was just flagged.
                    m_imgList.SelectedFileName = "";
                    OpenPic();
                    return true;
                }
                catch (Exception e)
                {
                    Notify.MessageHelper.instanse.Error("异常", e.Message);
                    return true;
                }
            }
            return false;
        }

        #endregion 加载界面

        /// <summary>
        /// 打开自定义业务节点并在窗口中显示之
        /// </summary>
        private void OpenAndShowCLID()
        {
            // Acts only when a row is selected. k is 0 when the grid has a current cell and 1
            // otherwise, and 1 falls to the default branch, which does nothing.
            if (dgSJCL.SelectedIndex >= 0)
            {
                int k = 0;
                if (dgSJCL.CurrentCell != null)
                {
                    k = 0;
                }
                else
                {
                    k = 1;
                }
                switch (k)
                {
                    case 0:
                        {
                            DataRowView dr = dgSJCL.SelectedItem as DataRowView;
                            // The CLID of the row is read from its XM2 column.
                            string strCLID = dr["XM2"].ToString();

                            string strDJBH = dr["DJBH"].ToString();
                            // SelectedCellsChanged can fire twice for one double click.
                            // Reselecting the same CLID of the same DJBH is ignored, so images
                            // are not downloaded and reloaded twice.
                            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
                            {
                                return;
                            }
                            string strLX = dr["LX"].ToString();
                            // Managers are kept one per DJBH. A DJBH not seen at load time gets a
                            // new manager added to m_lsPFM, so UploadAllImages, HasFileNotUpload
                            // and Dispose include it.
                            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                            if (m_curPFM == null)
                            {
                                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                                m_lsPFM.Add(m_curPFM);
                            }
                            // Makes this manager current before downloading, because SetIndexValue
                            // and OpenPic read m_LocalPathFileManage.
                            SetArgs(new object[] { m_dtData, m_curPFM });

                            // A failed download is reported, but the material is still opened with
                            // whatever images are held locally.
                            bool bRet = DownLoadImages(strDJBH, strCLID, strLX);
                            if (!bRet)
                            {
                                MessageHelper.instanse.Error("扫描", m_strErrorMsg);
                            }
                            m_curPFM.CLID = strCLID;
                            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strLX });
                            // Recorded after the open so the guard above skips a repeated event
                            // for this same row.
                            m_strPreCLID = strCLID;
                            m_strPreDJBH = strDJBH;
                            // Re-enables the toolbar, which LoadData or RefrashData may have
                            // disabled.
                            ScanEnable(true);
                            break;
                        }
                    default: break;
                }
            }
        }

        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the download and image loading, which run inside this
            // handler.
            Cursor = Cursors.Wait;
            OpenAndShowCLID();
            Cursor = Cursors.Arrow;
        }

        #region 功能函数

        /// <summary>
        /// 设置公共变量。包括缩略图导览的节点图片、选择类型等公共变量
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {

            // oValue is {row index, CLID, LX}. The previous index is saved before it is
            // overwritten.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            //设置local类的业务材料节点
            m_LocalPathFileManage.CLID = m_strCurSelCLID;
            //设置当前的类型名称
            m_strLX = oValue[2].ToString();

            // ImageList is replaced by the manager's list for this CLID, and that list is what
            // AddNavigate shows.
            ImageList = m_LocalPathFileManage.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";//防止影像和切换的时候弹错

            OpenPic();
        }

        /// <summary>
        /// 打开图片。
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                //图像文件所在目录
                string strFileDir = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);
                //加载缩略图
                AddNavigate(strFileDir);

                // The editor is refreshed only while the view tab (index 1) is showing; on the
                // camera tab only the thumbnails and label change.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {
                        // With thumbnails but no selected file, or with no thumbnails at all, the
                        // editor starts a new blank image.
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

        #endregion 功能函数

        #region 公共函数

        /// <summary>
        /// 加载节点图像文件缩略图到缩略图视图。打开节点过程需要加载，
        /// 缩略图视图单击图像项过程需要加载。如果是更新操作则需要先清除，
        /// 再加载
        /// </summary>
        public void AddNavigate(string strFileDir)
        {
            // strFileDir plays no part here; the thumbnails come from ImageList, including entries
            // flagged for deletion.
            m_imgList.AddFiles(ImageList);
            if (ImageList.Count > 0)
            {
                // Among entries with NeedUpLoad, those with DeleteFlag count as pending deletes
                // and the rest as pending uploads. For example, three flagged entries, one of them
                // deleted, give "2张待传,1张待删".
                int iNoUploadCount = 0;
                int iNoDeleteCount = 0;
                foreach (ImageInfo item in ImageList)
                {
                    if (item.NeedUpLoad)
                    {
                        if (item.DeleteFlag)
                        {
                            iNoDeleteCount++;
                        }
                        else
                        {
                            iNoUploadCount++;
                        }
                    }
                }
                // With no pending entries the label is cleared. With an empty ImageList the label
                // is left unchanged.
                if (iNoUploadCount > 0 || iNoDeleteCount > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iNoUploadCount, iNoDeleteCount);
                else
                    lblDiscription.Text = "";
            }
        }
        #endregion 公共函数

        #region 上传与下载

        #region 检查和上传

        /// <summary>
        /// 判断是否有任何本地路径下的未上传文件
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Scans every manager and every CLID list and stops at the first entry with
            // NeedUpLoad. A pending deletion counts too, because it also carries NeedUpLoad.
            foreach (var pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> dics = pfm.DicImageList;
                List<ImageInfo> lsImageInfos = new List<ImageInfo>();

                foreach (KeyValuePair<string, List<ImageInfo>> kv in dics)
                {
                    lsImageInfos = kv.Value;
                    foreach (ImageInfo ltemp in lsImageInfos)
                    {
                        if (ltemp.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 上传全部图像到文件服务器。
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // The permission check runs before anything is sent; when access is refused, no
                // entry is touched.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strError = string.Empty;
                // Processes every DJBH manager and every material. UploadSelectedImages handles
                // only the selected material of m_curPFM.
                foreach (var pfm in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> dics = pfm.DicImageList;
                    List<ImageInfo> lsImageInfos = new List<ImageInfo>();

                    foreach (KeyValuePair<string, List<ImageInfo>> kv in dics)
                    {
                        lsImageInfos = kv.Value;
                        //先删除文件
                        for (int i = lsImageInfos.Count - 1; i >= 0; i--)
                        {
                            if (lsImageInfos[i].NeedUpLoad && lsImageInfos[i].DeleteFlag)
                            {
                                // A deletion is sent by IMGID, or by DJBH, CLID and file name when
                                // there is no IMGID. If it fails, the entry
                                // stays flagged and is retried on the next upload.
                                bool bDel = string.IsNullOrEmpty(lsImageInfos[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, lsImageInfos[i].CLID, Path.GetFileName(lsImageInfos[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(lsImageInfos[i].IMGID);
                                // Removing index i while walking backwards leaves the indices
                                // still to visit unchanged.
                                if (bDel)
                                    lsImageInfos.RemoveAt(i);
                                else
                                    strError += Environment.NewLine + "文件[" + Path.GetFileName(lsImageInfos[i].FilePath) + "]删除出错。";
                            }
                        }
                        //再上传文件
                        for (int i = lsImageInfos.Count - 1; i >= 0; i--)
                        {
                            // Entries deleted in the pass above are gone; entries whose delete
                            // failed keep DeleteFlag and are skipped. This pass therefore handles
                            // uploads only.
                            if (lsImageInfos[i].NeedUpLoad && !lsImageInfos[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(lsImageInfos[i]))
                                {
                                    // Clearing NeedUpLoad before the move stops HasFileNotUpload
                                    // and later uploads from picking this entry again.
                                    lsImageInfos[i].NeedUpLoad = false;
                                    pfm.MoveImageInfo2Download(lsImageInfos[i]);
                                }
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + Path.GetFileName(lsImageInfos[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Clears the thumbnail selection so the caller's OpenPic starts a blank editor
                // instead of reopening a previous file.
                m_imgList.SelectedFileName = "";
                // Individual delete or upload failures are collected into m_strErrorMsg and
                // return false, so the caller shows them.
                m_strErrorMsg = strError;
                return string.IsNullOrEmpty(strError);
            }
            catch (Exception ex)
            {
                // An exception stops the whole pass. Entries already sent keep their cleared
                // flags, and the rest stay flagged for the next attempt.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 上传指定ID的影像文件到文件服务器。
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // SelectedValue is the row's CLID, because LoadData sets SelectedValuePath to "CLID".
            if (dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            string strTempCLID;
            strTempCLID = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strTempCLID))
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

                String strError = string.Empty;
                // m_curPFM is the manager chosen by the row last opened in OpenAndShowCLID. Before
                // any row is opened it is null, and the resulting exception ends in the catch
                // below.
                Dictionary<string, List<ImageInfo>> dics = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;

                // A CLID without an entry in the dictionary has nothing to send, and the method
                // returns true.
                if (dics.ContainsKey(strTempCLID))
                {
                    List<ImageInfo> lsTempImageInfos = dics[strTempCLID];
                    string strFileName = string.Empty;
                    //先删除文件
                    for (int i = lsTempImageInfos.Count - 1; i >= 0; i--)
                    {
                        // Same two passes as UploadAllImages. Flagged deletions go first: by DJBH,
                        // CLID and file name when there is no IMGID, otherwise by IMGID.
                        if (lsTempImageInfos[i].NeedUpLoad && lsTempImageInfos[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(lsTempImageInfos[i].FilePath);
                            if (string.IsNullOrEmpty(lsTempImageInfos[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, lsTempImageInfos[i].CLID, strFileName))
                                    lsTempImageInfos.RemoveAt(i);
                                else
                                {
                                    // Failures are collected, not thrown, so the rest of the
                                    // material is still processed. The collected text goes to
                                    // m_strErrorMsg and the method returns false.
                                    strError += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lsTempImageInfos[i].IMGID))
                                    lsTempImageInfos.RemoveAt(i);
                                else
                                {
                                    strError += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }                    //再上传文件
                    // Also runs backwards. Entries whose delete failed still carry DeleteFlag and
                    // are skipped.
                    for (int i = lsTempImageInfos.Count - 1; i >= 0; i--)
                    {
                        if (lsTempImageInfos[i].NeedUpLoad && !lsTempImageInfos[i].DeleteFlag)
                        {
                            if (m_cls.YW.SaveFileImageWithFile(lsTempImageInfos[i]))
                            {
                                lsTempImageInfos[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lsTempImageInfos[i]);
                            }
                            else
                            {
                                strFileName = Path.GetFileName(lsTempImageInfos[i].FilePath);
                                strError += Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                m_strErrorMsg =
                    strError;
                return string.IsNullOrEmpty(strError);
            }
            catch (Exception ex)
            {
                // This message names the CLID, not a single file, because the failing entry is not
                // tracked here.
                m_strErrorMsg = "文件[" + strTempCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strTempCLID + "]上传出现异常", ex);
                return false;
            }
        }

        #endregion 检查和上传

        /// <summary>
        /// 进入业务页面后下载该材料的所有扫描件。只要在下载后新建的扫描件都
        /// 只是本地副本,材料类型就是老的online的DS01注销业务中的LXXZ字段
        /// </summary>
        /// <returns></returns>
        private
            bool DownLoadImages(string strDJBH, string strCLID, string strLX = "")
        {
            try
            {
                // An existing download directory for this CLID counts as already downloaded, so
                // each material is fetched at most once per manager while that directory exists.
                string strDownLoadFileDir = m_curPFM.GetDownLoadFileDir(strCLID);
                if (Directory.Exists(strDownLoadFileDir))
                {//本集合已经下载则无需重复下载
                    return true;
                }
                // A null result means failure, and the server's error text is copied. An empty
                // list is a success that adds nothing.
                List<ImageInfo> lsTempImageInfo = m_cls.YW.GetFileImages(strDownLoadFileDir, m_curPFM.DJBH, strCLID, strLX);
                if (lsTempImageInfo != null)
                {
                    if (lsTempImageInfo.Count > 0)
                    {
                        // Downloaded entries are appended after any entries already held for this
                        // CLID instead of replacing them.
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsTempImageInfo);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsTempImageInfo;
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
        /// 选择本地文件。
        /// </summary>
        /// <returns></returns>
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
                // DataTable column lookup falls back to a case-insensitive match, so "clid" and
                // "djbh" also find upper-case column names.
                DataRowView dr = dgSJCL.SelectedItem as DataRowView;
                string strCLID = dr["clid"].ToString();
                string strDJBH = dr["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                // The last folder used is kept in CommonSetting and reused as the dialog's start
                // folder. When none is stored, the dialog falls back to My Pictures.
                CommonSetting pm = MySetting.Get<CommonSetting>(new CommonSetting(), "");
                OpenFileDialog of = new OpenFileDialog();
                of.InitialDirectory = string.IsNullOrEmpty(pm.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : pm.LastUploadFilePath;
                of.Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png";
                of.Multiselect = true;
                of.FilterIndex = 1;
                if (of.ShowDialog() == DialogResult.OK)
                {
                    string[] strPaths = of.FileNames;
                    string strOrginFile = string.Empty;
                    string strDestFile = string.Empty;
                    List<ImageInfo> lsTempImageInfos = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < strPaths.Length; i++)
                    {
                        // The sequence number is read again for every file and becomes both XH and
                        // the file name, keeping the source extension. For example, XH 4 with
                        // a.png gives 4.png in the CLID's local directory.
                        int iNewXH = m_curPFM.GetMaxXH(strCLID);
                        strOrginFile = strPaths[i];
                        strDestFile = Path.Combine(m_curPFM.GetLocalFileDir(strCLID), iNewXH.ToString() + Path.GetExtension(strOrginFile));
                        DalteTia.FileLib.CopyFile(strOrginFile, strDestFile, true);
                        ImageInfo ii = new ImageInfo();
                        ii.DJBH = strDJBH;
                        ii.CLID = strCLID;
                        ii.FilePath = strDestFile;
                        ii.XH = iNewXH;
                        ii.NeedUpLoad = true;
                        lsTempImageInfos.Add(ii);
                    }
                    // With multiselect, FileName is the first selected file, so that file's folder
                    // is remembered.
                    pm.LastUploadFilePath = Path.GetDirectoryName(of.FileName);
                    MySetting.Save(pm, "");
                }
                // Cancelling the dialog also returns true, and the caller still refreshes.
                return true;
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "选择本地文件出现异常->" + ex.Message;
                MyLog.Log("选择本地文件出现异常", ex);
                return false;
            }
        }
        #endregion 上传与下载

        #region 摄像头
        #region 拍照操作
        /// <summary>
        /// 点击拍照操作。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Capture requires a connected camera; otherwise only a hint is shown.
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }

                string strLocalFileDir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID);
                string strFileDir = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID);
                // A photo is allowed only while GetMaxXH reports 1, which limits each material to
                // a single portrait. Any other number shows a warning instead.
                string sXh = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID).ToString();
                if (sXh != "1")
                {
                    MessageHelper.instanse.Warning("提示", "当前模式下（人像采集），该人员只能拍摄一张照片！");
                    return;
                }
                // The name is built from LX, CLID and the sequence number. For example, LX "A",
                // CLID "7" and XH 1 pass "A7_1" to GetFilePath.
                string strFileName = m_LocalPathFileManage.GetFilePath(strLocalFileDir, m_strLX + m_strCurSelCLID + "_" + sXh);
                DalteTia.FileLib.CreateDirectory(strFileName);
                bool bRet = camera.TakePhoto(strFileName);

                // A failed capture returns without adding an entry.
                if (!bRet) return;

                ImageInfo ii = new ImageInfo();
                // The entry goes into ImageList, the list AddNavigate shows, flagged for upload
                // under this control's DJBH.
                ii.DJBH = DJBH;
                ii.CLID = m_strCurSelCLID;
                ii.FilePath = strFileName;
                ii.XH = int.Parse(sXh);
                ii.NeedUpLoad = true;
                ImageList.Add(ii);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        #endregion 拍照操作

        #region 缩略图和本地

        private void m_imgList_CellClick()
        {
            Cursor = Cursors.Wait;
            // Switching to tab 1 first shows the editor; the clicked file then opens under the
            // current CLID.
            tabCamAndView.SelectedIndex = 1;
            int i = m_imgList.SelectedIndex;
            string strFile = m_imgList.SelectedFileName;
            m_aximage.OpenPic(strFile, m_strCurSelCLID);
            Cursor = Cursors.Arrow;
        }
        #endregion 缩略图和本地

        #endregion 摄像头

        #region 数据操作

        /// <summary>
        /// 加载数据。
        /// </summary>
        /// <returns></returns>
        private bool LoadData()
        {
            try
            {
                // Any exception from RefrashData is shown and logged, the toolbar is disabled, and
                // false is returned.
                RefrashData();
                // Makes the grid's SelectedValue the CLID column, which UploadSelectedImages
                // relies on.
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
        /// 刷新数据。
        /// </summary>
        /// <returns></returns>
        private bool RefrashData()
        {
            // The grid binds to the server view, while m_dtData keeps its table and m_dtBackUp a
            // copy of that table.
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            // An empty material list disables the toolbar. Only opening a row in OpenAndShowCLID
            // enables it again.
            if ((m_dtData == null) || (m_dtData.Rows.Count == 0))
            {
                ScanEnable(false);
            }
            return true;
        }

        #endregion 数据操作

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // Both power and restart select the second entry of the configured camera indices.
            camera.CameraIndex = camera.config.CameraIndex[1];
            camera.Power();
        }

        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.CameraIndex = camera.config.CameraIndex[1];
            camera.Restart(null);
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            // Same path as the editor's delete callback; its result is ignored here.
            DelImages();
        }

        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;

            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                // On success OpenPic redraws the thumbnails and the pending counts, since uploaded
                // entries no longer carry NeedUpLoad.
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            Cursor = Cursors.Arrow;
        }

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                // Refreshes thumbnails and counts after every manager has been processed.
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            Cursor = Cursors.Arrow;
        }

        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                // Redraws thumbnails and the pending label after an import, or after a cancelled
                // dialog.
                OpenPic();
            }
            Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 视频属性
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.ShowProperty();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // Casts the camera's device list to Eloam devices. The configuration form opens only
            // when at least one device is present.
            eloamComLib.EloamDevice[] eloamDevice = (eloamComLib.EloamDevice[])camera.GetVideoDevices();
            if (eloamDevice.Length == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Eloam Dfrm = new FormConfig_Eloam();
            Dfrm.eloamDevice = eloamDevice;
            Dfrm.ShowDialog();
        }

        /// <summary>
        /// Called through the node's Dispose slot. Releases the camera, clears the editor and asks
        /// every manager to delete its scan directory for the current business. Any exception is
        /// logged and returns false.
        /// </summary>
        private bool Dispose()
        {
            bool bRet = false;
            try
            {

                camera.Dispose();
                m_aximage.Clear();
                // Iterates m_lsPFM, so managers created on row selection are cleaned up too.
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());
                bRet = true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                bRet = false;
            }
            return bRet;
        }

        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            Cursor = Cursors.Wait;
            // Reloads only the material grid. DJBHList and the managers are not rebuilt here; a
            // new DJBH gets a manager when its row is opened.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 防止双击的时候触发2次事件
        /// </summary>
        private string m_strPreCLID = string.Empty;
        /// <summary>
        /// Together with m_strPreCLID, holds the last opened row for the repeat check in
        /// OpenAndShowCLID. Both are written only there, so selecting that same row again later is
        /// also ignored.
        /// </summary>
        private string m_strPreDJBH = string.Empty;

        /// <summary>
        /// 上次选择的图像的索引
        /// </summary>
        private int m_iLastImageIndex = -1;

    }
}
