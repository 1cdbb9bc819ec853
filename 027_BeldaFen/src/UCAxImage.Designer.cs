namespace BeldaFen
{
    partial class UCAxImage
    {
        /// <summary>
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 清理所有正在使用的资源。
        /// </summary>
        /// <param name="disposing">如果应释放托管资源，为 true；否则为 false。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UCAxImage));
            this.m_aximg = new AxAXIMAGELib.AxAxImage();
            this.tblMain = new System.Windows.Forms.TableLayoutPanel();
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.pnlScan = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolBtnSave = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnMirror = new System.Windows.Forms.ToolStripButton();
            this.toolBtnFlip = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRotateL = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRotateR = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnPointer = new System.Windows.Forms.ToolStripButton();
            this.toolBtnPan = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRotate = new System.Windows.Forms.ToolStripButton();
            this.toolBtnClip = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnGray = new System.Windows.Forms.ToolStripButton();
            this.toolBtnBW = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnLighten = new System.Windows.Forms.ToolStripButton();
            this.toolBtnDraken = new System.Windows.Forms.ToolStripButton();
            this.toolBtnContrastI = new System.Windows.Forms.ToolStripButton();
            this.toolBtnContrastD = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnUndo = new System.Windows.Forms.ToolStripButton();
            this.toolBtnRedo = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnZoomIn = new System.Windows.Forms.ToolStripButton();
            this.toolBtnZoomOut = new System.Windows.Forms.ToolStripButton();
            this.toolBtnZoomAuto = new System.Windows.Forms.ToolStripButton();
            this.toolBtnZoomOri = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnLeave = new System.Windows.Forms.ToolStripButton();
            this.toolStripConfig = new System.Windows.Forms.ToolStrip();
            this.toolBtnShowSider = new System.Windows.Forms.ToolStripButton();
            this.pnlSider = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.m_aximg)).BeginInit();
            this.tblMain.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.pnlScan.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.toolStripConfig.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_aximg
            // 
            this.m_aximg.Enabled = true;
            this.m_aximg.Location = new System.Drawing.Point(0, 0);
            this.m_aximg.Name = "m_aximg";
            this.m_aximg.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("m_aximg.OcxState")));
            this.m_aximg.Size = new System.Drawing.Size(303, 171);
            this.m_aximg.TabIndex = 0;
            // 
            // tblMain
            // 
            this.tblMain.ColumnCount = 2;
            this.tblMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tblMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150F));
            this.tblMain.Controls.Add(this.toolStripContainer1, 0, 0);
            this.tblMain.Controls.Add(this.pnlSider, 1, 0);
            this.tblMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tblMain.Location = new System.Drawing.Point(0, 0);
            this.tblMain.Name = "tblMain";
            this.tblMain.RowCount = 1;
            this.tblMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tblMain.Size = new System.Drawing.Size(944, 510);
            this.tblMain.TabIndex = 1;
            // 
            // toolStripContainer1
            // 
            this.toolStripContainer1.BottomToolStripPanelVisible = false;
            // 
            // toolStripContainer1.ContentPanel
            // 
            this.toolStripContainer1.ContentPanel.Controls.Add(this.pnlScan);
            this.toolStripContainer1.ContentPanel.Size = new System.Drawing.Size(788, 473);
            this.toolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStripContainer1.LeftToolStripPanelVisible = false;
            this.toolStripContainer1.Location = new System.Drawing.Point(3, 3);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.RightToolStripPanelVisible = false;
            this.toolStripContainer1.Size = new System.Drawing.Size(788, 504);
            this.toolStripContainer1.TabIndex = 1;
            this.toolStripContainer1.Text = "toolStripContainer1";
            // 
            // toolStripContainer1.TopToolStripPanel
            // 
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStrip1);
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStripConfig);
            // 
            // pnlScan
            // 
            this.pnlScan.AutoScroll = true;
            this.pnlScan.Controls.Add(this.m_aximg);
            this.pnlScan.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlScan.Location = new System.Drawing.Point(0, 0);
            this.pnlScan.Name = "pnlScan";
            this.pnlScan.Size = new System.Drawing.Size(788, 473);
            this.pnlScan.TabIndex = 1;
            this.pnlScan.SizeChanged += new System.EventHandler(this.pnlScan_SizeChanged);
            this.pnlScan.MouseClick += new System.Windows.Forms.MouseEventHandler(this.toolStripContainer1_ContentPanel_MouseClick);
            this.pnlScan.MouseDown += new System.Windows.Forms.MouseEventHandler(this.toolStripContainer1_ContentPanel_MouseDown);
            this.pnlScan.MouseMove += new System.Windows.Forms.MouseEventHandler(this.toolStripContainer1_ContentPanel_MouseMove);
            this.pnlScan.MouseUp += new System.Windows.Forms.MouseEventHandler(this.toolStripContainer1_ContentPanel_MouseUp);
            // 
            // toolStrip1
            // 
            this.toolStrip1.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBtnSave,
            this.toolStripSeparator1,
            this.toolBtnMirror,
            this.toolBtnFlip,
            this.toolBtnRotateL,
            this.toolBtnRotateR,
            this.toolStripSeparator5,
            this.toolBtnPointer,
            this.toolBtnPan,
            this.toolBtnRotate,
            this.toolBtnClip,
            this.toolStripSeparator2,
            this.toolBtnGray,
            this.toolBtnBW,
            this.toolStripSeparator3,
            this.toolBtnLighten,
            this.toolBtnDraken,
            this.toolBtnContrastI,
            this.toolBtnContrastD,
            this.toolStripSeparator4,
            this.toolBtnUndo,
            this.toolBtnRedo,
            this.toolStripSeparator6,
            this.toolBtnZoomIn,
            this.toolBtnZoomOut,
            this.toolBtnZoomAuto,
            this.toolBtnZoomOri,
            this.toolStripSeparator7,
            this.toolBtnLeave});
            this.toolStrip1.Location = new System.Drawing.Point(3, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Size = new System.Drawing.Size(546, 31);
            this.toolStrip1.TabIndex = 0;
            // 
            // toolBtnSave
            // 
            this.toolBtnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnSave.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnSave.Image")));
            this.toolBtnSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnSave.Name = "toolBtnSave";
            this.toolBtnSave.Size = new System.Drawing.Size(28, 28);
            this.toolBtnSave.Text = "保存";
            this.toolBtnSave.Click += new System.EventHandler(this.toolBtnSave_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 31);
            // 
            // toolBtnMirror
            // 
            this.toolBtnMirror.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnMirror.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnMirror.Image")));
            this.toolBtnMirror.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnMirror.Name = "toolBtnMirror";
            this.toolBtnMirror.Size = new System.Drawing.Size(28, 28);
            this.toolBtnMirror.Text = "左右镜像";
            this.toolBtnMirror.Click += new System.EventHandler(this.toolBtnMirror_Click);
            // 
            // toolBtnFlip
            // 
            this.toolBtnFlip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnFlip.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnFlip.Image")));
            this.toolBtnFlip.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnFlip.Name = "toolBtnFlip";
            this.toolBtnFlip.Size = new System.Drawing.Size(28, 28);
            this.toolBtnFlip.Text = "上下颠倒";
            this.toolBtnFlip.Click += new System.EventHandler(this.toolBtnFlip_Click);
            // 
            // toolBtnRotateL
            // 
            this.toolBtnRotateL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRotateL.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnRotateL.Image")));
            this.toolBtnRotateL.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnRotateL.Name = "toolBtnRotateL";
            this.toolBtnRotateL.Size = new System.Drawing.Size(28, 28);
            this.toolBtnRotateL.Text = "左转90度";
            this.toolBtnRotateL.Click += new System.EventHandler(this.toolBtnRotateL_Click);
            // 
            // toolBtnRotateR
            // 
            this.toolBtnRotateR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRotateR.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnRotateR.Image")));
            this.toolBtnRotateR.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnRotateR.Name = "toolBtnRotateR";
            this.toolBtnRotateR.Size = new System.Drawing.Size(28, 28);
            this.toolBtnRotateR.Text = "右转90度";
            this.toolBtnRotateR.Click += new System.EventHandler(this.toolBtnRotateR_Click);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(6, 31);
            // 
            // toolBtnPointer
            // 
            this.toolBtnPointer.Checked = true;
            this.toolBtnPointer.CheckState = System.Windows.Forms.CheckState.Checked;
            this.toolBtnPointer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnPointer.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnPointer.Image")));
            this.toolBtnPointer.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnPointer.Name = "toolBtnPointer";
            this.toolBtnPointer.Size = new System.Drawing.Size(28, 28);
            this.toolBtnPointer.Text = "指针";
            this.toolBtnPointer.Click += new System.EventHandler(this.toolBtnPointer_Click);
            // 
            // toolBtnPan
            // 
            this.toolBtnPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnPan.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnPan.Image")));
            this.toolBtnPan.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnPan.Name = "toolBtnPan";
            this.toolBtnPan.Size = new System.Drawing.Size(28, 28);
            this.toolBtnPan.Text = "平移";
            this.toolBtnPan.Click += new System.EventHandler(this.toolBtnPan_Click);
            // 
            // toolBtnRotate
            // 
            this.toolBtnRotate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRotate.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnRotate.Image")));
            this.toolBtnRotate.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnRotate.Name = "toolBtnRotate";
            this.toolBtnRotate.Size = new System.Drawing.Size(28, 28);
            this.toolBtnRotate.Text = "旋转纠偏";
            this.toolBtnRotate.Click += new System.EventHandler(this.toolBtnRotate_Click);
            // 
            // toolBtnClip
            // 
            this.toolBtnClip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnClip.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnClip.Image")));
            this.toolBtnClip.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnClip.Name = "toolBtnClip";
            this.toolBtnClip.Size = new System.Drawing.Size(28, 28);
            this.toolBtnClip.Text = "裁剪";
            this.toolBtnClip.Click += new System.EventHandler(this.toolBtnClip_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 31);
            // 
            // toolBtnGray
            // 
            this.toolBtnGray.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnGray.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnGray.Image")));
            this.toolBtnGray.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnGray.Name = "toolBtnGray";
            this.toolBtnGray.Size = new System.Drawing.Size(28, 28);
            this.toolBtnGray.Text = "灰度化";
            this.toolBtnGray.Visible = false;
            this.toolBtnGray.Click += new System.EventHandler(this.toolBtnGray_Click);
            // 
            // toolBtnBW
            // 
            this.toolBtnBW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnBW.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnBW.Image")));
            this.toolBtnBW.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnBW.Name = "toolBtnBW";
            this.toolBtnBW.Size = new System.Drawing.Size(28, 28);
            this.toolBtnBW.Text = "二值化";
            this.toolBtnBW.Visible = false;
            this.toolBtnBW.Click += new System.EventHandler(this.toolBtnBW_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 31);
            this.toolStripSeparator3.Visible = false;
            // 
            // toolBtnLighten
            // 
            this.toolBtnLighten.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnLighten.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnLighten.Image")));
            this.toolBtnLighten.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnLighten.Name = "toolBtnLighten";
            this.toolBtnLighten.Size = new System.Drawing.Size(28, 28);
            this.toolBtnLighten.Text = "增加亮度";
            this.toolBtnLighten.Click += new System.EventHandler(this.toolBtnLighten_Click);
            // 
            // toolBtnDraken
            // 
            this.toolBtnDraken.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnDraken.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnDraken.Image")));
            this.toolBtnDraken.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnDraken.Name = "toolBtnDraken";
            this.toolBtnDraken.Size = new System.Drawing.Size(28, 28);
            this.toolBtnDraken.Text = "减少亮度";
            this.toolBtnDraken.Click += new System.EventHandler(this.toolBtnDraken_Click);
            // 
            // toolBtnContrastI
            // 
            this.toolBtnContrastI.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnContrastI.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnContrastI.Image")));
            this.toolBtnContrastI.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnContrastI.Name = "toolBtnContrastI";
            this.toolBtnContrastI.Size = new System.Drawing.Size(28, 28);
            this.toolBtnContrastI.Text = "提高对比度";
            this.toolBtnContrastI.Click += new System.EventHandler(this.toolBtnContrastI_Click);
            // 
            // toolBtnContrastD
            // 
            this.toolBtnContrastD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnContrastD.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnContrastD.Image")));
            this.toolBtnContrastD.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnContrastD.Name = "toolBtnContrastD";
            this.toolBtnContrastD.Size = new System.Drawing.Size(28, 28);
            this.toolBtnContrastD.Text = "降低对比度";
            this.toolBtnContrastD.Click += new System.EventHandler(this.toolBtnContrastD_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 31);
            this.toolStripSeparator4.Visible = false;
            // 
            // toolBtnUndo
            // 
            this.toolBtnUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnUndo.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnUndo.Image")));
            this.toolBtnUndo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnUndo.Name = "toolBtnUndo";
            this.toolBtnUndo.Size = new System.Drawing.Size(28, 28);
            this.toolBtnUndo.Text = "撤销";
            this.toolBtnUndo.Visible = false;
            this.toolBtnUndo.Click += new System.EventHandler(this.toolBtnUndo_Click);
            // 
            // toolBtnRedo
            // 
            this.toolBtnRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnRedo.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnRedo.Image")));
            this.toolBtnRedo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnRedo.Name = "toolBtnRedo";
            this.toolBtnRedo.Size = new System.Drawing.Size(28, 28);
            this.toolBtnRedo.Text = "重做";
            this.toolBtnRedo.Visible = false;
            this.toolBtnRedo.Click += new System.EventHandler(this.toolBtnRedo_Click);
            // 
            // toolStripSeparator6
            // 
            this.toolStripSeparator6.Name = "toolStripSeparator6";
            this.toolStripSeparator6.Size = new System.Drawing.Size(6, 31);
            // 
            // toolBtnZoomIn
            // 
            this.toolBtnZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnZoomIn.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnZoomIn.Image")));
            this.toolBtnZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnZoomIn.Name = "toolBtnZoomIn";
            this.toolBtnZoomIn.Size = new System.Drawing.Size(28, 28);
            this.toolBtnZoomIn.Text = "放大";
            this.toolBtnZoomIn.Click += new System.EventHandler(this.toolBtnZoomIn_Click);
            // 
            // toolBtnZoomOut
            // 
            this.toolBtnZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnZoomOut.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnZoomOut.Image")));
            this.toolBtnZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnZoomOut.Name = "toolBtnZoomOut";
            this.toolBtnZoomOut.Size = new System.Drawing.Size(28, 28);
            this.toolBtnZoomOut.Text = "缩小";
            this.toolBtnZoomOut.Click += new System.EventHandler(this.toolBtnZoomOut_Click);
            // 
            // toolBtnZoomAuto
            // 
            this.toolBtnZoomAuto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnZoomAuto.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnZoomAuto.Image")));
            this.toolBtnZoomAuto.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnZoomAuto.Name = "toolBtnZoomAuto";
            this.toolBtnZoomAuto.Size = new System.Drawing.Size(28, 28);
            this.toolBtnZoomAuto.Text = "自适应大小";
            this.toolBtnZoomAuto.Click += new System.EventHandler(this.toolBtnZoomAuto_Click);
            // 
            // toolBtnZoomOri
            // 
            this.toolBtnZoomOri.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnZoomOri.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnZoomOri.Image")));
            this.toolBtnZoomOri.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnZoomOri.Name = "toolBtnZoomOri";
            this.toolBtnZoomOri.Size = new System.Drawing.Size(28, 28);
            this.toolBtnZoomOri.Text = "原始大小";
            this.toolBtnZoomOri.Click += new System.EventHandler(this.toolBtnZoomOri_Click);
            // 
            // toolStripSeparator7
            // 
            this.toolStripSeparator7.Name = "toolStripSeparator7";
            this.toolStripSeparator7.Size = new System.Drawing.Size(6, 31);
            // 
            // toolBtnLeave
            // 
            this.toolBtnLeave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnLeave.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnLeave.Image")));
            this.toolBtnLeave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnLeave.Name = "toolBtnLeave";
            this.toolBtnLeave.Size = new System.Drawing.Size(28, 28);
            this.toolBtnLeave.Text = "离开";
            this.toolBtnLeave.Click += new System.EventHandler(this.toolBtnLeave_Click);
            // 
            // toolStripConfig
            // 
            this.toolStripConfig.Dock = System.Windows.Forms.DockStyle.None;
            this.toolStripConfig.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.toolStripConfig.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBtnShowSider});
            this.toolStripConfig.Location = new System.Drawing.Point(593, 0);
            this.toolStripConfig.Name = "toolStripConfig";
            this.toolStripConfig.Size = new System.Drawing.Size(40, 31);
            this.toolStripConfig.TabIndex = 1;
            // 
            // toolBtnShowSider
            // 
            this.toolBtnShowSider.CheckOnClick = true;
            this.toolBtnShowSider.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolBtnShowSider.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnShowSider.Image")));
            this.toolBtnShowSider.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnShowSider.Name = "toolBtnShowSider";
            this.toolBtnShowSider.Size = new System.Drawing.Size(28, 28);
            this.toolBtnShowSider.Text = "侧边栏";
            this.toolBtnShowSider.ToolTipText = "侧边栏切换";
            this.toolBtnShowSider.Click += new System.EventHandler(this.toolBtnShowSider_Click);
            // 
            // pnlSider
            // 
            this.pnlSider.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSider.Location = new System.Drawing.Point(797, 3);
            this.pnlSider.Name = "pnlSider";
            this.pnlSider.Size = new System.Drawing.Size(144, 504);
            this.pnlSider.TabIndex = 2;
            // 
            // UCAxImage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tblMain);
            this.Name = "UCAxImage";
            this.Size = new System.Drawing.Size(944, 510);
            this.Load += new System.EventHandler(this.UCAxImage_Load);
            ((System.ComponentModel.ISupportInitialize)(this.m_aximg)).EndInit();
            this.tblMain.ResumeLayout(false);
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.pnlScan.ResumeLayout(false);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.toolStripConfig.ResumeLayout(false);
            this.toolStripConfig.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private AxAXIMAGELib.AxAxImage m_aximg;
        private System.Windows.Forms.TableLayoutPanel tblMain;
        private System.Windows.Forms.ToolStripContainer toolStripContainer1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolBtnSave;
        private System.Windows.Forms.ToolStrip toolStripConfig;
        private System.Windows.Forms.ToolStripButton toolBtnShowSider;
        private System.Windows.Forms.Panel pnlSider;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolBtnMirror;
        private System.Windows.Forms.ToolStripButton toolBtnFlip;
        private System.Windows.Forms.ToolStripButton toolBtnRotateL;
        private System.Windows.Forms.ToolStripButton toolBtnRotateR;
        private System.Windows.Forms.ToolStripButton toolBtnRotate;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolBtnPointer;
        private System.Windows.Forms.ToolStripButton toolBtnGray;
        private System.Windows.Forms.ToolStripButton toolBtnBW;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton toolBtnClip;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton toolBtnLighten;
        private System.Windows.Forms.ToolStripButton toolBtnDraken;
        private System.Windows.Forms.ToolStripButton toolBtnContrastI;
        private System.Windows.Forms.ToolStripButton toolBtnContrastD;
        private System.Windows.Forms.ToolStripButton toolBtnZoomIn;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripButton toolBtnUndo;
        private System.Windows.Forms.ToolStripButton toolBtnRedo;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
        private System.Windows.Forms.Panel pnlScan;
        private System.Windows.Forms.ToolStripButton toolBtnZoomOut;
        private System.Windows.Forms.ToolStripButton toolBtnZoomAuto;
        private System.Windows.Forms.ToolStripButton toolBtnZoomOri;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
        private System.Windows.Forms.ToolStripButton toolBtnLeave;
        private System.Windows.Forms.ToolStripButton toolBtnPan;
    }
}
