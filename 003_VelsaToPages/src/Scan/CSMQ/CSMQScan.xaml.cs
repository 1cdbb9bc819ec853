/*
 * Drives a document-camera scanning screen: it fills the material grid from the server through the
 * ScanWork set via Node and keeps one LocalPathFileManageWPF per DJBH value for the images of each
 * material (CLID). Selecting a row downloads that material's server images once, makes the row's
 * manager current and shows its ImageList as thumbnails, either in the hosted image editor or, for
 * PDFs, as a converted XPS view. Capturing a photo, importing local files, editing or deleting
 * only flag ImageInfo entries with NeedUpLoad or DeleteFlag. The upload buttons then send
 * deletions first and uploads second, for the selected material or for every manager. Node must be
 * set before Loaded runs, because Loaded registers the CheckUpload and Dispose callbacks on it and
 * then loads the data.
 */
using MahApps.Metro.Controls;
using MahApps.Metro.Controls.Dialogs;
using PhotoSprite;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using SouthCameraScan;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Forms;

using VelsaTo.Notify;
using System.Windows.Threading;
using VelsaTo.Pages.Scan.Work;
using System.Runtime.InteropServices;
using DalteTia;
using VelsaTo.Common.Models;
using VelsaTo.Common.Helpers;
using O2S.Components.PDFRender4NET;
using VelsaTo.Common;
using UserControl = System.Windows.Controls.UserControl;
using Cursors = System.Windows.Input.Cursors;

namespace VelsaTo.Pages.Scan.CSMQ
{
    /// <summary>
    /// CSMQScan.xaml 的交互逻辑
    /// </summary>
    public partial class CSMQScan : UserControl
    {
        public int KeyID;

        /// <summary>
        /// Holds the latest failure text set by the download, upload and local-import methods; the
        /// button handlers clear it before a call and show it when the call returns false.
        /// </summary>
        private string m_strErrorMsg = string.Empty;
        /// <summary>
        /// One manager per DJBH. InitBusiness fills it from DJBHList, and OpenAndShowCLID adds one
        /// when a row's DJBH has none yet; upload-all, HasFileNotUpload and Dispose walk every
        /// entry.
        /// </summary>
        List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager of the DJBH in the selected row. Photo, edit, delete and upload-selected all go
        /// through it without a null check.
        /// </summary>
        LocalPathFileManageWPF m_curPFM = null;

        private DataTable m_dtData;//扫描材料数据列表，不包含打印数据
        private DataTable m_dtBackUp;//扫描材料列表数据备份，用于切换描述和分类时还原数据；
        public string DJBH="";
        /// <summary>
        /// Distinct DJBH values of m_dtData in first-seen order, rebuilt by SetNavigatorState.
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Write-only. Loaded registers callbacks on it, and every server call in this control goes
        /// through its YW member.
        /// </summary>
        public ScanWork Node { set { m_cls = value; } }

        private ScanWork m_cls = null;

        #region 当前文件的业务描述信息、扫描材料及图像文件

        private int m_iCurSelIndex = -1;//当前选择的业务描述信息。
        private int m_iLastSelIndex = -1;//点击前次选择的业务描述信息。
        private int m_iCurSelPageIndex = 1;//当前选择的业务描述编录页码，用于判断编录没有改变。
        private string m_strCurSelCLID = string.Empty;//当前选择的材料ID。
        /// <summary>
        /// Name of the selected material. Combined with the CLID as "SJMC_CLID", it names the local
        /// and download directories.
        /// </summary>
        private string m_strCurSelSJMC = "";
        private int m_iCurSelCLYS = 0;//当前选择的材料，需要扫描的总页数。

        public List<ImageInfo> ImageList = new List<ImageInfo>();//当前选择的扫描材料，已经扫描的材料列表信息。
        #endregion
        /// <summary>
        /// 获取扫描摄像头相关操作类
        /// </summary>
        private Camera.ScanCamera_CSMQ camera { get; set; } = new Camera.ScanCamera_CSMQ();

        /// <summary>
        /// 判断是否已经加载摄像头等信息
        /// </summary>
        private bool isLoad { get; set; } = false;

        /// <summary>
        /// 上一个显示的扫描项目
        /// </summary>
        private string m_strPreCLID = string.Empty;

        /// <summary>
        /// 上一次显示的权证
        /// </summary>
        private string m_strPreDJBH = string.Empty;

