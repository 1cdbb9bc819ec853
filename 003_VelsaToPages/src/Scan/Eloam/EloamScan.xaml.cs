/*
 * Hosts a document-camera preview and an image editor inside a WPF control, lists scan materials
 * from the business object, and keeps one file manager for each register number (DJBH) found in
 * that list. Loading the control wires the editor callbacks and the ScanWork delegates, starts the
 * camera and builds the managers. Selecting a grid row picks or creates that row's manager,
 * downloads its images once, and shows them. Photos, local files, edits and deletes only flag
 * entries in the manager's image lists. The two upload buttons then send all flagged deletes
 * before the flagged saves through m_cls.YW.
 */
using VelsaTo.Common;
using VelsaTo.Common.Helpers;
using VelsaTo.Common.Models;
using VelsaTo.Notify;
using VelsaTo.Pages.Scan.Work;
using Newtonsoft.Json.Linq;
using PhotoSprite;
using SouthCameraScan;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using eloamComLib;
using System.Windows.Forms;
using DalteTia;
using VelsaTo.Camera;
namespace VelsaTo.Pages.Scan.Eloam
{
    /// <summary>
    /// 扫描控件。用于选择清晰件，并根据清晰件生成对应的扫描件目录。
    /// 当前代码使用EloamView控件。
    /// </summary>
    public partial class EloamScan : System.Windows.Controls.UserControl
    { 

        #region  Properties 

        /// <summary>
        /// 共享接口
        /// </summary>
        public ScanWork Node
        {
            // Write-only: the value goes into m_cls, which UserControl_Loaded dereferences at
            // once. If Node is still unset when the control loads, the resulting exception is
            // caught there and shown as a warning, and setup does not finish.
            set
            {
                m_cls = value;
            }
        }
        public int KeyID;

        #region Private
        /// <summary>
        /// Holds the last failure text from the upload, download and local-file helpers. Button
        /// handlers clear it before the call and show it when the call returns false.
        /// </summary>
        private string m_strErrorMsg = string.Empty;
        /// <summary>
        /// Holds one manager per distinct DJBH. It is filled in InitBusiness and grown in
        /// OpenAndShowCLID. HasFileNotUpload, UploadAllImages and Dispose walk the whole list,
        /// while the other actions use only m_curPFM.
        /// </summary>
        private List<SouthCameraScan.LocalPathFileManageWPF> m_lsPFM = new List<SouthCameraScan.LocalPathFileManageWPF>();
        //当前文件管理对象
        private SouthCameraScan.LocalPathFileManageWPF m_curPFM = null;
        //当前登记编号
        public string DJBH = "";
        //所有登记列表
        public List<string> DJBHList = new List<string>();
        //业务库类
        ScanWork m_cls = null;
        /// <summary>
        /// Material table returned by GetSJCL; its DJBH column decides which managers are built.
        /// </summary>
        private DataTable m_dtData;
        private DataTable m_dtBackUp;
        /// <summary>
        /// SetIndexValue moves the current grid index into m_iLastSelIndex before it stores the new
        /// one. -1 means no row has been chosen yet.
        /// </summary>
        private int m_iCurSelIndex = -1;
        private int m_iLastSelIndex = -1;
        //当前选中图片的序号
        private int m_iCurSelPageIndex = 1;
        /// <summary>
        /// CLID of the opened row. It is the key into a manager's image dictionary and the material
        /// passed to the editor, to deletes and to new photos.
        /// </summary>
        private string m_strCurSelCLID = string.Empty;
        /// <summary>
        /// Joined with the CLID as "SJMC_CLID" to name the local and download folders of a
        /// material.
        /// </summary>
        private string m_strCurSelSJMC = "";
        /// <summary>
        /// Taken from the YS column only when that cell is non-empty; otherwise the previous value
        /// stays.
        /// </summary>
        private int m_iCurSelCLYS = 0;  //序号

        /// <summary>
        /// 所选扫描件的图片列表
        /// </summary>
        public List<ImageInfo> ImageList = new List<ImageInfo>();

