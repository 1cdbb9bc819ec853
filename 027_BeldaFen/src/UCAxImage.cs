/*
 * Hosts an image ActiveX control inside a scrolling panel and lets the user mirror, flip, rotate,
 * deskew, crop, adjust brightness and contrast, zoom and pan a picture. OpenPic copies the chosen
 * file to a temp working copy and loads that copy, so edits change the control's image and the
 * copy, and the original file is overwritten only when Save copies the working copy back. Zoom
 * works by resizing and centring the control from pixel sizes read from disk through
 * m_strCurImagePath, so that path and m_b90Angle must agree with what the control shows. With undo
 * enabled, DoEdit saves each edit as a temp snapshot in a bounded queue, and undo or redo reload
 * one of those files. The panel's mouse handlers read m_strCMD, set by the tool buttons, to choose
 * between drawing a deskew line, drawing a crop box, or dragging the scroll position.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

using static DalteTia.LogModule;
using DalteTia;

namespace BeldaFen
{
    public partial class UCAxImage : UserControl
    {
        /// <summary>
        /// Filled by the failing method before it returns false; callers read it afterwards to log
        /// or show the error.
        /// </summary>
        public YWMessage LastError
        {
            get
            {
                return m_LastError;
            }
        }

        /// <summary>
        /// Read from the shared config once, when the control is constructed; SetImageListBtn
        /// applies it as the sidebar column width.
        /// </summary>
        private int IMAGE_LIST_WIDTH = IMG_Config.instance.SideBarWidth;
        /// <summary>
        /// Caps the snapshot queue at 5 files, so at most 4 undo steps back from the newest edit.
        /// </summary>
        private const int MAX_QUEUE_COUNT = 5;//承担重做与撤销能力操作总次数

        /// <summary>
        /// Type of OnFinishEdit, which the leave button invokes.
        /// </summary>
        public delegate bool FinishEditHandler();

        /// <summary>
        /// Type of AfterImageSaved; it receives the original file path once the working copy has
        /// been copied over it.
        /// </summary>
        public delegate bool ImageSavedHandler(string strFileName);

        #region 构造函数
        /// <summary>
        /// The designer builds the layout first; the Disposed hook is attached so snapshot files
        /// are removed when the control goes away.
        /// </summary>
        public UCAxImage()
        {
            InitializeComponent();
            this.Disposed += new EventHandler(UCAxImage_Disposed);

            // Stretch is set before any image loads, so the display is governed by the Width and
            // Height that FitImgByFactor assigns to the control.
            m_aximg.Stretch = true;

            // Field initializers run before this body, so both buttons follow the initial value of
            // m_bEnableUndo.
            toolBtnUndo.Visible = m_bEnableUndo;
            toolBtnRedo.Visible = m_bEnableUndo;
        }

        /// <summary>
        /// Deletes every snapshot file still held in the undo queue, then empties the queue and
        /// resets the index, so a second call finds nothing to delete.
        /// </summary>
        void UCAxImage_Disposed(object sender, EventArgs e)
        {
            if (m_Images != null && m_Images.Count > 0)
            {
                string[] arr = m_Images.ToArray();
                foreach (string strPath in arr)
                {
                    if (File.Exists(strPath))
                        File.Delete(strPath);
                }
                m_Images = new Queue<string>();
                m_iCurImageIndex = -1;
            }
        }

        /// <summary>
        /// toolBtnShowSider has CheckOnClick but is not checked in the designer, so this call
        /// collapses the sidebar column at load; the strip holding that button is then hidden.
        /// </summary>
        private void UCAxImage_Load(object sender, EventArgs e)
        {
            toolBtnShowSider_Click(null, null);
            toolStripConfig.Visible = false;
        }
        #endregion

        #region  内部变量
        /// <summary>
        /// Shared error slot written by every catch block and by DoSave.
        /// </summary>
        private YWMessage m_LastError;//最后一次出错信息

        /// <summary>
        /// Path of the file the caller opened; only toolBtnSave_Click writes back to it.
        /// </summary>
        private string m_strFileName = string.Empty;//主文件且当前文件
        /// <summary>
        /// Temp copy that the control loads and edits; saved over when undo is off, then copied to
        /// m_strFileName on Save.
        /// </summary>
        private string m_strTmpFileName = string.Empty;//缓冲图片路径

        /// <summary>
        /// File whose pixel size the zoom code reads: the working copy, or the current snapshot
        /// when undo is on.
        /// </summary>
        private string m_strCurImagePath = string.Empty;//当前图片路径 
        /// <summary>
        /// Multiplier from image pixels to control pixels; 1 shows the image at its own size.
        /// </summary>
        private double m_dFactor = 1;//等比例缩放因子

        /// <summary>
        /// Format code returned by StringToFormat for the opened file's extension, reused whenever
        /// the working copy is saved.
        /// </summary>
        private int m_ImgFormat = 0;//图片格式

        private bool m_bIsGray = false;//图像灰度状态，true 表示灰色

        private bool m_bEnableUndo = false;//启用撤销/重做功能
        /// <summary>
        /// Toggled by each quarter turn and cleared after the working copy is saved; when undo is
        /// off, the zoom code swaps width and height while it is true.
        /// </summary>
        private bool m_b90Angle = false;//是否需要向左或向右旋转90度

        /// <summary>
        /// Backing field for ShowLeave.
        /// </summary>
        private bool bShowLeave = false;//右键快捷菜单离开项是否显示

        /// <summary>
        /// 编辑完成事件，跳转到别的页面
        /// </summary>
        public FinishEditHandler OnFinishEdit = null;

        /// <summary>
        /// 图片替换成功事件，目标图片已经改变
        /// </summary>
        public ImageSavedHandler AfterImageSaved = null;

        #region 绘制线条

        /// <summary>
        /// Current mouse mode: empty for pointer, or one of the three mode strings compared in the
        /// mouse handlers, which must match those strings exactly.
        /// </summary>
        private string m_strCMD = string.Empty;
        /// <summary>
        /// Set and cleared by MouseDown and MouseUp; panning only scrolls while it is true.
        /// </summary>
        private bool m_bIsMouseDown = false;

        /// <summary>
        /// Panel point of the first click of a line or box, or where a pan drag began.
        /// </summary>
        private Point m_StartPoint = Point.Empty;
        private Point m_EndPoint = Point.Empty;
        private Point m_CurPoint = Point.Empty;
        /// <summary>
        /// Colour used for the rubber-band line and box.
        /// </summary>
        private Pen m_dpen = Pens.Red;
        /// <summary>
        /// Graphics on the image control, created on the first click of a line or box and disposed
        /// on the second.
        /// </summary>
        private Graphics m_g = null;
        /// <summary>
        /// True between the first and second click of a deskew or crop gesture.
        /// </summary>
        private bool m_bIsDrawing = false;

        #endregion

        #region 撤销/重做使用到的属性
        /// <summary>
        /// Snapshot file paths, oldest first; m_iCurImageIndex is a position in ToArray order.
        /// </summary>
        Queue<string> m_Images = new Queue<string>();
        /// <summary>
        /// 待编辑的图片索引,从零开始
        /// </summary>
        int m_iCurImageIndex = -1;

        /// <summary>
        /// Scroll positions captured when a pan drag starts, so each move is measured from the drag
        /// origin rather than added step by step.
        /// </summary>
        int m_iVerticalScrollVal = 0;
        int m_iHorizontalScrollVal = 0;
        #endregion

        #endregion

        #region 公共函数
        /// <summary>
        /// 打开指定格式文件
        /// </summary>
        /// <param name="strFileName">文件名</param>
        /// <returns></returns>
        public bool OpenPic(string strFileName)
        {
            // Any failure, including a missing file or an extension-less path in
            // GetImageFormatByPath, ends in the catch, which returns false with m_LastError
            // filled.
            try
            {
                if (string.IsNullOrEmpty(strFileName) || !File.Exists(strFileName))
                    throw new ArgumentException("指定图片路径参数有误");

                // The format is taken from the original name, which keeps its extension, before
                // the temp copy is made.
                int iFormat = GetImageFormatByPath(strFileName);

                //缓存获取的图片
                string strTmpFile = Path.GetTempFileName();
                // GetTempFileName creates an empty file; it is removed because only its name is
                // used, with the source extension appended, so a .jpg source gives a copy ending
                // in .tmp.jpg.
                if (File.Exists(strTmpFile))
                    File.Delete(strTmpFile);
                string strTmpFileExt = strTmpFile + Path.GetExtension(strFileName);
                // Loading a copy keeps the original untouched until the user saves.
                File.Copy(strFileName, strTmpFileExt, true);

                

                // On failure the previous image's fields are left as they were.
                bool bRes = InnerOpenPic(strTmpFileExt, iFormat);
                if (!bRes)
                {
                    return false;
                }

                m_strFileName = strFileName;
                m_ImgFormat = iFormat;

                // Only now, once the new copy has loaded, is the previous image's working copy
                // deleted.
                if (!String.IsNullOrEmpty(m_strTmpFileName) && File.Exists(m_strTmpFileName))
                {
                    File.Delete(m_strTmpFileName);
                }
                // When undo is off, this is the file saved over by crop and Save.
                m_strTmpFileName = strTmpFileExt;

                // Starts a fresh history whose first snapshot is the just-loaded image, and points
                // the size lookups at that snapshot.
                if (m_bEnableUndo)
                {
                    DoEdit(true);
                    m_strCurImagePath = m_Images.Peek();
                }

                // Clears rotation and pan state before the auto-fit, so the fit measures the new
                // file without swapping width and height.
                DoReset();
                toolBtnZoomAuto_Click(null, null);
                
                return true;

            }
            catch (Exception ex)
            {
                m_LastError.Message = "打开图片出现错误：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        /// <summary>
        /// Returns the per-image gesture, rotation and scroll state to a fresh start.
        /// </summary>
        void DoReset()
        {
            m_b90Angle = false;
            m_StartPoint = Point.Empty;
            m_EndPoint = Point.Empty;
            m_iHorizontalScrollVal = 0;
            m_iVerticalScrollVal = 0;
        }
        #endregion

        /// <summary>
        /// 右键快捷菜单离开项是否显示
        /// </summary>
        public bool ShowLeave
        {
            get { return bShowLeave; }
            set
            {
                // Shows or hides the leave button to match the new value.
                bShowLeave = value;
                toolBtnLeave.Visible = bShowLeave;
            }
        }

        #region 辅助函数
        /// <summary>
        ///打开图像文件
        /// </summary>
        /// <param name="strFileName"></param>
        /// <param name="imgFmt">-1表示智能获取图像格式</param>
        /// <returns></returns>
        private bool InnerOpenPic(string strFileName, int imgFmt)
        {
            // Loads a file into the control and refits it at the current zoom; also used by undo
            // and redo to reload snapshots.
            try
            {
                if (string.IsNullOrEmpty(strFileName) || !File.Exists(strFileName))
                    throw new ArgumentException("指定图片路径参数有误");

                // Snapshots end in .png, so passing -1 lets the extension choose the format.
                if (imgFmt == -1)
                {
                    imgFmt = GetImageFormatByPath(strFileName);
                }

                m_aximg.Load(strFileName, imgFmt);

                // Set before the fit so FitImgByFactor measures the file just loaded.
                m_strCurImagePath = strFileName;

                FitImgByFactor(m_dFactor);

                return true;

            }
            catch (Exception ex)
            {
                m_LastError.Message = "打开图片出现错误：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        /// <summary>
        /// Takes the extension without its dot, in lower case, and asks the control for the
        /// matching code; "photo.JPG" yields "jpg". A name with no extension makes Substring(1)
        /// throw on the empty string.
        /// </summary>
        private int GetImageFormatByPath(string strFileName)
        {
            string ext = Path.GetExtension(strFileName).Substring(1).ToLower();
            int iFmt = m_aximg.StringToFormat(ext);
            return iFmt;
        }

        /// <summary>
        /// Straightens the image so the line the user drew becomes horizontal, then records a
        /// snapshot.
        /// </summary>
        private bool RotateByLine(Point pFrom, Point pTo)
        {
            try
            {
                bool bRes = false;

                // A horizontal line needs no turn, so the image is left as it is.
                if (pFrom.Y == pTo.Y)
                {
                    bRes = true;
                }
                else if (pFrom.X == pTo.X)
                {
                    bRes = pFrom.Y > pTo.Y ? m_aximg.RotateRight() : m_aximg.RotateLeft();
                }
                else
                {
                    // Screen Y grows downward, so the angle is negated before the call. A line
                    // from (0,0) to (100,10) gives atan2(10,100) ≈ 0.0997 rad ≈ 5.71°, passed as
                    // −5.71.
                    double angle = Math.Atan2(pTo.Y - pFrom.Y, pTo.X - pFrom.X);

                    bRes = m_aximg.Rotate((float)(angle * 180.0 / Math.PI * -1));
                }

                m_aximg.Refresh();
                DoEdit();
                return true;
            }
            catch (Exception ex)
            {
                m_LastError.Message = "纠偏出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        /// <summary>
        /// The box arrives in panel coordinates. Subtracting the control's location and dividing by
        /// the zoom factor gives image pixels: at factor 0.5 with the control at (100,20), a box at
        /// (150,40) sized 200×100 becomes left 100, top 40, right 500, bottom 240.
        /// </summary>
        private bool ClipByPoints(int iX, int iY, int iWidth, int iHeight)
        {
            try
            {
                Point pCurLocation = m_aximg.Location;

                bool bRes = m_aximg.Crop((int)((iX - pCurLocation.X) / m_dFactor),
                                            (int)((iY - pCurLocation.Y) / m_dFactor),
                                            (int)((iX + iWidth - pCurLocation.X) / m_dFactor),
                                            (int)((iY + iHeight - pCurLocation.Y) / m_dFactor));

                DoEdit();

                // Without undo, the crop is written to the working copy at once so later size
                // reads match; the rotation flag is then cleared because the saved file already
                // holds any quarter turn.
                if (!m_bEnableUndo && DoSave(m_strTmpFileName, m_ImgFormat))
                {
                    m_b90Angle = false;
                }

                // The image size has changed, so the zoom is recomputed to fit the cropped result.
                m_dFactor = GetAutoFitFactor();

                FitImgByFactor(m_dFactor);

                return bRes;
            }
            catch (Exception ex)
            {
                m_LastError.Message = "纠偏出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }
        #endregion

        #region 鼠标操作

        /// <summary>
        /// Pan records the press point and both scroll values; the other modes act on click
        /// instead.
        /// </summary>
        private void toolStripContainer1_ContentPanel_MouseDown(object sender, MouseEventArgs e)
        {
            m_bIsMouseDown = true;
            switch (m_strCMD)
            {
                case "平移":
                    m_StartPoint = new Point(e.X, e.Y);
                    m_iVerticalScrollVal = pnlScan.VerticalScroll.Value;
                    m_iHorizontalScrollVal = pnlScan.HorizontalScroll.Value;
                    break;
            }
        }

        private void toolStripContainer1_ContentPanel_MouseUp(object sender, MouseEventArgs e)
        {
            m_bIsMouseDown = false;
        }

        /// <summary>
        /// Deskew and crop use two clicks: the first opens a Graphics on the image control and
        /// stores the start point, and the second draws the final shape, disposes the Graphics and
        /// applies the edit.
        /// </summary>
        private void toolStripContainer1_ContentPanel_MouseClick(object sender, MouseEventArgs e)
        {
            switch (m_strCMD)
            {
                case "纠偏":
                    m_bIsDrawing = !m_bIsDrawing;
                    if (m_bIsDrawing)
                    {
                        m_g = m_aximg.CreateGraphics();
                        // Shifting by the control's location lets panel coordinates be drawn
                        // directly: with the control at (50,30), panel point (60,40) lands at
                        // (10,10) on the image.
                        m_g.TranslateTransform(-m_aximg.Location.X, -m_aximg.Location.Y);

                        m_StartPoint.X = e.X;
                        m_StartPoint.Y = e.Y;
                    }
                    else
                    {
                        m_EndPoint = new Point(e.X, e.Y);

                        m_g.DrawLine(m_dpen, m_StartPoint, m_EndPoint);
                        m_g.Dispose();

                        RotateByLine(m_StartPoint, m_EndPoint);
                        m_StartPoint = Point.Empty;
                    }
                    break;
                case "裁剪":
                    m_bIsDrawing = !m_bIsDrawing;
                    if (m_bIsDrawing)
                    {
                        m_g = m_aximg.CreateGraphics();
                        m_g.TranslateTransform(-m_aximg.Location.X, -m_aximg.Location.Y);

                        m_StartPoint.X = e.X;
                        m_StartPoint.Y = e.Y;
                    }
                    else
                    {
                        m_EndPoint = new Point(e.X, e.Y);

                        // Min and Abs normalise the box, so the two corners can be clicked in any
                        // order.
                        int iX, iY, iWidth, iHeight;
                        iX = Math.Min(m_StartPoint.X, m_EndPoint.X);
                        iY = Math.Min(m_StartPoint.Y, m_EndPoint.Y);
                        iWidth = Math.Abs(m_StartPoint.X - m_EndPoint.X);
                        iHeight = Math.Abs(m_StartPoint.Y - m_EndPoint.Y);

                        m_g.DrawRectangle(m_dpen, iX, iY, iWidth, iHeight);
                        m_g.Dispose();

                        ClipByPoints(iX, iY, iWidth, iHeight);
                        m_StartPoint = Point.Empty;
                    }
                    break;
            }
        }

        /// <summary>
        /// Repaints the content panel to erase the last rubber band and draws the new one from the
        /// start point to the cursor; in pan mode it scrolls instead. Exceptions are only logged,
        /// so a failed move does not interrupt the drag.
        /// </summary>
        private void toolStripContainer1_ContentPanel_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                switch (m_strCMD)
                {
                    case "纠偏":
                        if (m_bIsDrawing)
                        {
                            toolStripContainer1.ContentPanel.Refresh();
                            m_g.DrawLine(m_dpen, m_StartPoint, new Point(e.X, e.Y));
                        }

                        break;
                    case "裁剪":
                        if (m_bIsDrawing)
                        {
                            toolStripContainer1.ContentPanel.Refresh();
                            m_g.DrawRectangle(m_dpen, Math.Min(m_StartPoint.X, e.X), Math.Min(m_StartPoint.Y, e.Y), Math.Abs(m_StartPoint.X - e.X), Math.Abs(m_StartPoint.Y - e.Y));
                        }
                        break;
                    case "平移":
                        if (m_bIsMouseDown)
                        {
                            // The content moves with the cursor, so the scroll value falls as the
                            // mouse moves right: starting at 100 and dragging 30 px right gives
                            // 70.
                            int iX = m_iHorizontalScrollVal - (e.X - m_StartPoint.X);
                            int iY = m_iVerticalScrollVal - (e.Y - m_StartPoint.Y);

                            // Clamps to the scrollbar range before assigning, so a long drag stops
                            // at an edge instead of being rejected.
                            if (iX > pnlScan.HorizontalScroll.Maximum)
                                iX = pnlScan.HorizontalScroll.Maximum;
                            else if (iX < pnlScan.HorizontalScroll.Minimum)
                                iX = pnlScan.HorizontalScroll.Minimum;

                            if (iY > pnlScan.VerticalScroll.Maximum)
                                iY = pnlScan.VerticalScroll.Maximum;
                            else if (iY < pnlScan.VerticalScroll.Minimum)
                                iY = pnlScan.VerticalScroll.Minimum;

                            pnlScan.HorizontalScroll.Value = iX;
                            pnlScan.VerticalScroll.Value = iY;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageShow.WriteLog("mouseMove handler exception：" + ex.Message);
            }
        }
        #endregion

        #region 侧边栏切换 保存图片 图片变换 设置鼠标状态
        /// <summary>
        /// 显示左侧图片列表
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnShowSider_Click(object sender, EventArgs e)
        {
            SetImageListBtn(toolBtnShowSider.Checked);
        }

        /// <summary>
        /// Column 1 of the table is the sidebar; its width is set to 0 when hidden so the image
        /// column takes the full width.
        /// </summary>
        private void SetImageListBtn(bool bShow)
        {
            if (bShow)
            {
                tblMain.ColumnStyles[1].Width = IMAGE_LIST_WIDTH;
                pnlSider.Visible = true;
                toolBtnShowSider.Checked = true;
            }
            else
            {
                pnlSider.Visible = false;
                tblMain.ColumnStyles[1].Width = 0F;
                toolBtnShowSider.Checked = false;
            }
        }

        /// <summary>
        /// 保存图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnSave_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            // The control's image is first written to the working copy; only if that succeeds is
            // the copy placed over the original.
            bool bSaveRes = DoSave(m_strTmpFileName, m_ImgFormat);

            if (!bSaveRes)
            {
                MessageShow.WriteLog(m_LastError);
                MessageShow.ShowMsg(m_LastError);

            }
            else
            {
                // The working copy now holds any quarter turn, so the width/height swap is no
                // longer needed.
                m_b90Angle = false;
                File.Copy(m_strTmpFileName, m_strFileName, true);

                if (null != AfterImageSaved)
                {
                    // Receives the original path, which now has the edited contents.
                    AfterImageSaved(m_strFileName);
                }
            }


            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Returns true only when the control reports a positive result; with imgFmt -1 the format
        /// comes from the target's extension.
        /// </summary>
        private bool DoSave(string strFileName, int imgFmt = -1)
        {
            if (imgFmt == -1)
            {
                imgFmt = GetImageFormatByPath(strFileName);
            }

            //文件共享访问问题，重试一次即可
            int iSave = m_aximg.Save(strFileName, imgFmt);

            if (iSave <= 0)
            {
                // A single retry follows a non-positive first result.
                iSave = m_aximg.Save(strFileName, imgFmt);
            }

            if (iSave <= 0)
            {
                // The control's own error text is copied into both message fields.
                m_LastError.Message = "保存图片出现错误：" + m_aximg.GetLastError();
                m_LastError.DetailMsg = m_LastError.Message;
                m_LastError.Type = 消息类型.错误;
            }

            return iSave > 0;
        }

        /// <summary>
        /// 图片镜像(左右镜像)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnMirror_Click(object sender, EventArgs e)
        {
            // Each toolbar edit follows the same order: change the image in the control, repaint,
            // then record a snapshot.
            m_aximg.Mirror();
            m_aximg.Refresh();
            DoEdit();
        }

        /// <summary>
        /// 上下反转
        /// </summary>
        private void toolBtnFlip_Click(object sender, EventArgs e)
        {
            m_aximg.Flip();
            m_aximg.Refresh();
            DoEdit();
        }

        /// <summary>
        /// 向左旋转图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnRotateL_Click(object sender, EventArgs e)
        {
            // The control's width and height are swapped so the turned image keeps the same zoom
            // without re-reading the file.
            m_aximg.RotateLeft();

            int iTmp = m_aximg.Height;

            m_aximg.Height = m_aximg.Width;
            m_aximg.Width = iTmp;
            m_aximg.Refresh();

            DoEdit();

            // Two turns in the same direction restore the flag, because the displayed image is
            // upright or sideways again relative to the working copy.
            m_b90Angle = !m_b90Angle;
        }

        /// <summary>
        /// 向右旋转图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnRotateR_Click(object sender, EventArgs e)
        {
            m_aximg.RotateRight();

            int iTmp = m_aximg.Height;

            m_aximg.Height = m_aximg.Width;
            m_aximg.Width = iTmp;

            m_aximg.Refresh();

            DoEdit();

            m_b90Angle = !m_b90Angle;
        }

        /// <summary>
        /// Clears the mouse mode so clicks and drags on the panel do nothing.
        /// </summary>
        private void toolBtnPointer_Click(object sender, EventArgs e)
        {
            m_strCMD = "";
            Cursor.Current = Cursors.Default;
            ToolCheck1("1000");
        }

        /// <summary>
        ///旋转纠偏
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnRotate_Click(object sender, EventArgs e)
        {
            // Entering the mode drops any half-drawn gesture, so the next click always starts a
            // new line.
            m_strCMD = "纠偏";

            m_bIsDrawing = false;
            m_StartPoint = Point.Empty;
            m_EndPoint = Point.Empty;

            Cursor.Current = Cursors.Cross;
            ToolCheck1("0100");

        }

        /// <summary>
        /// 裁剪
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnClip_Click(object sender, EventArgs e)
        {
            m_strCMD = "裁剪";

            m_bIsDrawing = false;
            m_StartPoint = Point.Empty;
            m_EndPoint = Point.Empty;

            Cursor.Current = Cursors.Cross;
            ToolCheck1("0010");
        }

        /// <summary>
        /// Each of the four characters checks one mode button, in the order pointer, deskew, crop,
        /// pan; the string must be at least four characters long.
        /// </summary>
        private void ToolCheck1(string ctls)
        {
            toolBtnPointer.Checked = (ctls[0] == '1');
            toolBtnRotate.Checked = (ctls[1] == '1');
            toolBtnClip.Checked = (ctls[2] == '1');

            toolBtnPan.Checked = (ctls[3] == '1');
        }

        /// <summary>
        /// 灰度化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnGray_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            bool bRes = m_aximg.GrayScale();
            m_aximg.Refresh();
            DoEdit();

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// 二值化
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnBW_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            // Converts to black and white at the fixed midpoint 128.
            bool bRes = m_aximg.Threshold(128);
            m_aximg.Refresh();
            DoEdit();

            Cursor.Current = Cursors.Default;
        }

        #region 亮度与对比度调整

        /// <summary>
        /// These handlers pass the brightness step as the first argument to Light and the contrast
        /// step as the second, with the other set to 0; the image is repainted and snapshotted only
        /// when the call returns true.
        /// </summary>
        private void toolBtnLighten_Click(object sender, EventArgs e)
        {
            if (m_aximg.Light(IMG_Config.instance.LightStep, 0))
            {
                m_aximg.Refresh();
                DoEdit();
            }
        }

        private void toolBtnDraken_Click(object sender, EventArgs e)
        {
            if (m_aximg.Light(-IMG_Config.instance.LightStep, 0))
            {
                m_aximg.Refresh();
                DoEdit();
            }
        }

        private void toolBtnContrastI_Click(object sender, EventArgs e)
        {
            if (m_aximg.Light(0, IMG_Config.instance.ContrastStep))
            {
                m_aximg.Refresh();
                DoEdit();
            }
        }

        private void toolBtnContrastD_Click(object sender, EventArgs e)
        {
            if (m_aximg.Light(0, -IMG_Config.instance.ContrastStep))
            {
                m_aximg.Refresh();
                DoEdit();
            }
        }

        #endregion
        #endregion

        #region 绘图区右键快捷菜单
        /// <summary>
        /// 放大图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnZoomIn_Click(object sender, EventArgs e)
        {
            // Zoom steps are not inverses: one zoom in then one zoom out leaves 1.2 × 0.8 = 0.96
            // of the starting size.
            m_dFactor *= 1.2;
            FitImgByFactor(m_dFactor);
        }

        /// <summary>
        /// 缩小图片
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnZoomOut_Click(object sender, EventArgs e)
        {
            m_dFactor *= 0.8;
            FitImgByFactor(m_dFactor);
        }


        /// <summary>
        ///图片自动适应大小
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnZoomAuto_Click(object sender, EventArgs e)
        {
            m_dFactor = GetAutoFitFactor();
            // Scrolls the control back into view before it is resized and centred.
            pnlScan.ScrollControlIntoView(m_aximg);
            FitImgByFactor(m_dFactor);
        }

        /// <summary>
        ///原始大小
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnZoomOri_Click(object sender, EventArgs e)
        {
            m_dFactor = 1;
            FitImgByFactor(m_dFactor);
        }

        private void pnlScan_SizeChanged(object sender, EventArgs e)
        {
        }
        #endregion

        #region 图像缩放
        /// <summary>
        /// 当撤销时m_strCurImagePath与 m_aximge.file中图片所占空间相等，
        /// 当编辑时进行保存会900*700变成901*700
        /// </summary>
        /// <returns></returns>
        private double GetAutoFitFactor()
        {
            // Returns the largest factor of at most 1 that fits the whole image in the panel;
            // images that already fit stay at 1. A 1600×900 image in an 800×600 panel gives
            // min(600/900, 800/1600) = 0.5.
            int iHeight;
            int iWidth;

            // With undo on, the size is read from the current snapshot, which already holds any
            // rotation. With undo off, it is read from the working copy, which holds no quarter
            // turn made since the last save or crop, so m_b90Angle is used to swap width and height.
            if (m_bEnableUndo)
            {
                if (string.IsNullOrEmpty(m_strCurImagePath))
                {
                    return 1.0;
                }
                iHeight = pnlScan.Height;
                iWidth = pnlScan.Width;
                // The image is read only for its size and disposed straight away, so the file is
                // not kept open.
                Image img = Image.FromFile(m_strCurImagePath);
                int iPic_Height = img.Height;
                int iPic_Width = img.Width;

                img.Dispose();

                if (iPic_Height <= iHeight && iPic_Width <= iWidth)
                {
                    return 1.0;
                }
                double tmp = Math.Min((double)(1.0 * iHeight / iPic_Height), (double)(1.0 * iWidth / iPic_Width));
                return tmp;
            }


            iHeight = pnlScan.Height;
            iWidth = pnlScan.Width;

            Image img1 = Image.FromFile(m_strCurImagePath);
            int iPic_Height1 = 0;
            int iPic_Width1 = 0;
            if (!m_b90Angle)
            {
                iPic_Height1 = img1.Height;
                iPic_Width1 = img1.Width;
            }
            else
            {
                iPic_Height1 = img1.Width;
                iPic_Width1 = img1.Height;
            }

            img1.Dispose();

            if (iPic_Height1 <= iHeight && iPic_Width1 <= iWidth)
            {
                return 1.0;
            }
            double tmp1 = Math.Min((double)(1.0 * iHeight / iPic_Height1), (double)(1.0 * iWidth / iPic_Width1));
            return tmp1;

        }

        /// <summary>
        /// Sizes and places the control from the file's pixel size times the factor, swapping width
        /// and height for an unsaved quarter turn when undo is off. Does nothing when no image has
        /// been loaded.
        /// </summary>
        private void FitImgByFactor(double dFactor)
        {
            if (string.IsNullOrEmpty(m_strCurImagePath))
            {
                return;
            }

            // Scroll is reset first so the Location set below is measured from the panel's
            // unscrolled origin.
            pnlScan.VerticalScroll.Value = 0;
            pnlScan.HorizontalScroll.Value = 0;
            int iHeight = pnlScan.Height;
            int iWidth = pnlScan.Width;

            Image img = Image.FromFile(m_strCurImagePath);
            int iPic_Height = img.Height;
            int iPic_Width = img.Width;
            img.Dispose();
            if (!m_bEnableUndo && m_b90Angle)
            {
                int iSwap = iPic_Height;
                iPic_Height = iPic_Width;
                iPic_Width = iSwap;
            }


            int iPicResized_Height = (int)(iPic_Height * dFactor);
            int iPicResized_Width = (int)(iPic_Width * dFactor);

            // 缩起来不需要滚动条了就把图像居中
            int iX = (iWidth - iPicResized_Width) / 2;
            // Centres a smaller image: a 600 px wide image in an 800 px panel sits at x = 100. A
            // larger image gets a negative offset, clamped to 0, so it starts at the top-left and
            // scrolls.
            int iY = (iHeight - iPicResized_Height) / 2;

            if (iX < 0) iX = 0;
            if (iY < 0) iY = 0;

            m_aximg.Location = new Point(iX, iY);
            m_aximg.Width = iPicResized_Width;
            m_aximg.Height = iPicResized_Height;

            m_aximg.Refresh();
        }

        /// <summary>
        /// Does nothing and returns true when undo is off. Otherwise it saves the control's current
        /// image as the newest snapshot, and bClear starts a new history first.
        /// </summary>
        private bool DoEdit(bool bClear = false)
        {
            if (!m_bEnableUndo)
                return true;

            try
            {
                string strNextFile = string.Empty;
                if (bClear)
                {
                    m_iCurImageIndex = -1;
                    m_Images = new Queue<string>();
                }


                int iCount = m_Images.Count;
                // After undo, snapshots beyond the current one are dropped, so a new edit ends the
                // redo path: with 5 entries and the index at 2, entries 0 to 2 are kept and the
                // new snapshot becomes entry 3.
                if (m_iCurImageIndex > -1 && m_iCurImageIndex < iCount - 1)
                {
                    string[] arr = m_Images.ToArray();
                    m_Images = new Queue<string>();
                    for (int i = 0; i <= m_iCurImageIndex; i++)
                    {
                        m_Images.Enqueue(arr[i]);
                    }
                    iCount = m_Images.Count;
                }

                // Below the cap a new temp name ending in .png is made and the index advances; at
                // the cap the oldest path is dequeued and reused for the new snapshot, leaving the
                // index at 4.
                if (iCount < MAX_QUEUE_COUNT)
                {
                    string strCur = Path.GetTempFileName();
                    strNextFile = strCur + ".png";

                    if (File.Exists(strCur))
                        File.Delete(strCur);

                    m_iCurImageIndex++;
                }
                else
                {
                    strNextFile = m_Images.Dequeue();
                }

                toolBtnUndo.Enabled = m_iCurImageIndex > 0;
                // A new edit is always the last entry, so there is nothing left to redo.
                toolBtnRedo.Enabled = false;

                m_strCurImagePath = strNextFile;

                DoSave(strNextFile, -1);
                // Enqueued after saving, so the file is already on disk when undo or redo reads
                // it.
                m_Images.Enqueue(strNextFile);

                return true;

            }
            catch (Exception ex)
            {
                m_LastError.Message = "记录撤销重做出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        #endregion

        #region 撤销 重做
        private void toolBtnUndo_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            if (!DoUndo())
            {
                MessageShow.WriteLog(m_LastError);
                MessageShow.ShowMsg(m_LastError);
            }
            Cursor.Current = Cursors.Default;

        }

        private bool DoUndo()
        {
            try
            {
                // Index 0 is the image as first loaded, so there is nothing earlier to go back to.
                if (m_iCurImageIndex < 1)
                {
                    return true;
                }
                m_iCurImageIndex--;

                toolBtnUndo.Enabled = m_iCurImageIndex > 0;
                // Both buttons are updated before the reload, from the new index.
                toolBtnRedo.Enabled = m_iCurImageIndex > -1 && m_iCurImageIndex < m_Images.Count - 1;

                string strFile = m_Images.ToArray()[m_iCurImageIndex];

                // The snapshot's .png extension picks the format; InnerOpenPic also points the
                // size lookups at this file and refits it.
                return InnerOpenPic(strFile, -1);



            }
            catch (Exception ex)
            {
                m_LastError.Message = "执行撤销出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        private void toolBtnRedo_Click(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            if (!DoRedo())
            {
                MessageShow.WriteLog(m_LastError);
                MessageShow.ShowMsg(m_LastError);
            }
            Cursor.Current = Cursors.Default;
        }


        private bool DoRedo()
        {
            try
            {
                int iCount = m_Images.Count;

                // At the last entry there is nothing to redo, and true is returned without
                // changes.
                if (m_iCurImageIndex >= iCount - 1)
                {
                    return true;
                }
                m_iCurImageIndex++;

                toolBtnUndo.Enabled = m_iCurImageIndex > 0;
                toolBtnRedo.Enabled = m_iCurImageIndex > -1 && m_iCurImageIndex < m_Images.Count - 1;

                string strFile = m_Images.ToArray()[m_iCurImageIndex];

                return InnerOpenPic(strFile, -1);

            }
            catch (Exception ex)
            {
                m_LastError.Message = "执行重做出现异常：" + ex.Message;
                m_LastError.DetailMsg = ex.ToString();
                m_LastError.Type = 消息类型.严重;
                return false;
            }
        }

        /// <summary>
        /// 完成操作离开
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnLeave_Click(object sender, EventArgs e)
        {
            // Lets the host move to another page; nothing happens if no handler is attached.
            if (null != OnFinishEdit)
            {
                OnFinishEdit();
            }
        }

        /// <summary>
        /// 平移
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void toolBtnPan_Click(object sender, EventArgs e)
        {
            // Pan mode uses press-and-drag rather than two clicks, so any gesture in progress is
            // cleared.
            m_strCMD = "平移";

            m_bIsDrawing = false;
            m_StartPoint = Point.Empty;
            m_EndPoint = Point.Empty;

            Cursor.Current = Cursors.Hand;
            ToolCheck1("0001");
        }
        #endregion

    }
}