        /// <summary>
        /// Image editor placed in ImgSpriteHost. Its save and delete callbacks are wired in Loaded
        /// to ImageEndEdit and DelImages.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();

        /// <summary>
        /// 上一次选择了哪一幅图
        /// </summary>
        private int m_iLastImageIndex = -1;

        /// <summary>
        /// Thumbnail clicks are routed to m_imgList_CellClick, which chooses the image tab or the
        /// PDF tab.
        /// </summary>
        public CSMQScan()
        {
            InitializeComponent();
            this.m_imgList.ItemClick += new Common.ImageThumbs.ImageItemClick(m_imgList_CellClick);
        }
        /// <summary>
        /// WPF can raise Loaded more than once for the same control. isLoad is set only after every
        /// step succeeds, so a failed setup is retried on the next Loaded while a finished one is
        /// skipped.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                if (isLoad) return;

                // The camera view control is initialised around being placed into CameraHost, and
                // only after that is camera.Init called.
                camera.axEloamView.BeginInit();
                this.CameraHost.Child = camera.axEloamView;
                camera.axEloamView.EndInit();

                this.ImgSpriteHost.Child = m_aximage;
                m_aximage.New();
                m_aximage.AfterImageSaved = ImageEndEdit;
                m_aximage.ImageDelete = DelImages;

                // Lets the owning ScanWork ask whether any image is still pending and release the
                // camera and local cache through this control.
                m_cls.CheckUpload = HasFileNotUpload;
                m_cls.Dispose = Dispose;

                camera.Init();

                //初始化变量。
                InitBusiness();

                isLoad = true;
            }
            catch (Exception ex)
            {
                // A COMException from the camera control is reported as a driver installation
                // problem; any other exception shows only its message.
                if (ex is COMException)
                {
                    MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！" + ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
            }
        }

        #region 编辑完成处理

