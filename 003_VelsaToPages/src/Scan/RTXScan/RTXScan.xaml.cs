/*
 * Hosts a document-scan page: a material grid, a thumbnail list, an image editor and buttons for a
 * high-speed capture device that is reached through a message helper. Selecting a grid row picks
 * or creates the file manager for that row's case number and downloads the material's images from
 * the server into a local folder once, then shows them. Captures, local files and editor saves are
 * added to per-material image lists and flagged for upload, and deletions are only flagged. The
 * upload buttons later send the flagged deletions first and the new or changed images second. All
 * methods share m_curPFM, m_strCurSelCLID and m_strCurSelSJMC, so a row must be selected before
 * any capture, import or upload.
 */
using System;
using System.Data;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Controls;
using SouthCameraScan;
using PhotoSprite;
using VelsaTo.Common.Models;
using Microsoft.WindowsAPICodePack.Shell;
using DalteTia;
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using System.Windows;
using System.Windows.Input;
using System.IO;
using VelsaTo.Notify;
using VelsaTo.Pages.Project.ZenriTix.MianQian.Serivces;
using Xceed.Wpf.AvalonDock.Controls;
using System.Runtime.CompilerServices;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using VelsaTo.Pages.Scan.Work;
using System.Security.Cryptography;

namespace VelsaTo.Pages.Scan.RTXScan
{
    /// <summary>
    /// RTXScan.xaml 的交互逻辑
    /// </summary>
    public partial class RTXScan : UserControl
    {
        /// <summary>
        /// Sends the start-scan request to the capture device and fetches its results.
        /// </summary>
        private readonly MQHelper mqHelper = new MQHelper();
        /// <summary>
        /// Write-only; Loaded and the upload and download methods all use m_cls, so Node must be
        /// set before the control loads.
        /// </summary>
        public ScanWork Node { set { m_cls = value; } }
        public int KeyID;
        /// <summary>
        /// Error text handed from the bool-returning worker methods back to the click handlers,
        /// which show it on failure.
        /// </summary>
        private string m_strErrorMsg = string.Empty;
        private DataTable m_dtData;
        /// <summary>
        /// One file manager per case number, filled in InitBusiness and by OpenAndShowCLID;
        /// upload-all, the pending check and Dispose walk this list.
        /// </summary>
        private readonly List<LocalPathFileManageWPF> m_lsPFM = new List<LocalPathFileManageWPF>();
        /// <summary>
        /// Manager of the case whose row is selected; every image operation goes through it.
        /// </summary>
        private LocalPathFileManageWPF m_curPFM = null;
        public string DJBH = "";
        /// <summary>
        /// Distinct case numbers from the loaded data, in first-seen order, rebuilt by
        /// SetNavigatorState.
        /// </summary>
        public List<string> DJBHList = new List<string>();
        /// <summary>
        /// Guards Loaded so that setup runs only once.
        /// </summary>
        private bool IsLoad { get; set; } = false;
        private ScanWork m_cls = null;
        /// <summary>
        /// The last opened material and case number; a selection change for the same pair is
        /// ignored.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        /// <summary>
        /// Material ID and name of the selected row, used to name local folders and to find image
        /// lists.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        private string m_strCurSelSJMC = "";

        #region 变量
        /// <summary>
        /// Image list of the selected material, shown by AddNavigate and extended by
        /// BtnPower_Click.
        /// </summary>
        public List<SouthCameraScan.ImageInfo> ImageList = new List<SouthCameraScan.ImageInfo>();
        /// <summary>
        /// Image editor hosted in ImgSpriteHost; it reports saves and delete requests back through
        /// callbacks set in Loaded.
        /// </summary>
        public PhotoSprite.ImgSprite m_aximage = new PhotoSprite.ImgSprite();
        #endregion

        public RTXScan()
        {
            InitializeComponent();

            // Clicking a thumbnail opens it in the editor tab.
            this.m_imgList.ItemClick += ImgList_CellClick;

            // Maps combo index to a resolution label; index 5 is selected by default, so the box
            // starts on "1280 x 720".
            var dic = new Dictionary<int, string> { { 0, "1280 x 960" }, { 1, "2592 x 1944" }, { 2, "2048 x 1536" }, { 3, "1920 x 1080" }, { 4, "1600 x 1200" }, { 5, "1280 x 720" }, { 6, "1024 x 768" }, { 7, "800 x 600" }, { 8, "640 x 480" }, { 9, "320 x 240" } };
            ComboBox_FBL.ItemsSource = dic;
            ComboBox_FBL.SelectedIndex = 5;
        }