        /// <summary>
        /// Editor shown on the second tab. Its save and delete callbacks come back into
        /// ImageEndEdit and DelImages.
        /// </summary>
        public ImgSprite m_aximage = new ImgSprite();
        #endregion
        /// <summary>
        /// Camera wrapper; its eloamView is placed into CameraHost the first time the control
        /// loads.
        /// </summary>
        private ScanCamera_Eloam camera = new ScanCamera_Eloam();
        /// <summary>
        /// Set only after the whole Loaded setup succeeds. A later Loaded event then returns at
        /// once, while a failed setup runs again on the next Loaded.
        /// </summary>
        private bool isLoad = false;
        #endregion  

        #region 事件处理 
        public EloamScan()
        {
            InitializeComponent();

            // Clicking an image in the list switches to the viewer tab and opens that file, as
            // described in m_imgList_CellClick.
            m_imgList.ItemClick += m_imgList_CellClick;

        }
        /// <summary>
        /// The last opened CLID and DJBH pair. OpenAndShowCLID returns early when the selected row
        /// matches both, so clicking another cell of the same row neither downloads nor reloads
        /// anything.
        /// </summary>
        private string m_strPreCLID = string.Empty;
        private string m_strPreDJBH = string.Empty;
        private int m_iLastImageIndex = -1;
        /// <summary>
        /// The order matters here. The view is hosted between BeginInit and EndInit, and only after
        /// that do the camera and the business data initialise. The ScanWork delegates are assigned
        /// before InitBusiness, so the owner can ask about pending uploads and request cleanup.
        /// </summary>
        private void UserControl_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            try
            {
                if (isLoad) return;
                camera.eloamView.BeginInit();
                this.CameraHost.Child = camera.eloamView;
                camera.eloamView.EndInit();
                camera.eloamView.SetBkColor(camera.RGB(244, 244, 244));
                this.ImgSpriteHost.Child = m_aximage;
                m_aximage.New();
                //注册完成编辑保存事件
                m_aximage.AfterImageSaved = new PhotoSprite.ImgSprite.ImageSavedHandler(this.ImageEndEdit);
                // 注册删除图像事件
                m_aximage.ImageDelete = new PhotoSprite.ImgSprite.ImageDeleteHandler(this.DelImages);
                m_cls.CheckUpload = HasFileNotUpload;
                m_cls.Dispose = Dispose;
                camera.Init();
                InitBusiness();
                isLoad = true;
            }
            catch (Exception ex)
            {
                // A COMException from the camera library gets a message asking the user to check
                // the driver installation; any other exception shows only its message. In both
                // cases isLoad stays false.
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
        #endregion

        #region 成员方法
        /// <summary>
        /// 编辑图片后回退的动作
        /// </summary>
        /// <param name="strFileName"></param>
        /// <returns></returns>
        private bool ImageEndEdit(string strFileName, string preCLID)
        {
            // preCLID is passed by the editor and falls back to the current CLID when it is empty.
            // For example, an empty preCLID with current CLID "12" searches the image list of
            // material "12".
            ImageInfo imageInfo = m_curPFM.GetImageInfoByPath(string.IsNullOrEmpty(preCLID) ? m_strCurSelCLID : preCLID, strFileName);
            // For a file the manager does not treat as new, the edited copy is moved under the
            // manager's local path for the same file name. The entry is repointed to it and the
            // original file is removed. Every edited entry is then flagged for upload, reselected
            // and redisplayed.
            if (!m_curPFM.IsNew(strFileName))
            {
                //修改文件名，文件名设置为XH，方便排序
                string tmpFilePath = Path.Combine(Path.GetDirectoryName(m_curPFM.GetLocalFilePath(Path.GetFileName(strFileName))), Path.GetFileName(strFileName));
                FileLib.CopyFile(strFileName, tmpFilePath, true);
                imageInfo.FilePath = tmpFilePath;
                FileLib.DeleteFile(strFileName);
            }
            imageInfo.NeedUpLoad = true;
            this.m_imgList.SelectedFileName = imageInfo.FilePath;
            OpenPic();
            return true;
        }

        /// <summary>
        /// 设置过代扫描件的数据清单
        /// </summary>
        /// <param name="oValue"></param>
        public void SetArgs(object[] oValue)
        {
            // Expects the layout [DataTable, LocalPathFileManageWPF]. It makes the given manager
            // current and gives its DJBH to the editor.
            m_dtData = oValue[0] as DataTable;
            m_curPFM = oValue[1] as LocalPathFileManageWPF;
            m_curPFM.FileType = "jpg";
            m_aximage.DJBH = m_curPFM.DJBH;
            m_aximage.Type = "SCAN";
        }

        /// <summary>
        /// 初始化扫描件材料分类的查看器
        /// </summary>
        private void InitBusiness()
        {
            // LoadData fills m_dtData, and SetNavigatorState then derives DJBHList from it, so
            // this order is required.
            LoadData();
            //设置导航条
            //非全部的登记在同一个目录里
            SetNavigatorState();
            if (DJBHList.Count > 0)
            {
                //当前登记个编号和文件管理类匹配
                DJBHList.ForEach(o => m_lsPFM.Add(new LocalPathFileManageWPF(o)));
                // Each SetArgs call replaces m_curPFM and the editor's DJBH. After the loop, the
                // last manager stays current until a row is opened.
                foreach (var pfm in m_lsPFM)
                {
                    SetArgs(new object[] { m_dtData, pfm });
                }
            }
        }

        /// <summary>
        /// 设置导航条导航状态
        /// </summary>
        private void SetNavigatorState()
        {
            // With no table or no rows, DJBHList keeps whatever it held before.
            if (m_dtData == null || m_dtData.Rows.Count == 0) return;
            string strValue = string.Empty;
            List<string> lst = new List<string>();
            // Collects distinct DJBH values in row order. For example, rows A, A, B give DJBHList
            // = [A, B].
            foreach (DataRow curRow in m_dtData.Rows)
            {
                strValue = curRow["DJBH"].ToString();
                if (!lst.Contains(strValue))
                {
                    lst.Add(strValue);
                }
            }
            // DJBHList is replaced rather than extended, so a reload does not duplicate entries.
            DJBHList.Clear();
            DJBHList.AddRange(lst);
            if (lst.Count < 2) return;
            lst.Insert(0, "全部");
        }

        /// <summary>
        /// 删除上传列表图片前的事件
        /// </summary>
        private bool DelImages()
        {
            // Cancel is the default button, and declining returns false without touching anything.
            if (System.Windows.Forms.MessageBox.Show("是否删除当前图片？", "提示",
                System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Question,
                System.Windows.Forms.MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    int iCount = m_imgList.CellsCount;
                    if (0 == iCount)
                    {
                        MessageHelper.instanse.Info("提示", "当前图形列表为空，无需执行删除操作");
                        return false;
                    }
                    string strFileName = string.Empty;
                    ImageInfo imgInfo = null;
                    // Each selected path is looked up under the current CLID and only flagged
                    // (DeleteFlag and NeedUpLoad). The file and the entry stay in place until an
                    // upload sends the delete.
                    string[] strFilePaths = m_imgList.SelectedFileNames;
                    if (strFilePaths == null || strFilePaths.Length == 0)
                    {
                        MessageHelper.instanse.Info("提示", "请在图片列表选择要删除的图片");
                        return false;
                    }
                    foreach (var item in strFilePaths)
                    {
                        imgInfo = m_curPFM.GetImageInfoByPath(m_strCurSelCLID, item);
                        imgInfo.DeleteFlag = true;
                        imgInfo.NeedUpLoad = true;
                    }
                    // Clearing the selection makes OpenPic show an empty editor instead of the
                    // deleted picture.
                    this.m_imgList.SelectedFileName = "";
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
            {
                return false;
            }

        }

        /// <summary>
        /// 打开并显示材料
        /// </summary>
        private void OpenAndShowCLID()
        {
            DataRowView dataRowView;
            // Nothing happens unless a row is selected and a current cell exists, which skips
            // intermediate selection-change events.
            if (dgSJCL.SelectedIndex >= 0 && dgSJCL.CurrentCell != null)
            {
                dataRowView = dgSJCL.SelectedItem as DataRowView;
            }
            else
            {
                return;
            }
            string strCLID = dataRowView["CLID"].ToString();
            string strDJBH = dataRowView["DJBH"].ToString();
            string strSJMC = dataRowView["SJMC"].ToString();
            // Same-row guard; see m_strPreCLID.
            if (m_strPreCLID.Equals(strCLID) && m_strPreDJBH.Equals(strDJBH)) { return; }
            string strYS = dataRowView["YS"].ToString();
            // The manager is matched on the row's register number; a row whose DJBH has no manager
            // yet gets a new one.
            m_curPFM = m_lsPFM.Find(o => o.DJBH == strDJBH); ;
            if (m_curPFM == null)
            {
                m_curPFM = new LocalPathFileManageWPF(strDJBH);
                m_lsPFM.Add(m_curPFM);
                SetArgs(new object[] { m_dtData, m_curPFM });
            }
            // A failed download only shows an error; the material is still opened with whatever
            // images the manager already holds.
            bool bResults = DownLoadImages(strDJBH, strCLID, strSJMC);
            if (!bResults)
            {
                MessageHelper.instanse.Error("错误", m_strErrorMsg);
            }
            m_curPFM.CLID = strCLID;
            m_strPreCLID = strCLID;
            // The array follows SetIndexValue's layout [grid index, CLID, YS, SJMC]. That call
            // loads the material's image list and displays it.
            SetIndexValue(new object[] { dgSJCL.SelectedIndex, strCLID, strYS, strSJMC });
            m_strPreDJBH = strDJBH;
            // Re-enables the toolbar, which RefrashData or LoadData may have disabled.
            ScanEnable(true);
        }

        /// <summary>
        /// 切换材料之前的方法
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgSJCL_SelectedCellsChanged_1(object sender, System.Windows.Controls.SelectedCellsChangedEventArgs e)
        {
            // Opening a row can download files, so the wait cursor covers the whole call.
            this.Cursor = System.Windows.Input.Cursors.Wait;
            OpenAndShowCLID();
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// 设置当前材料号和序号
        /// </summary>
        /// <param name="oValue"></param>
        public void SetIndexValue(object[] oValue)
        {
            // Keeps the previous grid index before recording the new one.
            m_iLastSelIndex = m_iCurSelIndex;
            m_iCurSelIndex = Convert.ToInt32(oValue[0]);
            m_strCurSelCLID = oValue[1].ToString();
            m_curPFM.CLID = m_strCurSelCLID;
            m_strCurSelSJMC = oValue[3].ToString();
            string strValue = oValue[2].ToString();
            if (!string.IsNullOrEmpty(strValue)) m_iCurSelCLYS = Convert.ToInt32(oValue[2]);
            // Replaces ImageList with the manager's list for this CLID, so the thumbnails and
            // pending counts shown next belong to the chosen material.
            ImageList = m_curPFM.GetImageList(m_strCurSelCLID);
            this.m_imgList.SelectedFileName = "";
            OpenPic();

        }

        /// <summary>
        /// 打开图片到扫描件编辑区
        /// </summary>
        private bool OpenPic()
        {
            try
            {
                // Refreshes the thumbnail list and the pending label first; the editor is updated
                // only when the viewer tab (index 1) is active.
                string strFileDir = m_curPFM.GetCurSLCLDir(m_strCurSelCLID);
                AddNavigate(strFileDir);
                if ((tabCamAndView.SelectedIndex == 1))
                {
                    if (m_imgList.CellsCount > 0)
                    {
                        // Opens the selected file when one is selected, and otherwise resets the
                        // editor to an empty image.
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
                // Failures are reported here and turned into false; no exception leaves this
                // method.
                MessageHelper.instanse.Show("异常", "打开图片失败：" + e.Message, NotificationImage.Error);
                return false;
            }
        }

        /// <summary>
        /// 设置图片列表和导航条
        /// </summary>
        /// <param name="strFileDir"></param>
        public void AddNavigate(string strFileDir)
        {
            // Refills the thumbnail control from ImageList. An empty ImageList leaves
            // lblDiscription unchanged, so the label can still show the previous material's
            // counts.
            this.m_imgList.AddFiles(this.ImageList);
            if (this.ImageList.Count > 0)
            {
                int addCount = 0, deleteCount = 0;
                // Only flagged entries are counted, and flagged deletes are counted apart from
                // flagged adds. For example, three flagged entries with one DeleteFlag give
                // "2张待传,1张待删".
                foreach (var item in this.ImageList)
                {
                    if (item.NeedUpLoad)
                    {
                        if (item.DeleteFlag)
                            deleteCount++;
                        else
                            addCount++;
                    }
                }

                if (addCount > 0 || deleteCount > 0)
                    lblDiscription.Text = string.Format("{0}张待传,{1}张待删", addCount, deleteCount);
                else
                    lblDiscription.Text = "";
            }
        }

        /// <summary>
        /// Handed to ScanWork.CheckUpload. It returns true at the first flagged entry in any
        /// material of any manager, and pending deletes count as well.
        /// </summary>
        public bool HasFileNotUpload()
        {
            foreach (var pfm in m_lsPFM)
            {
                Dictionary<string, List<ImageInfo>> imagelist = pfm.DicImageList;
                List<ImageInfo> lst = new List<ImageInfo>();
                foreach (var kv in imagelist)
                {
                    lst = kv.Value;
                    foreach (var item in lst)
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
        /// 上传文件到WebService
        /// </summary>
        private bool UploadAllImages()
        {
            try
            {
                // Stops before any service call when the back-end reports access as forbidden.
                if (m_cls.IsForbidden())
                {
                    m_strErrorMsg = "您无权访问后台服务。请登陆或者重连。";
                    return false;
                }
                string strErrorMsg = string.Empty;
                foreach (var pfm in m_lsPFM)
                {
                    Dictionary<string, List<ImageInfo>> imagelist = pfm.DicImageList;
                    List<ImageInfo> lst = new List<ImageInfo>();
                    foreach (var kv in imagelist)
                    {
                        lst = kv.Value;
                        //删除
                        for (int i = lst.Count - 1; i >= 0; i--)
                        {
                            if (lst[i].NeedUpLoad && lst[i].DeleteFlag)
                            {
                                // As in the single-material upload, a page with no IMGID is
                                // deleted by file name; a page whose delete returns false stays
                                // in the list, still flagged, and its failure is collected.
                                string strFileName = Path.GetFileName(lst[i].FilePath);
                                bool bDeleted = string.IsNullOrEmpty(lst[i].IMGID)
                                    ? m_cls.YW.DelFileImageWithFileName(pfm.DJBH, lst[i].CLID, strFileName)
                                    : m_cls.YW.DelFileImageWithImgid(lst[i].IMGID);
                                if (bDeleted)
                                {
                                    lst.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                        }
                        // Upload pass: any page still flagged NeedUpLoad here is not a pending
                        // delete whose call succeeded, since those were removed above; pages
                        // whose delete failed are skipped.
                        for (int i = lst.Count - 1; i >= 0; i--)
                        {
                            if (lst[i].NeedUpLoad && !lst[i].DeleteFlag)
                            {
                                // A successful save clears the flag and moves the entry into the
                                // download area. A failed save keeps the flag and adds a line to
                                // the collected errors.
                                if (m_cls.YW.SaveFileImageWithFile(lst[i]))
                                {
                                    lst[i].NeedUpLoad = false;
                                    DirectoryInfo dir = new DirectoryInfo(Path.GetDirectoryName(lst[i].FilePath));
                                    // The entry's CLID is swapped for the name of the folder two
                                    // levels above the file, only for the MoveImageInfo2Download
                                    // call, and is then restored. For example, for ...\P\Q\3.jpg
                                    // the name passed is "P". UploadSelectedImages passes the
                                    // entry unchanged.
                                    string tmpCLID = lst[i].CLID;
                                    lst[i].CLID = dir.Parent.Name;
                                    pfm.MoveImageInfo2Download(lst[i]);
                                    lst[i].CLID = tmpCLID;
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + Path.GetFileName(lst[i].FilePath) + "]上传出错。";
                                }
                            }
                        }
                    }
                }
                m_imgList.SelectedFileName = "";
                // Errors from all managers and materials are joined into one message, and any
                // single failure makes the result false.
                if (!string.IsNullOrEmpty(strErrorMsg))
                {
                    m_strErrorMsg = strErrorMsg;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                // An exception stops the remaining uploads; entries already sent keep their
                // cleared flags.
                m_strErrorMsg = "文件上传出现异常->" + ex.Message;
                MyLog.Log("文件上传出现异常", ex);
                return false;
            }
        }

        /// <summary>
        /// 上传当前材料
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
                // Only the current manager is used, which is the manager of the last opened row
                // (or the last one built before any row was opened).
                Dictionary<string, List<ImageInfo>> imagelist = m_curPFM.DicImageList;
                string strDJBH = m_curPFM.DJBH;
                // A material with no image list sends nothing and ends with an empty message and a
                // true result.
                if (imagelist.ContainsKey(strCLID))
                {
                    List<ImageInfo> lst = imagelist[strCLID];
                    string strFileName = string.Empty;
                    //删除
                    for (int i = lst.Count - 1; i >= 0; i--)
                    {
                        if (lst[i].NeedUpLoad && lst[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(lst[i].FilePath);
                            if (string.IsNullOrEmpty(lst[i].IMGID))
                            {
                                if (m_cls.YW.DelFileImageWithFileName(strDJBH, lst[i].CLID, strFileName))
                                {
                                    lst.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }
                            else
                            {
                                if (m_cls.YW.DelFileImageWithImgid(lst[i].IMGID))
                                {
                                    lst.RemoveAt(i);
                                }
                                else
                                {
                                    strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]删除出错。";
                                }
                            }

                        }
                    }
                    // A page whose delete failed still has DeleteFlag, so this pass skips it.
                    for (int i = lst.Count - 1; i >= 0; i--)
                    {
                        if (lst[i].NeedUpLoad && !lst[i].DeleteFlag)
                        {
                            strFileName = Path.GetFileName(lst[i].FilePath);
                            if (m_cls.YW.SaveFileImageWithFile(lst[i]))
                            {
                                lst[i].NeedUpLoad = false;
                                m_curPFM.MoveImageInfo2Download(lst[i]);
                            }
                            else
                            {
                                strErrorMsg += Environment.NewLine + "文件[" + strFileName + "]上传出错。";
                            }
                        }
                    }
                }
                // Returns false when some files failed, so the caller shows the per-file errors
                // kept in m_strErrorMsg.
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
        /// 下载扫描件
        /// </summary>
        /// <returns></returns>
        private bool DownLoadImages(string strDJBH, string strCLID, string strSJMC)
        {
            try
            {
                // The material's download folder is named "SJMC_CLID". If it already exists, the
                // material counts as downloaded and neither the service nor the dictionary is
                // touched.
                string strDownLoadFilePath = m_curPFM.GetDownLoadFileDir(strSJMC + "_" + strCLID);
                if (Directory.Exists(strDownLoadFilePath))
                {
                    return true;
                }
                // The service is queried with the current manager's DJBH. A null result means
                // failure, and the service's own error text becomes m_strErrorMsg.
                List<ImageInfo> lst = m_cls.YW.GetFileImages(strDownLoadFilePath, m_curPFM.DJBH, strCLID);
                if (lst != null)
                {
                    if (lst.Count > 0)
                    {
                        // Downloaded entries are appended when the CLID already has a list;
                        // otherwise the returned list becomes the CLID's list. An empty result
                        // adds nothing and still returns true.
                        if (m_curPFM.DicImageList.ContainsKey(strCLID))
                        {
                            m_curPFM.DicImageList[strCLID].AddRange(lst);
                        }
                        else
                        {
                            m_curPFM.DicImageList[strCLID] = lst;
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
        /// 显示指定图像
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
                DataRowView dataRowView = dgSJCL.SelectedItem as DataRowView;
                // DataTable column lookup ignores case here, so "clid" and "djbh" read the same
                // columns as "CLID" and "DJBH" elsewhere.
                string strCLID = dataRowView["clid"].ToString();
                string strDJBH = dataRowView["djbh"].ToString();
                if (string.IsNullOrEmpty(strCLID))
                {
                    m_strErrorMsg = "未能获取当前的扫描件的材料ID。";
                    return false;
                }
                CommonSetting cs = MySetting.Get<CommonSetting>(new CommonSetting());
                OpenFileDialog openFileDialog = new OpenFileDialog();
                // Starts in the folder remembered from the last import, or in My Pictures when
                // none is saved.
                openFileDialog.InitialDirectory = string.IsNullOrEmpty(cs.LastUploadFilePath) ? System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyPictures) : cs.LastUploadFilePath;
                openFileDialog.Filter = "所有图文文件(*.jpg,*.bmp,*.png,*.pdf)|*.jpg;*.bmp;*.png;*.pdf";
                openFileDialog.Multiselect = true;//该值确定是否可以选择多个文件
                openFileDialog.FilterIndex = 1;
                // Cancelling the dialog changes nothing and still returns true, so the caller just
                // redraws.
                if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    string[] strPaths = openFileDialog.FileNames;
                    string strLocalPath = string.Empty;
                    string strFilePath = string.Empty;
                    List<ImageInfo> lsInfo = m_curPFM.GetImageList(strCLID);
                    for (int i = 0; i < strPaths.Length; i++)
                    {
                        // The sequence number is requested again for each file, after the previous
                        // file's entry has been added to the list.
                        int xh = m_curPFM.GetMaxXH(strCLID);
                        strLocalPath = strPaths[i];
                        // The copy is named by its sequence number and keeps the original
                        // extension. For example, number 4 with photo.png becomes 4.png in the
                        // "SJMC_CLID" local folder. The SJMC comes from the opened row, while the
                        // CLID comes from the selected row.
                        strFilePath = Path.Combine(m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + strCLID), xh.ToString() + Path.GetExtension(strLocalPath));
                        FileLib.CopyFile(strLocalPath, strFilePath, true);
                        ImageInfo info = new ImageInfo();
                        info.DJBH = strDJBH;
                        info.CLID = strCLID;
                        info.FilePath = strFilePath;
                        info.XH = xh;
                        info.NeedUpLoad = true;
                        lsInfo.Add(info);
                    }
                    // FileName is the first chosen file, so its folder becomes the next starting
                    // folder.
                    cs.LastUploadFilePath = Path.GetDirectoryName(openFileDialog.FileName);
                    MySetting.Save<CommonSetting>(cs);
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
        #region  图片列表控件事件
        /// <summary>
        /// 单击单元格处理
        /// </summary>
        private void m_imgList_CellClick()
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            // Switches to the viewer tab first, so the picture opens in the visible editor.
            this.tabCamAndView.SelectedIndex = 1;
            //生成预览大图
            //设置当前列
            int iSelCell = m_imgList.SelectedIndex;
            string strImgFile = m_imgList.SelectedFileName;
            string ImgLX = MyIO.GetPostfixStr(strImgFile).ToLower();
            // PDF entries are not opened in the editor; the warning points to the delete button as
            // the way to remove them.
            if (ImgLX == ".pdf")
            {
                MessageHelper.instanse.Warning("提示", "pdf文件暂时无法查看，如要删除请选择后点击左边删除图片进行删除。");
            }
            else
            {
                m_aximage.OpenPic(strImgFile, m_strCurSelCLID);
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private bool LoadData()
        {
            try
            {
                // If this throws, the exception is handled below and the toolbar is disabled.
                RefrashData();
                //设置表单引用主键为CLID                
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

        /// <summary>
        /// 扫描开关
        /// </summary>
        /// <param name="bEnable"></param>
        private void ScanEnable(bool bEnable)
        {
            //启用关闭工具栏按钮(提取方法)
            toolBar_Menu.IsEnabled = bEnable;
        }

        /// <summary>
        /// 刷新数据
        /// </summary>
        private bool RefrashData()
        {
            // Replaces the grid source with a fresh view from the service and keeps a copy of its
            // table.
            DataView dv = m_cls.YW.GetSJCL();
            m_dtData = dv.Table;
            m_dtBackUp = m_dtData.Copy();
            dgSJCL.ItemsSource = dv;
            // An empty list disables the toolbar; it is enabled again only when a row is opened.
            if (m_dtData == null || m_dtData.Rows.Count == 0)
            {
                ScanEnable(false);
            }
            return true;
        }
        #endregion
        #endregion

        #region 高拍仪操作函数
        /// <summary>
        /// 打开摄相头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnPower_Click(object sender, RoutedEventArgs e)
        {
            // Both camera actions below go straight to the wrapper; any failure handling lives
            // there.
            camera.Power();
        }

        /// <summary>
        /// 拍照
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnTakePhoto_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                // Without a connected camera the user is told to switch it on, and no file is
                // created.
                if (!camera.isConnected)
                {
                    MessageHelper.instanse.Info("提示", "请先打开摄像头再拍照！");
                    return;
                }
                // The photo path is built from the "SJMC_CLID" local folder and the next sequence
                // number, so photos and imported files share one numbering per material.
                string fileDir = m_curPFM.GetLocalFileDir(m_strCurSelSJMC + "_" + m_strCurSelCLID);
                string xh = m_curPFM.GetMaxXH(m_strCurSelCLID).ToString();
                string strImagePath = m_curPFM.GetFilePath(fileDir, xh);
                FileLib.CreateDirectory(strImagePath);
                bool bResult = camera.TakePhoto(strImagePath);

                // A failed capture returns silently; no entry is added.
                if (bResult == false)
                {
                    return;
                }
                ImageInfo info = new ImageInfo();
                info.CLID = m_strCurSelCLID;
                info.FilePath = strImagePath;
                info.XH = int.Parse(xh);
                info.NeedUpLoad = true;
                // The entry goes into ImageList, the list shown for the current material, and
                // OpenPic then refreshes the thumbnails and counts.
                this.ImageList.Add(info);
                OpenPic();

            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Show("异常", "拍照出现异常：" + ex.Message, NotificationImage.Error);
            }
        }

        /// <summary>
        /// 重启摄像头
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnReload_Click(object sender, RoutedEventArgs e)
        {
            camera.Restart(null);
        }

        /// <summary>
        /// 切换扫描模式
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnSwitch_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                this.Cursor = System.Windows.Input.Cursors.Wait;
                // The button stays disabled while switching so it cannot be clicked again. Both
                // the success path and the error path restore it and the cursor.
                btnSwitch.IsEnabled = false;
                camera.Switch();
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
            catch (Exception ex)
            {
                MessageHelper.instanse.Error("错误", ex.Message);
                MyLog.Log("[错误]:切换良田摄像头异常", ex);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
                btnSwitch.IsEnabled = true;
            }
        }

        /// <summary>
        /// 删除图像
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnDeleteImg_Click(object sender, RoutedEventArgs e)
        {
            // The return value is not needed here, since DelImages already reports every outcome
            // to the user.
            DelImages();
        }
        #endregion
        #region 按钮事件处理函数
        /// <summary>
        /// 上传扫描件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnUploadSelected_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // m_strErrorMsg is cleared first so that only this call's errors are shown. A
            // successful upload redraws, which updates the pending counts.
            if (!UploadSelectedImages())
            {
                MessageHelper.instanse.Info("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "当前材料上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void btnUploadALL_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // The same flow as the single-material upload, but across every manager, with errors
            // shown as an error notice.
            if (!UploadAllImages())
            {
                MessageHelper.instanse.Error("上传", m_strErrorMsg);
            }
            else
            {
                OpenPic();
                MessageHelper.instanse.Info("扫描", "全部上传完成");
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// 打开本地图片文件
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOpenLocal_Click_1(object sender, RoutedEventArgs e)
        {
            this.Cursor = System.Windows.Input.Cursors.Wait;
            m_strErrorMsg = string.Empty;
            // On success the thumbnails are redrawn so that imported files and their pending count
            // appear.
            if (!OpenLocalFile())
            {
                MessageHelper.instanse.Error("打开本地", m_strErrorMsg);
            }
            else
            {
                OpenPic();
            }
            this.Cursor = System.Windows.Input.Cursors.Arrow;
        }

        private void btnProperty_Click(object sender, RoutedEventArgs e)
        {
            camera.ShowProperty();
        }

        private void btnSetting_Click(object sender, RoutedEventArgs e)
        {
            // With no device attached, the configuration form is not opened.
            eloamComLib.EloamDevice[] eloamDevice = (eloamComLib.EloamDevice[])camera.GetVideoDevices();
            if (eloamDevice.Length == 0)
            {
                MessageHelper.instanse.Info("提示", "请先连接高拍仪设备！");
                return;
            }
            FormConfig_Eloam fa = new FormConfig_Eloam();
            fa.eloamDevice = eloamDevice;
            fa.ShowDialog();
        }

        /// <summary>
        /// Assigned to ScanWork.Dispose in UserControl_Loaded. The camera is closed before it is
        /// disposed, then the editor is cleared and each manager runs DelCurYWScanDir. Any
        /// exception is logged and turned into false.
        /// </summary>
        internal bool Dispose()
        {
            try
            {
                camera.Close();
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

        #endregion

        #region 以下部分为手动添加的代码

        /// <summary>
        /// Reloads only the material grid; the managers built at startup and the pending flags are
        /// left as they are.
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

        #endregion

        /// <summary>
        /// The button's Tag stores the last state set. A Tag of "2" switches the view to state 1;
        /// any other Tag, including null, switches it to state 2. Nothing happens while the camera
        /// is disconnected.
        /// </summary>
        private void btnSelected_Click(object sender, RoutedEventArgs e)
        {
            if (camera.IsConnected())
            {
                if (btnSelected.Tag?.ToString() == "2")
                {
                    camera.eloamView.SetState(1);
                    btnSelected.Tag = "1";
                }
                else
                {
                    camera.eloamView.SetState(2);
                    btnSelected.Tag = "2";
                }
            }
        }
    }
}