        /// <summary>
        /// 编辑完成退出前的处理
        /// </summary>
        /// <param name="strFileName">编辑后保存的图片完整名称</param>
        /// <param name="preCLID">前一个显示的CLID值</param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName,string preCLID)
        {
            // The editor may report an edit for the material it showed before the current one.
            // When it passes preCLID, the ImageInfo is looked up under that CLID instead of the
            // current one.
            ImageInfo imageInfo = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID)? m_strCurSelCLID: preCLID, strFileName);

            // For a file that is not new, the edited copy is moved into the manager's local
            // directory under the same file name and the ImageInfo is pointed at it. For example,
            // an edited "...\3.jpg" becomes "<local dir>\3.jpg".
            if (!m_curPFM.IsNew(strFileName))
            {
                //旧文件处理
                string newName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(m_curPFM.GetLocalFilePath(System.IO.Path.GetFileName(strFileName))), System.IO.Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, newName, true);
                imageInfo.FilePath = newName;
                FileLib.DeleteFile(strFileName);
            }
            // Every edit is flagged for upload. The thumbnails are then refreshed with the edited
            // file selected, so OpenPic reopens it in the editor.
            imageInfo.NeedUpLoad = true;
            m_imgList.SelectedFileName = imageInfo.FilePath;
            OpenPic();
            return true;
        }

        #endregion

        #region 初始化页面变量
        /// <summary>
        /// oValue[0] is the material DataTable and oValue[1] the manager to make current. Besides
        /// storing them, it fixes the manager's file type to jpg and tags the editor with the
        /// manager's DJBH and "SCAN".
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
        /// 初始化业务相关的变量
        /// </summary>
        private void InitBusiness()
        {
            // The order matters: LoadData fills m_dtData, SetNavigatorState derives DJBHList from
            // it, and only then are the managers built.
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                // SetArgs runs for each manager in turn, so the last one stays current. With
                // DJBHList [A, B], m_curPFM ends as B's manager. An empty list leaves m_curPFM
                // null.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }
        #endregion

        #region Public 方法

        private void SetNavigatorState()
        {
            // With no data, DJBHList keeps its previous contents.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;

            string strDJBH = string.Empty;
            List<string> lsDJHB = new List<string>();
            foreach (DataRow row in m_dtData.Rows)
            {
                strDJBH = row["DJBH"].ToString();
                if (!lsDJHB.Contains(strDJBH))
                {
                    lsDJHB.Add(strDJBH);
                }
            }

            // Rows with DJBH A, B, A give DJBHList [A, B].
            DJBHList.Clear();
            DJBHList.AddRange(lsDJHB);
            if (lsDJHB.Count < 2) return;

            lsDJHB.Insert(0, "全部");//第一条为全部，其他为实际权证。
        }

        /// <summary>
        /// 删除当前采集的图像
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // Cancel is the default button, so pressing Enter does not delete.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int imgcount = m_imgList.CellsCount;
                    if (imgcount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    string strFileName = string.Empty;
                    ImageInfo imageInfo = null;
                    string[] selFiles = m_imgList.SelectedFileNames;

                    if (selFiles == null || selFiles.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    // Selected images are only flagged here. The server delete and the removal
                    // from the list happen in the upload methods. The lookup uses the current
                    // CLID, so the selected thumbnails are looked up under the current material.
                    foreach (string strFileNameOne in selFiles)
                    {
                        imageInfo = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, strFileNameOne);
                        imageInfo.DeleteFlag = true;
                        imageInfo.NeedUpLoad = true;
                    }

                    // Clearing the selection makes OpenPic show a blank editor instead of the
                    // image just marked for deletion.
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
        /// 打开
        /// </summary>
        private void OpenAndShowCLID()
        {

            // Nothing happens until both a row and a current cell exist.
            if (this.dgSJCL.SelectedIndex < 0 || this.dgSJCL.CurrentCell == null) return;

            DataRowView row = (DataRowView)dgSJCL.SelectedItem;
            string strCLID = row["CLID"].ToString();
           
            string strDJBH = row["DJBH"].ToString();
            string strSJMC = row["SJMC"].ToString();
            // Re-selecting the same material returns early. Both CLID and DJBH are compared
            // because one CLID can appear under different DJBH values.
            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
            {
                //点击相同的，不再往下操作
                return;
            }
            string strYS = row["YS"].ToString();
            //修改bug：公证，视频见证的情况。切换到另外一个用户的列表时，没有正确解析此时的清单和扫描目录。
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
            if (m_curPFM == null)
            {
                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
                SetArgs(new object[] { m_dtData, m_curPFM });
            }
            // A download failure is shown, but selection still proceeds. The view then shows
            // whatever the manager already holds for that CLID.
            bool bSuccess = DownLoadImages(strDJBH, strCLID, strSJMC);
            if (!bSuccess)
            {
                MessageHelper.instanse.Error("错误", m_strErrorMsg);
            }
            m_curPFM.CLID = strCLID;
            m_strPreCLID = strCLID;
            // SetIndexValue expects [grid index, CLID, YS page count, SJMC] in that order.
            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS, strSJMC });
            m_strPreDJBH = strDJBH;
            ScanEnable(true);
        }
        /// <summary>
        /// A wait cursor is shown while the selection may download from the server.
        /// </summary>
        private void dgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Shifts the current index into m_iLastSelIndex and rebinds ImageList to the manager's
        /// list for the new CLID. An empty YS keeps the previous page count; a non-numeric one
        /// throws FormatException.
        /// </summary>
        public void SetIndexValue(object[] oValue)
        {

            m_iLastSelIndex = m_iCurSelIndex;

            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strValue = oValue[2].ToString();
            if (!string.IsNullOrEmpty(strValue))
                m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = "";
            OpenPic();


        }

        /// <summary>
        /// Always refreshes the thumbnails. The editor is touched only while tab 1 is selected: it
        /// opens the selected file, or starts blank when there is no selection or no thumbnails. An
        /// exception is shown and the method returns false.
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                string strDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strDir);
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
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "打开图片失败：" + ex.Message, NotificationImage.Error);
                return false;
            }
        }

        /// <summary>
        /// Loads ImageList into the thumbnails and writes the pending summary. For example, two
        /// pending uploads and one pending delete give "2张待传,1张待删". An empty ImageList leaves the
        /// label unchanged.
        /// </summary>
        public void AddNavigate(string strFileDir)
        {
            m_imgList.AddFiles(ImageList);
            if (ImageList.Count > 0)
            {
                int needUpload = 0;
                int needDel = 0;
                foreach (ImageInfo info in ImageList)
                {
                    if (info.NeedUpLoad)
                    {
                        // An item with both flags counts as a pending delete, not a pending
                        // upload.
                        if (info.DeleteFlag)
                        {
                            needDel++;
                        }
                        else
                        {
                            needUpload++;
                        }
                    }
                }
                //底部描述文字
                if (needUpload > 0 || needDel > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", needUpload, needDel);
                else
                    lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// 主窗体关闭判断是否有文件未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Returns true at the first NeedUpLoad item in any manager and any CLID. Items marked
            // for deletion also carry NeedUpLoad, so they count.
            foreach (LocalPathFileManageWPF pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> imageDicList = pfm.DicImageList;
                List<ImageInfo> imageList = new List<ImageInfo>();
                foreach (var kv in imageDicList)
                {
                    imageList = kv.Value;
                    foreach (ImageInfo image in imageList)
                    {
                        if (image.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;

        }

        /// <summary>
        /// 文件上传
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // Nothing is sent when the backend reports the session as forbidden.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strErrorMsg = string.Empty;
                foreach (LocalPathFileManageWPF pfm in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> imageDicList = pfm.DicImageList;
                    List<ImageInfo> imageList = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> kv in imageDicList)
                    {
                        imageList = kv.Value;

                        //删除服务器图片（先删除文件不存在的）
                        for (int i = imageList.Count - 1; i >= 0; i--)
                        {
                            if (imageList[i].NeedUpLoad && imageList[i].DeleteFlag)
                            {
                                // Deletion uses IMGID, or the file name when there is no IMGID.
                                // A failed deletion leaves the item in the list, still pending.
                                bool bDeleted = string.IsNullOrEmpty(imageList[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, imageList[i].CLID, Path.GetFileName(imageList[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(imageList[i].IMGID);
                                if (bDeleted)
                                {
                                    imageList.RemoveAt(i);
                                }
                                else
                                {
                                    // A failure does not stop the loop. Messages accumulate and
                                    // decide the return value at the end.
                                    strErrorMsg += Environment.NewLine + "文件[" + Path.GetFileName(imageList[i].FilePath) + "]删除出错。";
                                }
                            }
                        }

                        //上传文件（先上传文件不为空的）
                        for (int i = imageList.Count - 1; i >= 0; i--)
                        {
                            // Items that also carry DeleteFlag are skipped, whether or not their
                            // deletion succeeded.
                            if (imageList[i].NeedUpLoad && !imageList[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(imageList[i]))
                                {
                                    // NeedUpLoad is cleared only after the server accepts the
                                    // file, so a failed upload stays pending for the next attempt.
                                    imageList[i].NeedUpLoad = false;

                                    //成功后，需要移除imageInfo 到DownloadList 文件夹。
                                    DirectoryInfo dirOne = new DirectoryInfo(Path.GetDirectoryName(imageList[i].FilePath));
                                    // For the move, CLID is swapped for the name of the directory
                                    // above the file's folder and then restored. For example, a
                                    // file at "...\P\Q\1.jpg" is moved with CLID "P".
                                    string clid_bak = imageList[i].CLID;
                                    imageList[i].CLID = dirOne.Parent.Name;//CLI编号保存在父目录中。
                                    pfm.MoveImageInfo2Download(imageList[i]);

                                    imageList[i].CLID = clid_bak;
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + Path.GetFileName(imageList[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Success means no per-file message was collected. An exception still leaves every
                // item processed before it with its updated flags.
                m_imgList.SelectedFileName = "";
                m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 文件上传,当前选中的文件
        /// </summary>
        /// <returns></returns>
        public bool UploadSelectedImages()
        {
            // SelectedValue is the row's CLID because LoadData sets SelectedValuePath to "CLID".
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
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }

                string strErrorMsg = string.Empty;

                // Only the current manager is used. When it has no list for the CLID, nothing is
                // sent and the method returns true.
                Dictionary<string, List<ImageInfo>> imageDicList = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;

                if (imageDicList.ContainsKey(strCLID))
                {
                    List<ImageInfo> imageList = imageDicList[strCLID];

                    string strFileName = string.Empty;
                    //删除服务器图片（先删除文件不存在的）
                    for (int i = imageList.Count - 1; i >= 0; i--)
                    {
                        if (imageList[i].NeedUpLoad && imageList[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(imageList[i].FilePath);
                            if (string.IsNullOrEmpty(imageList[i].IMGID))//[当IMGID值为空，仅本地修改，未生成或更改文件名，采用原药对应服务器文件删除接口]
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, imageList[i].CLID, strFileName))
                                    imageList.RemoveAt(i);
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else//[当IMGID值不为空爱，采用调用原删除接口]
                            {
                                if (m_cls.YW.DelFileImageWithImgid(imageList[i].IMGID))
                                {
                                    imageList.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    //上传文件（先上传文件不为空的）
                    for (int i = imageList.Count - 1; i >= 0; i--)
                    {
                        if (imageList[i].NeedUpLoad && !imageList[i].DeleteFlag)
                        {
                            if (m_cls.YW.SaveFileImageWithFile(imageList[i]))
                            {
                                imageList[i].NeedUpLoad = false;

                                // Unlike the upload-all path, the item is moved with its own CLID,
                                // without the temporary swap.
                                m_curPFM.MoveImageInfo2Download(imageList[i]);
                            }
                            else
                            {
                                strErrorMsg += Environment.NewLine + "文件[" + Path.GetFileName(imageList[i].FilePath) + "]上传出错。";
                            }
                        }
                    }
                }
                // Failures for single files make the method return false, so the caller shows
                // m_strErrorMsg.
                m_strErrorMsg = strErrorMsg;

                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 根据当前选择的业务内容下载文件列表
        /// </summary>
        /// <param name="strDJBH"></param>
        /// <param name="strCLID"></param>
        /// <param name="strSJMC"></param>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strSJMC)
        {
            // The download directory is named "SJMC_CLID". If it already exists, the server is not
            // asked again and the method returns true.
            try
            {
                //目录存在时不需重新下载。
                //目录名为扫描的材料名称+CLID值

                string strDownDir = m_curPFM.GetDownLoadFileDir(strSJMC+"_"+strCLID);

                if (Directory.Exists(strDownDir))
                {
                    return true;
                }

                // A null result counts as failure, and its text comes from YW.ErrorMsg. An empty
                // list succeeds without adding anything. A non-empty list is appended to, or
                // becomes, the manager's list for the CLID.
                List<ImageInfo> lsImages = m_cls.YW.GetFileImages(strDownDir, m_curPFM.DJBH, strCLID);
                if (lsImages != null)
                {
                    if (lsImages.Count > 0)
                    {
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lsImages);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lsImages;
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

        /// <summary>
        /// 打开本地文件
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

                DataRowView row = (DataRowView)dgSJCL.SelectedItem;
                // Lower-case column names still match, because a DataTable resolves a column name
                // case-insensitively when no exact match exists.
                string strCLID = row["clid"].ToString();
                string strDJBH = row["djbh"].ToString();

                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                // The dialog opens in the last used import folder, falling back to My Pictures.
                CommonSetting commonSetting = MySetting.Get<CommonSetting>(new CommonSetting(), "");

                OpenFileDialog openDialog = new OpenFileDialog();
                openDialog.InitialDirectory = string.IsNullOrEmpty(commonSetting.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : commonSetting.LastUploadFilePath;
                openDialog.Filter = "所有图片或PDF文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf";
                openDialog.Multiselect = true;
                openDialog.FilterIndex = 1;
                if (openDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strFiles = openDialog.FileNames;
                    string strSrcFile = string.Empty;
                    string strNewFile = string.Empty;
                    List<ImageInfo> lsImages = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < strFiles.Length; i++)
                    {
                        // A sort number is taken per file. Each file is copied, under its own
                        // name, into the "SJMC_CLID" local directory, using the SJMC of the last
                        // SetIndexValue and the CLID of the selected row.
                        int sortid = m_curPFM.GetMaxXH(strCLID);
                        strSrcFile = strFiles[i];
                        strNewFile = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), Path.GetFileName(strSrcFile));//保存文件含有父目录名客户端使用的目录名称
                        FileLib.CopyFile(strSrcFile, strNewFile, true);
                        ImageInfo info = new ImageInfo();

                        info.DJBH = strDJBH;
                        info.CLID = strCLID;
                        info.FilePath = strNewFile;
                        info.XH = sortid;
                        info.NeedUpLoad = true;
                        // The new entry goes straight into the manager's list for the CLID and is
                        // flagged for upload.
                        lsImages.Add(info);
                    }
                    // FileName is the first selected file; its folder is remembered for the next
                    // import.
                    commonSetting.LastUploadFilePath = Path.GetDirectoryName(openDialog.FileName);
                    MySetting.Save<CommonSetting>(commonSetting, "");

                }
                // A cancelled dialog also returns true, so the caller still refreshes the view.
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

        #region 控件事件
        /// <summary>
        /// PDFs switch to tab 2, where the viewer is cleared and the PDF is converted with
        /// Spire.Pdf into an XPS file beside it, with the same name and an .xps extension ("a.pdf"
        /// gives "a.xps"), which is then shown. Any other file opens in the image editor on tab 1.
        /// The extension is lower-cased, so ".PDF" also matches.
        /// </summary>
        private void m_imgList_CellClick()
        {

            this.Cursor = Cursors.Wait;
            int iIndex = m_imgList.SelectedIndex;
            string strFile = m_imgList.SelectedFileName;
            string strPostfix = MyIO.GetPostfixStr(strFile).ToLower();
            if (strPostfix == ".pdf")
            {
                tabCamAndView.SelectedIndex = 2;
                pdfSpriteHost.OpenWordFile("" );
                Spire.Pdf.PdfDocument pdfDoc = new Spire.Pdf.PdfDocument();
                pdfDoc.LoadFromFile(strFile);
                string Xpsfile = Path.ChangeExtension(strFile, ".xps");
                pdfDoc.SaveToFile(Xpsfile, Spire.Pdf.FileFormat.XPS);
                pdfSpriteHost.OpenWordFile(Xpsfile);
            }
            else
            {
                tabCamAndView.SelectedIndex = 1;
                m_aximage.OpenPic(strFile, m_strCurSelCLID);
            }
            this.Cursor = Cursors.Arrow;
        }


        /// <summary>
        /// Reloads the grid. On an exception it disables the toolbar and returns false.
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

        private bool RefrashData()
        {
            // m_dtBackUp is a detached copy taken at load time. A table with no rows disables the
            // toolbar until the next successful load.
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

        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            camera.Power();
        }

        /// <summary>
        /// The photo is saved under the current material's "SJMC_CLID" directory, with a file name
        /// built from the next sort number. A failed capture returns silently; a successful one is
        /// appended to ImageList and flagged for upload.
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

                string strDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                string strSortid =  m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();
                string strFilePath = m_curPFM.GetFilePath(strDir, strSortid);
                FileLib.CreateDirectory(strFilePath);
                bool bTakePhotoSuccess = camera.TakePhoto(strFilePath);
                if (!bTakePhotoSuccess) return;
                ImageInfo info = new ImageInfo();
                info.CLID = m_strCurSelCLID;
                info.FilePath = strFilePath;
                // XH is the same sort number that named the file.
                info.XH = int.Parse(strSortid);
                info.NeedUpLoad = true;
                ImageList.Add(info);
                OpenPic();
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// Restarts the camera through its wrapper, passing null.
        /// </summary>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        /// <summary>
        /// Uploads only the selected material. Failures are shown as information, and success
        /// refreshes the view.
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
        /// Uploads every manager's pending changes. Failures are shown as an error.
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
        /// Imports local files into the selected material, then refreshes the thumbnails and
        /// editor.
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

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.ShowProperty();
        }

        /// <summary>
        /// Opens the camera configuration dialog modally for the hosted camera view.
        /// </summary>
        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            FormConfig_CSMQ setting = new FormConfig_CSMQ(camera.axEloamView);
            setting.ShowDialog();
        }

       


        /// <summary>
        /// 页签切换时调用
        /// </summary>
        /// <returns></returns>
        internal bool Dispose()
        {
            try
            {
                camera.Close();
                camera.Dispose();
                m_aximage.Clear();
                m_lsPFM.ForEach(o => o.DelCurYWScanDir());//清空缓存内容。
                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }

        /// <summary>
        /// Reloads the material grid under a wait cursor.
        /// </summary>
        private void btnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// Only while the camera is connected, Tag toggles the view state: "2" means the state was
        /// last set to true, so the next click sets false and writes "1". Any other Tag, including
        /// none, sets true and writes "2".
        /// </summary>
        private void btnSelected_Click(object sender, RoutedEventArgs e)
        {
            if(camera.IsConnected())
            {
                if (btnSelected.Tag?.ToString() == "2")
                {
                    camera.axEloamView.SetState(camera.CameraIndex, false);
                    btnSelected.Tag = "1";
                }
                else
                {
                    camera.axEloamView.SetState(camera.CameraIndex, true);
                    btnSelected.Tag = "2";
                }
            } 
        }
    }
}