        #region 事件
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // WPF can raise Loaded again when the control is shown again; the flag keeps the
                // editor and the managers from being rebuilt.
                if (IsLoad)
                {
                    return;
                }

                // The editor is set up before the callbacks are wired and the data is loaded, so a
                // failure here skips the rest of the setup.
                ImgSpriteHost.Child = m_aximage;
                m_aximage.New();
                m_aximage.AfterImageSaved = ImageEndEdit;
                m_aximage.ImageDelete = DelImages;

                // The host node calls back into this control to ask whether unsent files exist and
                // to release its folders.
                m_cls.CheckUpload = HasFileNotUpload;
                m_cls.Dispose = this.Dispose;
                InitBusiness();
                IsLoad = true;
            }
            catch (Exception ex)
            {
                // COM errors come from the device and editor components, so the message points to
                // the driver install.
                if (ex is System.Runtime.InteropServices.COMException)
                {
                    MessageHelper.instanse.Warning("异常", "请检查驱动程序是否正确安装！" + ex.Message);
                }
                else
                {
                    MessageHelper.instanse.Warning("异常", ex.Message);
                }
            }
        }
        /// <summary>
        /// 图片编辑完成后处理
        /// </summary>
        /// <param name="strFileName">图片路径</param>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            // Called by the editor after it saves a file; an empty preCLID falls back to the
            // current material. The entry is found by material ID and path.
            ImageInfo tmpInfo = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            // A file the manager does not count as new is copied, under the same name, into the
            // folder of its local path, then the entry is repointed there and the original is
            // deleted.
            if (!m_curPFM.IsNew(strFileName))
            {
                string strTarget = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, strTarget, true);
                tmpInfo.FilePath = strTarget;
                FileLib.DeleteFile(strFileName);
            }
            tmpInfo.NeedUpLoad = true;// 无论从图片库中获取还是从本地文件中获取都标记待传
            // Selecting the saved file makes OpenPic reopen it in the editor.
            m_imgList.SelectedFileName = tmpInfo.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// oValue[0] is the material table and oValue[1] the file manager, which becomes m_curPFM;
        /// the editor gets that manager's case number.
        /// </summary>
        public void SetArgs(object[] oValue)
        {
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }
        #endregion

        /// <summary>
        /// 初始化业务界面
        /// </summary>
        private void InitBusiness()
        {
            // Loads the grid, then derives DJBHList from it, so the managers below match the rows
            // that were loaded.
            LoadData();
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                // One manager per distinct case number; each is passed through SetArgs, so
                // m_curPFM ends up as the last manager in the list.
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                foreach (LocalPathFileManageWPF tmpLPFM in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, tmpLPFM });
                }
            }
        }
        /// <summary>
        /// 设置状态
        /// </summary>
        private void SetNavigatorState()
        {
            // With no rows, DJBHList keeps its previous contents.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                return;
            }
            List<string> lsDjbh = new List<string>();
            // Collects distinct case numbers in row order; rows A, B, A give [A, B].
            foreach (DataRow tmpdr in m_dtData.Rows)
            {
                string strDjbh = tmpdr["DJBH"].ToString();
                if (!lsDjbh.Contains(strDjbh))
                {
                    lsDjbh.Add(strDjbh);
                }
            }

            DJBHList.Clear();
            DJBHList.AddRange(lsDjbh);

            if (lsDjbh.Count < 2)
            {
                return;
            }
            lsDjbh.Insert(0, "全部");
        }
        /// <summary>
        /// 删除图片
        /// </summary>
        /// <returns></returns>
        private bool DelImages()
        {
            // Asks for confirmation with Cancel as the default button; any answer but OK returns
            // false without changing anything.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iCount = m_imgList.CellsCount;
                    if (iCount == 0)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strFileName = string.Empty;// 当前要删除图片路径
                    ImageInfo tmpInfo = null;
                    // Several thumbnails can be selected; each one is only flagged here. Nothing
                    // is removed from disk or server until an upload runs.
                    string[] tmpPaths = m_imgList.SelectedFileNames;
                    if (tmpPaths == null || tmpPaths.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    foreach (string tmpPath in tmpPaths)
                    {
                        // Entries are looked up under the current material, so the selection must
                        // belong to the list shown.
                        tmpInfo = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, tmpPath);
                        tmpInfo.DeleteFlag = true; // 标记为待删除
                        tmpInfo.NeedUpLoad = true;// 无论从图片库中获取还是从本地文件中获取都标记待传
                    }

                    // An empty selection makes OpenPic show a blank editor page.
                    m_imgList.SelectedFileName = string.Empty;// 清空选择 让视图默认定位到第一张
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
        /// 打开业务选中的ClID
        /// </summary>
        private void OpenAndShowCLID()
        {
            // Runs on each grid selection change and needs both a selected row and a current cell.
            if (dgSJCL.SelectedIndex >= 0)
            {
                object item = dgSJCL.CurrentCell; //对应的单元格  

                if (item != null)
                {
                    DataRowView drv = dgSJCL.SelectedItem as DataRowView;
                    object obj = drv["CLID"];
                    // A null CLID becomes an empty string; DJBH is read without that null check.
                    string strCLID = (obj == null ? "" : obj.ToString());

                    string strDJBH = drv["DJBH"].ToString();
                    object jectValue = drv["SJMC"];
                    string tmpSJMC = jectValue == null ? "" : jectValue.ToString();

                    // Re-selecting the same material of the same case is ignored; m_strPreCLID is
                    // updated only after the download attempt, even when it failed.
                    if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH))
                    {
                        return;
                    }
                    object obj2 = drv["YS"];
                    string strYS = (obj2 == null ? "" : obj2.ToString());

                    // Each row's case number selects its own file manager; a case with no manager
                    // yet gets one here.
                    m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH);
                    if (m_curPFM == null)
                    {
                        SetArgs(new object[] { m_dtData, new LocalPathFileManageWPF(strDJBH) });
                        m_lsPFM.Add(m_curPFM);
                    }
                    // A download failure shows the error, but the material still becomes current
                    // and its local list is still shown.
                    bool bResult = DownLoadImages(strCLID, tmpSJMC);
                    if (!bResult)
                    {
                        MessageHelper.instanse.Error("错误", m_strErrorMsg);
                    }
                    m_curPFM.CLID = strCLID;
                    m_strPreCLID = strCLID;
                    m_strPreDJBH = strDJBH;

                    // Element 1 carries the material ID and element 3 the material name.
                    SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS, tmpSJMC });
                    ScanEnable(true);
                }
            }
        }
        #region 图片操作
        private void DgSJCL_SelectedCellsChanged_1(object sender, SelectedCellsChangedEventArgs e)
        {
            // The wait cursor covers the lookup and the possible server download.
            this.Cursor = Cursors.Wait;

            OpenAndShowCLID();

            this.Cursor = Cursors.Arrow;
        }

        /// <summary>
        /// 加载当前的扫描文件列表
        /// </summary>
        public void SetIndexValue(object[] oValue)
        {
            // Sets the current material, points the manager at it and reloads ImageList from that
            // manager.
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            // 根据材料ID获得当前业务节点的图像扫描件列表
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            m_imgList.SelectedFileName = string.Empty; // 清空选择
            OpenPic();
        }

        /// <summary>
        /// Refreshes the thumbnail list, then loads the editor only when the view tab (index 1) is
        /// active. A selected file is opened; otherwise a blank page is created. Errors are shown
        /// and reported as false.
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                AddNavigate();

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
                            m_aximage.New(); // 创建新图
                        }
                    }
                    else
                    {
                        m_aximage.New(); // 创建新图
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
        /// 加载当前的图像列表
        /// </summary>
        public void AddNavigate()
        {
            // Pushes ImageList into the thumbnail control; the status label below changes only
            // when the list has items.
            m_imgList.AddFiles(ImageList); // 添加
            if (ImageList.Count > 0)
            {
                int iWaitCount = 0;
                int iWaitDelCount = 0;
                foreach (ImageInfo tmpPf in ImageList)
                {
                    // Entries that still need sending are split into pending deletes and pending
                    // uploads; for example two new entries and one flagged for deletion give
                    // "2张待传,1张待删".
                    if (tmpPf.NeedUpLoad)
                    {
                        if (tmpPf.DeleteFlag)
                        {
                            iWaitDelCount++;
                        }
                        else
                        {
                            iWaitCount++;
                        }
                    }
                }
                if (iWaitCount > 0 || iWaitDelCount > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", iWaitCount, iWaitDelCount);
                else
                    lblDiscription.Text = "";
            }
        }
        /// <summary>
        /// 是否存在未上传的文件
        /// </summary>
        public bool HasFileNotUpload()
        {
            // Returns true at the first entry still needing upload in any material of any manager;
            // entries flagged for deletion count too, because they also carry NeedUpLoad.
            foreach (LocalPathFileManageWPF tmpGlobalFileManager in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> tmpDic = tmpGlobalFileManager.DicImageList;
                List<ImageInfo> tmpLsImage = new List<ImageInfo>();
                foreach (KeyValuePair<string, List<ImageInfo>> pair in tmpDic)
                {
                    tmpLsImage = pair.Value;
                    foreach (ImageInfo tmpImageInfo in tmpLsImage)
                    {
                        if (tmpImageInfo.NeedUpLoad)
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        private bool UploadAllImages()
        {
            try
            {
                // Stops before any server call when the node reports no access.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false; // 未登录的情况下无法操作
                }
                string strErrorMsg = string.Empty;
                foreach (LocalPathFileManageWPF tmpGlobalFileManager in m_lsPFM)
                {
                    // Walks every material list of every manager, in two passes per list.
                    Dictionary<string, List<ImageInfo>> tmpDic = tmpGlobalFileManager.DicImageList;
                    List<ImageInfo> tmpLsImage = new List<ImageInfo>();
                    foreach (KeyValuePair<string, List<ImageInfo>> pair in tmpDic)
                    {
                        tmpLsImage = pair.Value;
                        //先上传要删除的
                        for (int i = tmpLsImage.Count - 1; i >= 0; i--)
                        {
                            if (tmpLsImage[i].NeedUpLoad && tmpLsImage[i].DeleteFlag)
                            {
                                // Deletes by IMGID, or by case number, material ID and file name
                                // when no IMGID exists; an entry removed locally stays in the
                                // list, and is retried next time, when the server call returns
                                // false.
                                bool bDeleted = string.IsNullOrEmpty(tmpLsImage[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(tmpGlobalFileManager.DJBH, tmpLsImage[i].CLID, Path.GetFileName(tmpLsImage[i].FilePath))
                                    : m_cls.YW.DelFileImageWithImgid(tmpLsImage[i].IMGID);
                                if (bDeleted)
                                {
                                    tmpLsImage.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(tmpLsImage[i].FilePath) + "]删除出错。";
                                }
                            }
                        }
                        //再上传新增的
                        for (int i = tmpLsImage.Count - 1; i >= 0; i--)
                        {
                            // Entries still flagged for deletion after a failed delete are
                            // skipped here.
                            if (tmpLsImage[i].NeedUpLoad && !tmpLsImage[i].DeleteFlag)
                            {
                                //插入或更新当前文件图片
                                if (m_cls.YW.SaveFileImageWithFile(tmpLsImage[i]))
                                {
                                    tmpLsImage[i].NeedUpLoad = false;
                                    DirectoryInfo tmpInfo = new DirectoryInfo(Path.GetDirectoryName(tmpLsImage[i].FilePath));
                                    //临时替换为上一级文件夹名称
                                    string tt = tmpLsImage[i].CLID;
                                    tmpLsImage[i].CLID = tmpInfo.Parent.Name;
                                    tmpGlobalFileManager.MoveImageInfo2Download(tmpLsImage[i]);
                                    tmpLsImage[i].CLID = tt;
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + Path.GetFileName(tmpLsImage[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                // An empty selection makes the following OpenPic show a blank page.
                m_imgList.SelectedFileName = string.Empty;
                m_strErrorMsg = strErrorMsg;
                // Success means no per-file error was collected; the text stays in m_strErrorMsg
                // for the caller.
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
        /// Uploads only the selected material of the current manager, with the same
        /// delete-then-upload order as UploadAllImages.
        /// </summary>
        public bool UploadSelectedImages()
        {
            if (dgSJCL.SelectedValue == null)
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            //代表材料的Key
            string strClid = dgSJCL.SelectedValue.ToString();
            if (string.IsNullOrEmpty(strClid))
            {
                m_strErrorMsg = "请选择要上传的材料";
                return false;
            }
            try
            {
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false; // 未登录的情况下无法操作
                }
                string strErrorMsg = string.Empty;
                // A material with no list in the manager's dictionary uploads nothing and reports
                // success.
                Dictionary<string, List<ImageInfo>> tmpDic = m_curPFM.DicImageList;
                string strDjbh = m_curPFM.DJBH;
                if (tmpDic.ContainsKey(strClid))
                {
                    List<ImageInfo> tmpLsImages = tmpDic[strClid];
                    //先上传要删除的
                    string strFileName = string.Empty;

                    // Runs backwards so that removing a deleted entry keeps the remaining indexes
                    // valid.
                    for (int i = tmpLsImages.Count - 1; i >= 0; i--)
                    {
                        if (tmpLsImages[i].NeedUpLoad && tmpLsImages[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(tmpLsImages[i].FilePath);
                            // With no IMGID the image is deleted by case number, material ID and
                            // file name; otherwise by IMGID.
                            if (string.IsNullOrEmpty(tmpLsImages[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDjbh, tmpLsImages[i].CLID, strFileName))
                                {
                                    tmpLsImages.RemoveAt(i);
                                }
                                else
                                {
                                    // Per-file failures are collected, not thrown; the method
                                    // then returns false so the caller shows the accumulated
                                    // text in m_strErrorMsg.
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(tmpLsImages[i].IMGID))
                                {
                                    tmpLsImages.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                    }
                    //再上传新增的
                    for (int i = tmpLsImages.Count - 1; i >= 0; i--)
                    {
                        // Entries still flagged for deletion after a failed delete are skipped.
                        if (tmpLsImages[i].NeedUpLoad && !tmpLsImages[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(tmpLsImages[i].FilePath);
                            //插入或更新当前文件图片
                            if (m_cls.YW.SaveFileImageWithFile(tmpLsImages[i]))
                            {
                                tmpLsImages[i].NeedUpLoad = false;
                                // Unlike UploadAllImages, the entry keeps its own CLID while it is
                                // moved.
                                m_curPFM.MoveImageInfo2Download(tmpLsImages[i]);
                            }
                            else
                            {
                                strErrorMsg = strErrorMsg + Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                m_strErrorMsg = strErrorMsg;
                return string.IsNullOrEmpty(strErrorMsg);
            }
            catch (Exception ex)
            {
                m_strErrorMsg = "文件[" + strClid + "]上传出现异常->" + ex.Message;
                MyLog.Log("文件[" + strClid + "]上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// Downloads a material's images into a folder named after material name and ID; for name
        /// "A" and ID "7" the key is "A_7".
        /// </summary>
        private bool DownLoadImages(string strCLID, string strSJMC)
        {
            try
            {
                string strDir = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                // An existing folder counts as already downloaded, so the server is not asked
                // again and the method reports success.
                if (Directory.Exists(strDir))
                {
                    return true;//本地目录存在的话就不下载了
                }
                List<ImageInfo> tmpImages = m_cls.YW.GetFileImages(strDir, m_curPFM.DJBH, strCLID);
                // A null list means the server call failed, and its error text is passed on; an
                // empty list is a success that adds nothing.
                if (tmpImages == null)
                {
                    m_strErrorMsg = m_cls.YW.ErrorMsg;
                    return false;
                }
                else if (tmpImages.Count > 0)
                {
                    // Downloaded entries are appended to an existing list for the material or
                    // become its list.
                    if (m_curPFM.DicImageList.ContainsKey(strCLID))
                    {
                        m_curPFM.DicImageList[strCLID].AddRange(tmpImages);
                    }
                    else
                    {
                        m_curPFM.DicImageList[strCLID] = tmpImages;
                    }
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
        /// Imports image or PDF files picked by the user into the current material's local folder
        /// and flags them for upload.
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
                DataRowView tmpDRV = dgSJCL.SelectedItem as DataRowView;

                // Column names are given in lower case here; DataTable column lookup ignores case.
                string strCLID = tmpDRV["clid"].ToString();
                string strDJBH = tmpDRV["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                //获取上次文件扫描件目录，如果没有的话默认图片目录
                CommonSetting tmpSettings = MySetting.Get<CommonSetting>(new CommonSetting());

                // The dialog starts in the last import folder, or in My Pictures when none was
                // saved.
                System.Windows.Forms.OpenFileDialog dialog = new System.Windows.Forms.OpenFileDialog
                {
                    InitialDirectory = string.IsNullOrEmpty(tmpSettings.LastUploadFilePath) ?
                    Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                     : tmpSettings.LastUploadFilePath,
                    Filter = "所有图文文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf",
                    Multiselect = true,
                    FilterIndex = 1
                };
                if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strFiles = dialog.FileNames;
                    string strSrc = string.Empty;
                    string strTarget = string.Empty;
                    List<ImageInfo> tmpLsImage = m_curPFM.GetImageList(strCLID);
                    //复制到当前扫描件目录最大xh处
                    for (int i = 0; i < strFiles.Length; i++)
                    {
                        // The next sequence number is read before each copy and stored in the new
                        // entry.
                        int iGetMaxXH = m_curPFM.GetMaxXH(strCLID);
                        strSrc = strFiles[i];
                        // Files keep their names inside the folder named after the current
                        // material name and ID; an existing file with the same name is
                        // overwritten.
                        strTarget = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID),
                            Path.GetFileName(strSrc));
                        FileLib.CopyFile(strSrc, strTarget, true);
                        ImageInfo tmpImageInfo = new ImageInfo()
                        {
                            DJBH = strDJBH,
                            CLID = strCLID,
                            FilePath = strTarget,
                            XH = iGetMaxXH,
                            NeedUpLoad = true
                        };
                        tmpLsImage.Add(tmpImageInfo);
                    }
                    //设置最后一次上传目录
                    tmpSettings.LastUploadFilePath = Path.GetDirectoryName(dialog.FileName);
                    MySetting.Save<CommonSetting>(tmpSettings);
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
        /// 点击图像列表时
        /// </summary>
        private void ImgList_CellClick()
        {
            // Switches to the view tab first, so the chosen file is shown in the editor.
            this.Cursor = Cursors.Wait;
            tabCamAndView.SelectedIndex = 1;
            string filename = this.m_imgList.SelectedFileName;
            // The extension is taken from the last dot and lowered, so "scan.PDF" gives ".pdf";
            // PDFs are not opened in the editor.
            string prefix = filename.Substring(filename.LastIndexOf(".")).ToLower();
            if (prefix == ".pdf")
            {
                MessageHelper.instanse.Show("提示", "该文件为pdf,请在系统查看", NotificationImage.Tips);
                this.Cursor = Cursors.Arrow;
            }
            else
            {
                m_aximage.OpenPic(filename, m_strCurSelCLID);
                this.Cursor = Cursors.Arrow;
            }
        }
        #endregion

        #region 加载数据

        private bool LoadData()
        {
            try
            {
                // Fills the grid; SelectedValuePath is set afterwards so that grid values are
                // material IDs.
                RefrashData();
                dgSJCL.SelectedValuePath = "CLID";
                return true;
            }
            catch (Exception ex)
            {
                // On error the toolbar is disabled so no scan actions run without data.
                MessageHelper.instanse.Show("异常", "加载数据出现异常：" + ex.Message, NotificationImage.Error);
                MyLog.Log("加载扫描材料列表出现异常", ex);
                ScanEnable(false);
                return false;
            }
        }
        /// <summary>
        /// 功能区是否可用
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            this.toolBar_Menu.IsEnabled = bEnable;
        }

        private bool RefrashData()
        {
            // The grid is bound to the view, and m_dtData keeps its table for SetNavigatorState
            // and SetArgs.
            DataView tmpData = m_cls.YW.GetSJCL();
            m_dtData = tmpData.Table;
            dgSJCL.ItemsSource = tmpData;
            // An empty result disables the toolbar.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }

        #endregion

        //拍照
        private void BtnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string startScanResult = "";
                // Asks the device to start scanning with a JSON request that names the current
                // material; for name "A" it sends {"material":["A"]}. A false result carries the
                // device's message in startScanResult.
                bool rtxResult = mqHelper.RTX_StartScan("{\"material\":[\"" + m_strCurSelSJMC + "\"]}", ref startScanResult);
                if (!rtxResult)
                {
                    MessageHelper.instanse.Show("异常", "拍照出现异常：" + startScanResult, NotificationImage.Error);
                    return;
                }
                else
                {
                    MessageHelper.instanse.Show("提示", "发起扫描成功", NotificationImage.Tips);
                }
            }
            catch (Exception ex)
            {
                MyLog.Log("取回签章结果出错(睿拓信):" + ex.Message);
                MessageHelper.instanse.Show("提示", "拍照出错：" + ex.Message, NotificationImage.Error);
            }
        }

        private void BtnPower_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                string result = "";
                // Fetches finished captures from the device; on failure result holds the error
                // text.
                bool rtxResult = mqHelper.RTX_GetScanResult(ref result);
                if (!rtxResult)
                {
                    MessageHelper.instanse.Show("异常", "获取高拍照片异常(睿拓信)：" + result, NotificationImage.Error);
                }
                else
                {
                    // The reply carries code, message and data; only code "200" is treated as
                    // success, and data is then a JSON array of captured files.
                    JObject jArray = JsonConvert.DeserializeObject(result.ToString()) as JObject;
                    string code = (jArray["code"] ?? "").ToString();
                    string message = (jArray["message"] ?? "").ToString();


                    if (code == "200")
                    {
                        string data = (jArray["data"] ?? "").ToString();
                        JArray jdata = JArray.Parse(data);
                        foreach (JToken tok in jdata)
                        {
                            string clmc = (tok["clmc"] ?? "").ToString();
                            string fileBase64 = (tok["fileBase64"] ?? "").ToString();
                            // Each capture gets the next sequence number and a path in the current
                            // material's local folder.
                            string dir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                            string xh = m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();
                            string filePath = m_curPFM.GetFilePath(dir, xh);
                            FileLib.CreateDirectory(filePath);
                            // Text up to the first comma is a data-URI prefix and is cut off so
                            // that only the Base64 payload is decoded.
                            if (fileBase64.IndexOf(",") > -1)
                            {
                                fileBase64 = fileBase64.Trim().Substring(fileBase64.IndexOf(",") + 1);
                            }

                            MemoryStream ms0 = new MemoryStream(Convert.FromBase64String(fileBase64));
                            // FileMode.OpenOrCreate writes over an existing file from its start.
                            FileStream fs0 = new FileStream(filePath, FileMode.OpenOrCreate, FileAccess.Write);
                            byte[] bArr0 = ms0.ToArray();
                            fs0.Write(bArr0, 0, bArr0.Length);
                            fs0.Close();

                            // The new entry is added to ImageList and flagged for upload; OpenPic
                            // then redraws the list, once for each capture.
                            SouthCameraScan.ImageInfo imageInfo = new ImageInfo();
                            imageInfo.CLID = m_strCurSelCLID;
                            imageInfo.FilePath = filePath;
                            imageInfo.XH = Int32.Parse(xh);
                            imageInfo.NeedUpLoad = true;
                            ImageList.Add(imageInfo);
                            OpenPic();
                            MessageHelper.instanse.Show("提示", "照片取回成功", NotificationImage.Tips);
                        }

                    }
                    else
                    {
                        MyLog.Log("高拍设备反馈(睿拓信):" + message);
                        MessageHelper.instanse.Show("提示", "高拍设备反馈(睿拓信)：" + message, NotificationImage.Error);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        private void BtnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            // Deleting from the toolbar goes through the same confirmation and flagging as the
            // editor's delete callback.
            this.DelImages();
        }

        private void BtnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Cleared first so that text from an earlier action is not shown.
            m_strErrorMsg = string.Empty;
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                // On success OpenPic redraws the thumbnails and the pending counts.
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = Cursors.Arrow;
        }

        private void BtnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // Upload-all covers every case and material, not just the selected row.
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
            // A cancelled dialog still counts as success and only redraws the list.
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

        #region 释放资源
        /// <summary>
        /// Given to the node in Loaded; clears the editor and has each manager remove its folder
        /// for the current case.
        /// </summary>
        internal bool Dispose()
        {
            try
            {
                m_aximage.Clear();
                m_lsPFM.ForEach(o => o.DelCurYWScanDir()); // 仅仅删除当前新窗体的存储目录

                return true;
            }
            catch (Exception ex)
            {
                MyLog.Log(ex);
                return false;
            }
        }
        #endregion

        private void BtnLoad_Click(object sender, RoutedEventArgs e)
        {
            this.Cursor = Cursors.Wait;
            // Reloads the material grid from the server; file managers and image lists are left as
            // they are.
            if (!LoadData())
            {
                MessageHelper.instanse.Error("刷新", m_strErrorMsg);
            }
            this.Cursor = Cursors.Arrow;
        }
    }
}
