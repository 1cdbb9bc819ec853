/*
 * Runs a scanning page that lists materials grouped by document number (DJBH) and syncs their
 * images with a server through the ScanWork node's YW service. Each DJBH gets its own local file
 * manager, and selecting a grid row picks or creates the manager for that row's DJBH. The
 * material's images are then downloaded, unless their local directory already exists, and shown as
 * thumbnails and in the image editor control. Edits, local file imports and images fetched from a
 * capture device over HTTP add or change ImageInfo entries and mark them NeedUpLoad, while a
 * delete only sets DeleteFlag. The upload buttons then run server deletes before saves and clear
 * the flags. Node must be set before the control loads, because the Loaded handler wires callbacks
 * into it.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SouthCameraScan;
using DalteTia;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace VelsaTo.Pages.Scan.ACMQ
{
    /// <summary>
    /// 秒签扫描Control
    /// </summary>
    public partial class ACMQScan : UserControl
    {
        #region 变量

        public int KeyID = 0;

        /// <summary>
        /// 错误信息
        /// </summary>
        string m_strErrorMsg = string.Empty;

        /// <summary>
        /// 程序启动时基础数据
        /// </summary>
        DataTable m_dtData;

        /// <summary>
        /// 文件管理类(包括图像文件和PDF文件)
        /// </summary>
        readonly List<SouthCameraScan.LocalPathFileManageWPF> m_lsPFM = new List<SouthCameraScan.LocalPathFileManageWPF>();
        /// <summary>
        /// 当前文件管理类
        /// </summary>
        LocalPathFileManageWPF m_curPFM = null;

        /// <summary>
        /// 当前业务的业务视图数据集
        /// </summary>
        public string DJBH = "";

        /// <summary>
        /// Distinct DJBH values from the materials table, in first-seen row order, filled by
        /// SetNavigatorState. InitBusiness creates one file manager per entry.
        /// </summary>
        public List<string> DJBHList = new List<string>();

        /// <summary>
        /// Set only through Node. It supplies the YW service used for every server call, and in
        /// return receives this control's CheckUpload and Dispose callbacks during load.
        /// </summary>
        ScanWork m_cls = null;

        /// <summary>
        /// 扫描材料Key
        /// </summary>
        string m_strCurSelCLID = string.Empty;

        /// <summary>
        /// Guards UserControl_Loaded. WPF raises Loaded again each time the control re-enters the
        /// visual tree, and without this guard the callbacks would be rewired and the managers
        /// rebuilt, adding duplicates to m_lsPFM.
        /// </summary>
        private bool IsLoad { get; set; } = false;

        /// <summary>
        /// 扫描材料名称Key
        /// </summary>
        string m_strCurSelSJMC = "";

        /// <summary>
        /// 上一次打开的材料Key
        /// </summary>
        string m_strPreCLID = string.Empty;
        /// <summary>
        /// Paired with m_strPreCLID, this forms the key of the material last opened.
        /// OpenAndShowCLID returns early when both match, so a repeated selection change does not
        /// re-download or reload the thumbnails.
        /// </summary>
        string m_strPreDJBH = string.Empty;

        /// <summary>
        ///  文件管理类(包括图像文件和PDF文件)
        /// </summary>

        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// The image editor control, hosted in ImgSpriteHost at load. It calls back into
        /// ImageEndEdit after a save and into DelImages on delete.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();

        /// <summary>
        /// Write-only. It must be assigned before Loaded fires, because UserControl_Loaded and
        /// InitBusiness dereference m_cls right away.
        /// </summary>
        public ScanWork Node
        {
            set { m_cls = value; }
        }

        #endregion 变量

        #region 开始

        /// <summary>
        /// 扫描件录入的构造
        /// </summary>
        public ACMQScan()
        {
            InitializeComponent();

            // A thumbnail click opens that file in the editor through ImgList_CellClick.
            this.m_imgList.ItemClick += new ImageThumbs.ImageItemClick(ImgList_CellClick);

            // The keys 0 to 9 are the list positions and the values are the resolution texts. The
            // combo's items are therefore KeyValuePair entries, and BtnTakePhoto_Click sends its
            // SelectedValue as RESOLUTION.
            Dictionary<int, string> dic = new Dictionary<int, string>
            {{ 0, "1280 x 960" },
            {1,"2592 x 1944" },
            {2,"2048 x 1536" },
            {3,"1920 x 1080" },
            {4,"1600 x 1200" },
            {5,"1280 x 720" },
            {6,"1024 x 768" },
            { 7, "800 x 600" },
            { 8,"640 x 480" },
            { 9,"320 x 240" } };

            this.ComboBox_FBL.ItemsSource = dic;

            // Index 5 selects the "1280 x 720" entry as the default resolution.
            this.ComboBox_FBL.SelectedIndex = 5;
        }


        /// <summary>
        /// 初始加载
        /// </summary>
        /// <param name="e"></param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Runs only once per control instance. See IsLoad.
                if (IsLoad) return;

                //加载扫描仪图像处理控件
                ImgSpriteHost.Child = m_aximage;
                // New() resets the editor to an empty image before any material is chosen.
                m_aximage.New();
                m_aximage.AfterImageSaved = ImageEndEdit;
                m_aximage.ImageDelete = DelImages;

                //重写协助管理本地目录方法
                m_cls.CheckUpload = HasFileNotUpload;
                // Hands the ScanWork node two callbacks: HasFileNotUpload, to ask whether any
                // image is still pending, and Dispose, to clear the editor and remove the local
                // scan directories.
                m_cls.Dispose = Dispose;

                //初始业务    
                InitBusiness();

                IsLoad = true;
            }
            catch (Exception ex)
            {
                // A COMException here comes from the hosted editor control, so the message points
                // the user at its driver installation.
                if (ex is COMException)
                {
                    MessageHelper.instanse.Warning("异常", @"请检查驱动程序是否正确安装！" + ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
            }
        }

        /// <summary>
        /// 图像编辑保存后的回调
        /// </summary>
        /// <param name="strFileName"></param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName,string  preCLID)
        {

            // A non-empty preCLID from the editor takes priority over the currently selected
            // material when finding the ImageInfo that owns the saved file.
            ImageInfo imgInfo = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID)? m_strCurSelCLID:preCLID, strFileName);

            // For a file that IsNew reports as not new, the edited image is copied into the
            // manager's local directory under the same file name. The entry's path is redirected
            // to that copy and the file at the old path is removed, so the entry points at the
            // local copy.
            if (!m_curPFM.IsNew(strFileName))
            {
                string strNewImgFile = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));

                FileLib.CopyFile(strFileName, strNewImgFile, true);

                imgInfo.FilePath = strNewImgFile;

                FileLib.DeleteFile(strFileName);
            }

            // Any edit, new or not, makes the entry pending, so HasFileNotUpload and the counts
            // label pick it up.
            imgInfo.NeedUpLoad = true;

            // Re-selecting the saved file makes OpenPic reload it into the editor instead of
            // showing a blank image.
            m_imgList.SelectedFileName = imgInfo.FilePath;
            OpenPic();

            return true;
        }

        #endregion 开始

        #region 初始业务

        /// <summary>
        /// Expects oValue[0] to be the materials DataTable and oValue[1] a LocalPathFileManageWPF.
        /// As a side effect, the passed manager becomes the current one (m_curPFM).
        /// </summary>
        public void SetArgs(params object[] oValue)
        {
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as SouthCameraScan.LocalPathFileManageWPF;

            // New files created by this manager use the jpg type.
            m_curPFM.FileType = "jpg";

            //更新当前扫描的业务视图和业务编号
            m_aximage.DJBH = m_curPFM.DJBH;

            //类别为扫描  区分于编辑
            m_aximage.Type = "SCAN";
        }

        /// <summary>
        /// 初始加载业务数据
        /// </summary>
        private void InitBusiness()
        {
            // The order matters: LoadData fills m_dtData from the server, SetNavigatorState
            // derives DJBHList from it, and only then can one manager per DJBH be created.
            LoadData();
            SetNavigatorState();

            if (DJBHList.Count > 0)
            {
                // Managers are appended, not replaced. Because IsLoad keeps this method to a
                // single run, m_lsPFM gets one manager per DJBH.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));

                //初始化多个目录
                foreach (LocalPathFileManageWPF lpf in m_lsPFM)
                {
                    // SetArgs makes each manager current in turn, so after this loop m_curPFM is
                    // the manager of the last DJBH. When DJBHList is empty, no managers are made
                    // and m_curPFM is left unchanged.
                    SetArgs(m_dtData, lpf);
                }
            }
        }

        /// <summary>
        /// 根据材料数据整理出业务编号列表
        /// </summary>
        private void SetNavigatorState()
        {
            // With no table or no rows, DJBHList keeps its previous content.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;

            List<string> djbhs = new List<string>();
            foreach (DataRow dr in m_dtData.Rows)
            {
                // Deduplicates while keeping first-seen order. For example, rows with DJBH A, B,
                // A, C give the list [A, B, C].
                string strDjbh = dr["DJBH"].ToString();
                if (!djbhs.Contains(strDjbh))
                {
                    djbhs.Add(strDjbh);
                }
            }

            // The list object is cleared and refilled rather than replaced, so any holder of the
            // same reference sees the new values.
            DJBHList.Clear();
            DJBHList.AddRange(djbhs);
        }

        #endregion 初始业务

        #region 方法

        /// <summary>
        /// 删除图片
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // A WinForms message box with Button2 (Cancel) as the default, so pressing Enter does
            // not delete. Cancel returns false to the caller.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int icount = m_imgList.CellsCount;
                    if (icount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }

                    ImageInfo ii = null;
                    var selImgData = m_imgList.SelectedFileNames;
                    if (selImgData == null || selImgData.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }

                    // Nothing is removed locally or on the server here. Each selected entry is
                    // flagged DeleteFlag and NeedUpLoad, and the server delete happens at the next
                    // upload, which also drops the entry from its list.
                    foreach (string strFile in selImgData)
                    {
                        ii = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, strFile);
                        ii.DeleteFlag = true;
                        ii.NeedUpLoad = true;
                    }

                    // Clearing the selection makes OpenPic show a blank editor instead of a file
                    // just marked for deletion.
                    m_imgList.SelectedFileName = "";

                    OpenPic();
                    return true;
                }
                catch (Exception ex)
                {
                    MessageHelper.instanse.Error("异常", ex.Message);
                    // The editor's ImageDelete callback receives true even when an exception was
                    // reported.
                    return true;
                }

            }
            return false;
        }

        /// <summary>
        /// 打开目标业务的所有材料
        /// <para>处理逻辑</para>
        /// 1、记录当前当前选定项的CLID，以便与其它交互使用
        /// 2、判断本地是否已经下载完毕，如有则打开
        /// 3、如果本地没有，则下载目标所有材料，然后打开
        /// </summary>
        private void OpenAndShowCLID()
        {
            // SelectedIndex is -1 when the grid has no selection, and nothing happens then.
            if (dgSJCL.SelectedIndex >= 0)
            {
                DataRowView drvMain = dgSJCL.SelectedItem as DataRowView;

                string strCLID = drvMain["CLID"].ToString();
                string DJBH = drvMain["DJBH"].ToString();
                string SJMC = drvMain["SJMC"].ToString();

                // Same material and same DJBH as last time: the images are already loaded, so the
                // rest is skipped.
                if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(DJBH))
                {
                    return;
                }
                // YS is read only to pass along to SetIndexValue, which does not use it.
                string strYS = drvMain["YS"].ToString();
                // Picks the file manager of the selected row's document number. A manager is
                // created here if InitBusiness built none for it, which happens when the materials
                // table changed after the first load, because InitBusiness runs only once.
                m_curPFM = m_lsPFM.Find(o => o.DJBH == DJBH);
                if (m_curPFM == null)
                {
                    // A manager created here goes through SetArgs like those from InitBusiness,
                    // which also makes it current.
                    LocalPathFileManageWPF lpfNew = new LocalPathFileManageWPF(DJBH);
                    m_lsPFM.Add(lpfNew);
                    SetArgs(m_dtData, lpfNew);
                }

                //如果存在或下载成功，那设置下载已经成功
                bool bOpen = DownLoadImages(strCLID, SJMC);
                if (!bOpen)
                {
                    MessageHelper.instanse.Error("错误", m_strErrorMsg);
                }

                m_curPFM.CLID = strCLID;
                m_strPreCLID = strCLID;
                m_strPreDJBH = DJBH;
                // SetIndexValue reads only positions 1 (CLID) and 3 (SJMC) of these arguments.
                SetIndexValue(dgSJCL.SelectedIndex, strCLID, strYS, SJMC);

                // Enables the toolbar even when RefrashData disabled it because of an empty table,
                // once a row is actually chosen.
                ScanEnable(true);
            }
        }

        /// <summary>
        /// 数据表格选择改变时触发的事件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor is set around the possibly slow download. An exception inside would
            // leave it set, because there is no finally block.
            this.Cursor = Cursors.Wait;
            OpenAndShowCLID();            
            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 根据主表或子表的Key，转换相应的此外数据
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(params object[] oValue)
        {
            // Stores the CLID both here and on the current manager, since later lookups such as
            // GetImageInfoByPath and GetCurSLCLDir are keyed by it.
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;

            m_strCurSelSJMC = oValue[3].ToString();

            // ImageList is swapped for this material's list from the manager, and AddNavigate
            // (called from OpenPic) shows that list as thumbnails.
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
                // The directory returned here is passed to AddNavigate, which does not use it. The
                // thumbnails come from ImageList.
                string FileDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(FileDir);

                // Tab index 1 is the viewer tab (ImgList_CellClick switches to it). The editor is
                // loaded only while that tab is shown, and the thumbnails are refreshed either
                // way.
                if (tabCamAndView.SelectedIndex == 1)
                {
                    if (m_imgList.CellsCount > 0)
                    {

                        #region 打开文件 当m_imgList为多选时SelectedFileName会为空，这里增加了判断

                        // When nothing single is selected, including the multi-select case
                        // described above, the editor is reset to a blank image.
                        if (m_imgList.CellsCount > 0 && !String.IsNullOrEmpty(m_imgList.SelectedFileName))
                        {
                            m_aximage.OpenPic(m_imgList.SelectedFileName, m_strCurSelCLID);
                        }
                        else
                        {

                            m_aximage.New();
                        }
                        #endregion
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
                MessageHelper.instanse.Show("异常", "打开图片失败：" + e.Message, NotificationImage.error);
                // Failures are reported here and turned into false, so callers need no try block.
                return false;
            }
        }

        /// <summary>
        /// 返回文件路径集合
        /// </summary>
        /// <param name="strFileDir">路径</param>
        public void AddNavigate(string strFileDir)
        {
            // The thumbnail list is reloaded from ImageList on every call, including entries
            // flagged for deletion.
            m_imgList.AddFiles(ImageList);

            if (ImageList.Count > 0)
            {
                int icounTrue = 0;
                int icountFalse = 0;

                // Entries without NeedUpLoad are already in sync and not counted. Pending entries
                // count as deletes when DeleteFlag is set and as uploads otherwise. For example,
                // two new scans plus one deleted image give "2张待传,1张待删".
                foreach (ImageInfo imgInfo in ImageList)
                {
                    if (imgInfo.NeedUpLoad)
                    {
                        if (imgInfo.DeleteFlag)
                        {
                            icountFalse++;
                        }
                        else
                        {
                            icounTrue++;
                        }
                    }
                }

                // With nothing pending the label is cleared. When ImageList is empty this block is
                // skipped and the label keeps its last text.
                if (icounTrue > 0 || icountFalse > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", icounTrue, icountFalse);
                else
                    lblDiscription.Text = "";
            }
        }

        #endregion 方法

        #region 上传
        /// <summary>
        /// 是否有文件未上传
        /// </summary>
        /// <returns></returns>
        public bool HasFileNotUpload()
        {
            // Scans every manager and every material list, and returns at the first pending entry.
            // Pending deletes count too, since they also carry NeedUpLoad.
            foreach (LocalPathFileManageWPF lpf in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> imageList = lpf.DicImageList;
                List<ImageInfo> imgList = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> kp in imageList)
                {
                    imgList = kp.Value;
                    foreach (ImageInfo ii in imgList)
                    {
                        if (ii.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// 上传当前业务的所有文件材料
        /// </summary>
        /// <returns></returns>
        private bool UploadAllImages()
        {
            try
            {
                // Checked before any server call, so a forbidden session fails fast with its own
                // message and nothing is changed.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strErr = string.Empty;
                // Covers all DJBH managers, unlike UploadSelectedImages, which touches only the
                // current manager's selected material.
                foreach (LocalPathFileManageWPF lpf in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> imageList = lpf.DicImageList;
                    List<ImageInfo> eachImageList = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> kp in imageList)
                    {
                        eachImageList = kp.Value;

                        //先删除删除的文件
                        for (int i = eachImageList.Count - 1; i >= 0; i--)
                        {
                            if (eachImageList[i].NeedUpLoad && eachImageList[i].DeleteFlag)
                            {
                                // An entry with no IMGID has no server id, so it is deleted by
                                // DJBH, CLID and file name instead. Otherwise the id is used.
                                if (string.IsNullOrEmpty(eachImageList[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(lpf.DJBH, eachImageList[i].CLID, Path.GetFileName(eachImageList[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(eachImageList[i].IMGID))
                                {
                                    eachImageList.RemoveAt(i);
                                }
                                else
                                {
                                    strErr += Environment.NewLine + "文件[" + Path.GetFileName(eachImageList[i].FilePath) + "]删除出错。";
                                }
                            }
                        }

                        //后增加新的文件
                        for (int i = eachImageList.Count - 1; i >= 0; i--)
                        {
                            if (eachImageList[i].NeedUpLoad && !eachImageList[i].DeleteFlag)
                            {
                                if (m_cls.YW.SaveFileImageWithFile(eachImageList[i]))
                                {
                                    eachImageList[i].NeedUpLoad = false;

                                    // 移动到保存目录
                                    // 获取材料ID
                                    DirectoryInfo di = new DirectoryInfo(Path.GetDirectoryName(eachImageList[i].FilePath));
                                    // The entry's CLID is set temporarily to the name of the
                                    // parent of the file's folder for MoveImageInfo2Download, and
                                    // the saved value is put back afterwards, so later lookups
                                    // still find the entry under its material.
                                    string strClidBak = eachImageList[i].CLID;
                                    eachImageList[i].CLID = di.Parent.Name;
                                    lpf.MoveImageInfo2Download(eachImageList[i]);

                                    // 恢复原本的CLID
                                    eachImageList[i].CLID = strClidBak;
                                }
                                else
                                {
                                    strErr += Environment.NewLine + "文件[" + Path.GetFileName(eachImageList[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }

                // Errors are collected per file instead of stopping the loop. Any collected text
                // makes the result false, and the text becomes the message the button shows.
                m_imgList.SelectedFileName = "";
                m_strErrorMsg = strErr;
                return string.IsNullOrEmpty(strErr);
            }
            catch (Exception ex)
            {
                // An exception stops the loop partway: entries handled before it keep their new
                // state, and the rest stay pending.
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
            // The grid's SelectedValuePath is set to CLID in LoadData, so SelectedValue is the
            // selected material's CLID.
            if(dgSJCL.SelectedValue == null)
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
                string strErr = string.Empty;
                // Only the current manager is used, which OpenAndShowCLID set to the selected
                // row's DJBH.
                Dictionary<string, List<ImageInfo>> imageList = m_curPFM.DicImageList;

                string strDjbh = m_curPFM.DJBH;

                // A material with no image list here has nothing pending. The method then returns
                // true with no error.
                if (imageList.ContainsKey(strCLID))
                {
                    List<ImageInfo> eachImageList = imageList[strCLID];

                    string strFileName = string.Empty;

                    //先删除删除的文件
                    for (int i = eachImageList.Count - 1; i >= 0; i--)
                    {
                        if (eachImageList[i].NeedUpLoad && eachImageList[i].DeleteFlag)
                        {
                            // IMGID 以前上传过撤销的重新上传时 IMGID 为空 
                            // 以前有因为文件名和装订号不一致复制文件失败的情况 故用装订号和文件名删除
                            strFileName = Path.GetFileName(eachImageList[i].FilePath);
                            if (string.IsNullOrEmpty(eachImageList[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDjbh, eachImageList[i].CLID, strFileName))
                                {
                                    eachImageList.RemoveAt(i);
                                }
                                else
                                {
                                    strErr += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(eachImageList[i].IMGID))
                                {
                                    eachImageList.RemoveAt(i);
                                }
                                else
                                {
                                    strErr += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }

                    //后增加新的文件
                    for (int i = eachImageList.Count - 1; i >= 0; i--)
                    {
                        if (eachImageList[i].NeedUpLoad && !eachImageList[i].DeleteFlag)
                        {
                            // Once a save succeeds, the entry is no longer pending and is handed
                            // to MoveImageInfo2Download with its own CLID. The all-materials
                            // upload path swaps the CLID first; this one does not.
                            if (m_cls.YW.SaveFileImageWithFile(eachImageList[i]))
                            {
                                eachImageList[i].NeedUpLoad = false;

                                // 移动到保存目录
                                m_curPFM.MoveImageInfo2Download(eachImageList[i]);
                            }
                            else
                            {
                                strFileName = Path.GetFileName(eachImageList[i].FilePath);
                                strErr += Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                m_strErrorMsg = strErr;
                return string.IsNullOrEmpty(strErr);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strCLID + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strCLID + "]上传出现异常", ex);
                return false;
            }

        }
        #endregion

        #region 数据下载/打开本地文件
        /// <summary>
        /// 下载当前所选材料的附件
        /// </summary>
        private bool DownLoadImages(string strCLID, string strSJMC)
        {

            try
            {
                //判断目录是否存在，如果存在则直接返回
                string strTempDir = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                // An existing download directory means this material was fetched before, so the
                // server call is skipped and true is returned. Files deleted locally are not
                // fetched again.
                if (Directory.Exists(strTempDir))
                {
                    return true;
                }

                //获取基础数据
                List<ImageInfo> eachImageList = m_cls.YW.GetFileImages(strTempDir, m_curPFM.DJBH, strCLID);
                if (eachImageList != null)
                {
                    if (eachImageList.Count > 0)
                    {
                        //存入Dictionary
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            // Appending keeps entries already present for this CLID, such as local
                            // scans made before the download.
                            m_curPFM.DicImageList[strCLID].AddRange(eachImageList);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = eachImageList;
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
        /// 从本地的文件到系统中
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
                DataRowView drvMain = dgSJCL.SelectedItem as DataRowView;

                // Uses lowercase column names, unlike OpenAndShowCLID. DataTable column lookup
                // falls back to a case-insensitive match, so both reach the same columns.
                string strCLID = drvMain["clid"].ToString();
                string strDJBH = drvMain["djbh"].ToString();

                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }

                //获取系统参数 当前选取的的路径为参数 
                // 调用winform的对话框来解决连续调用弹出窗口后阻塞和卡死
                CommonSetting settings = MySetting.Get<CommonSetting>(new CommonSetting());
                System.Windows.Forms.OpenFileDialog ofd = new System.Windows.Forms.OpenFileDialog
                {
                    InitialDirectory = (string.IsNullOrEmpty(settings.LastUploadFilePath) ? Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) : settings.LastUploadFilePath),
                    Filter = "所有图片文件(*.jpg,*.bmp,*.png)|*.jpg;*.bmp;*.png",
                    Multiselect = true,
                    FilterIndex = 1,
                };
                                
                if(ofd.ShowDialog()== System.Windows.Forms.DialogResult.OK)
                {
                    string[] names = ofd.FileNames;
                    string strOldFileName = String.Empty; int maxXH;
                    string strNewFileName = string.Empty;

                     // New entries are appended to the list the manager returns for this CLID, so
                     // SetIndexValue and OpenPic show them afterwards.
                     List<ImageInfo> eachImageList = m_curPFM.GetImageList(strCLID);

                    for (int i = 0; i < names.Length; i++)
                    {
                        // The next sequence number is requested again for each file, and it
                        // becomes the copied file's name with the source extension kept. For
                        // example, number 7 and a source a.png give 7.png in the material's local
                        // directory.
                        maxXH = m_curPFM.GetMaxXH(strCLID);
                        strOldFileName = names[i];
                        // The directory name combines the current SJMC with the selected row's
                        // CLID, the same pattern DownLoadImages and BtnPower_Click use.
                        strNewFileName = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), maxXH + Path.GetExtension(strOldFileName));

                        // The file is copied with overwrite, so the source stays untouched and an
                        // existing local file with the same number is replaced.
                        FileLib.CopyFile(strOldFileName, strNewFileName, true);

                        ImageInfo ii = new ImageInfo()
                        {
                            DJBH = strDJBH,
                            CLID = strCLID,
                            FilePath = strNewFileName,
                            XH = maxXH,
                            NeedUpLoad = true
                        };
                        eachImageList.Add(ii);
                    }
                    // FileName is the first selected file. Its folder becomes the start folder of
                    // the next dialog.
                    settings.LastUploadFilePath = System.IO.Path.GetDirectoryName(ofd.FileName);
                    MySetting.Save<CommonSetting>(settings);
                }
                
                // Cancelling the dialog also returns true, so the caller just refreshes the view.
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

        private void ImgList_CellClick()
        {
            this.Cursor = Cursors.Wait;
            // Switching to tab 1 first puts the editor in view, matching the check in OpenPic.
            tabCamAndView.SelectedIndex = 1;
            string strFileName = m_imgList.SelectedFileName;
            // The extension is taken from the last dot and lowercased, so a.PDF is treated as pdf.
            // PDF files are not opened in the editor and only a notice is shown.
            string extName = strFileName.Substring(strFileName.LastIndexOf(".")).ToLower();
            if (extName == ".pdf")
            {
                MessageHelper.instanse.Show("提示", "该文件为pdf,请在系统查看", NotificationImage.information);
                this.Cursor = Cursors.Arrow;
                return;
            }
            m_aximage.OpenPic(strFileName, m_strCurSelCLID);
            this.Cursor = Cursors.Arrow;
        }

        #region 刷新
        /// <summary>
        /// 刷新显示
        /// </summary>
        private bool LoadData()
        {
            try
            {
                RefrashData();
                // Makes the grid's SelectedValue the CLID, which UploadSelectedImages relies on.
                dgSJCL.SelectedValuePath = @"CLID";
             
                return true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.error);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                // On a load failure the toolbar is disabled, so scan and upload actions cannot run
                // without material data.
                ScanEnable(false);
                return false;
            }
        }

        /// <summary>
        /// 设置扫描可用
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            // Enables or disables the whole toolbar at once, as the only switch for scan actions.
            toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        /// 刷新扫描材料列表
        /// </summary>
        /// <returns></returns>
        private bool RefrashData()
        {
            // The server returns a DataView. Its table becomes m_dtData, the source
            // SetNavigatorState derives DJBHs from, and the view itself is bound to the grid.
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            dgSJCL.ItemsSource = dv;
            // An empty list disables the toolbar. Nothing here enables it again, which happens in
            // OpenAndShowCLID once a row is opened.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }
        #endregion

        #region 卡片摄像头,拍照并上传
        private void BtnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string strResult = string.Empty;
                //发送http 请求
                List<KeyValuePair<string, string>> nameValue = new List<KeyValuePair<string, string>>();
                // TYPE 0 asks the device to take a picture at the selected resolution. The image
                // is fetched later by BtnPower_Click with TYPE 1.
                nameValue.Add(new KeyValuePair<string, string>("code", "0303"));
                nameValue.Add(new KeyValuePair<string, string>("TYPE", "0"));
                nameValue.Add(new KeyValuePair<string, string>("RESOLUTION", this.ComboBox_FBL.SelectedValue.ToString()));
                CommonSetting settings = MySetting.Get<CommonSetting>(new CommonSetting());
                // The request blocks until a reply arrives. On failure, strResult holds the error
                // text that is shown.
                bool bresul = HttpHelper.HttpRequestAsync(settings.XT_MQ_IP, ref strResult, nameValue, "", "application/x-www-form-urlencoded", "POST");
                if (!bresul)
                {
                    MessageHelper.instanse.Show("异常", "拍照出现异常：" + strResult, NotificationImage.error);
                    return;
                }
                JObject jsonObj = JsonConvert.DeserializeObject(strResult.ToString()) as JObject;
                // Missing STATE or MSG fields become empty strings, so only a STATE of "00" counts
                // as success and anything else is logged and shown as an error.
                string status = (jsonObj["STATE"] ?? "").ToString();
                string errmsg = (jsonObj["MSG"] ?? "").ToString();
                if (status == "00")
                {
                    MessageHelper.instanse.Show("提示", "拍照" + errmsg, NotificationImage.information);
                    return;
                }
                MyLog.Log("取回签章结果异常(安成):" + errmsg);
                MessageHelper.instanse.Show("提示", "拍照出现异常：" + errmsg, NotificationImage.error);
                return;
            }
            catch (Exception ex)
            {
                MyLog.Log("取回签章结果出错(安成):" + ex.Message);
                MessageHelper.instanse.Show("提示", "拍照出错：" + ex.Message, NotificationImage.error);
            }
        }
        
        private void BtnPower_Click(object sender, RoutedEventArgs e)
        {

            try
            {                
                string strResult = string.Empty;
                //发送http 请求
                List<KeyValuePair<string, string>> nameValue = new List<KeyValuePair<string, string>>();
                nameValue.Add(new KeyValuePair<string, string>("code", "0303"));
                // TYPE 1 fetches the last captured image. It is returned base64-encoded in
                // SCAN_DATA when STATE is "00".
                nameValue.Add(new KeyValuePair<string, string>("TYPE", "1"));
                CommonSetting settings = MySetting.Get<CommonSetting>(new CommonSetting());
                bool bresul = HttpHelper.HttpRequestAsync(settings.XT_MQ_IP, ref strResult, nameValue, "", "application/x-www-form-urlencoded", "POST");
                if (!bresul)
                {
                    MessageHelper.instanse.Show("异常", "获取高拍照片异常(安成)：" + strResult, NotificationImage.error);
                    return;
                }
                JObject jsonObj = JsonConvert.DeserializeObject(strResult.ToString()) as JObject;
                string status = (jsonObj["STATE"] ?? "").ToString();
                string errmsg = (jsonObj["MSG"] ?? "").ToString();
                if (status == "00")
                {
                    string pic64 = (jsonObj["SCAN_DATA"] ?? "").ToString();

                    string strTempDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                    // The next sequence number names the new file inside the current material's
                    // local directory.
                    string maxXH = m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();
                    string picName = m_curPFM.GetFilePath(strTempDir, maxXH);

                    // Creates the directory for the target path before the file is written.
                    FileLib.CreateDirectory(picName);

                    // Drops any prefix up to the first comma, such as a data URI header, before
                    // the base64 decode.
                    if (pic64.IndexOf(",") > -1)
                    {
                        pic64 = pic64.Trim().Substring(pic64.IndexOf(",") + 1);

                    }
                    MemoryStream ms = new MemoryStream(Convert.FromBase64String(pic64));

                    // The decoded bytes are written in one call and the stream is closed. An
                    // invalid base64 payload throws before the file is opened.
                    FileStream fs = new FileStream(picName, FileMode.OpenOrCreate, FileAccess.Write);
                    byte[] buffer = ms.ToArray();
                    fs.Write(buffer, 0, buffer.Length);
                    fs.Close();

                    ImageInfo ii = new ImageInfo
                    {
                        CLID = m_strCurSelCLID,
                        FilePath = picName,
                        XH = int.Parse(maxXH),
                        NeedUpLoad = true
                    };
                    // The new entry is added to ImageList, the list currently shown, with
                    // NeedUpLoad set, so the next OpenPic lists it and counts it as pending.
                    ImageList.Add(ii);
                    OpenPic();
                    MessageHelper.instanse.Show("提示", "照片取回成功", NotificationImage.information);
                }
                else if (status == "01")
                {
                    MyLog.Log("高拍设备反馈(安成):" + errmsg);
                    // STATE "01" is reported separately: a "正在处理" message means no picture was
                    // taken yet, so the user is told to take one first.
                    MessageHelper.instanse.Show("提示", "高拍设备反馈(安成)：" + (errmsg.Contains("正在处理") ? "请先拍照再取回" : errmsg), NotificationImage.error);
                    return;
                }
                else
                {
                    MyLog.Log("高拍设备反馈(安成):" + errmsg);
                    MessageHelper.instanse.Show("提示", "高拍设备反馈(安成)：" + errmsg, NotificationImage.error);
                    return;
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.error);
            }
        }

        private void BtnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            DelImages();
        }

        #endregion

        private void BtnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // The error message is cleared first, so any text shown comes from this upload only.
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                // On success OpenPic refreshes the thumbnails and the pending counts label.
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }

            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// Uploads every pending change of every document set: for each material list, server
        /// deletes run before uploads, and an entry leaves the list only when its server delete
        /// succeeds. A failed delete or upload is reported, and the entry stays pending for the
        /// next attempt.
        /// </summary>
        private void BtnUploadALL_Click_1(object sender, RoutedEventArgs e)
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

        private void BtnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {

            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // On success OpenPic refreshes the view to show the imported files.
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

        /// <summary>
        /// Called by the ScanWork node through its Dispose callback. It clears the editor and asks
        /// every manager to remove its current scan directory, and returns false after logging any
        /// exception.
        /// </summary>
        internal bool Dispose()
        {
            try
            {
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

        private void BtnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Reloads the grid from the server. DJBHList and the managers are not rebuilt, so a
            // DJBH that is new after a refresh gets its manager lazily in OpenAndShowCLID.
            // LoadData reports its own errors, so the m_strErrorMsg shown here may be empty or
            // stale.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;

        }
    }
}
