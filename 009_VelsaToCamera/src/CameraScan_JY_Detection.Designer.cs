namespace VelsaTo.Camera
{
    partial class CameraScan_JY_Detection
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CameraScan_JY_Detection));
            this.tblMain = new System.Windows.Forms.TableLayoutPanel();
            this.label1 = new System.Windows.Forms.Label();
            this.toolBarCamOp = new System.Windows.Forms.ToolStrip();
            this.toolBtnConnect = new System.Windows.Forms.ToolStripButton();
            this.toolBtnSwitchCam = new System.Windows.Forms.ToolStripButton();
            this.toolBtnDisConnect = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolBtnPhoto = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.listBox_msg = new System.Windows.Forms.ListBox();
            this.m_camera = new AxDOCCAMERAOCXLib.AxDoccameraOcx();
            this.tblMain.SuspendLayout();
            this.toolBarCamOp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_camera)).BeginInit();
            this.SuspendLayout();
            // 
            // tblMain
            // 
            this.tblMain.ColumnCount = 2;
            this.tblMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tblMain.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 495F));
            this.tblMain.Controls.Add(this.label1, 1, 0);
            this.tblMain.Controls.Add(this.toolBarCamOp, 0, 0);
            this.tblMain.Controls.Add(this.listBox_msg, 1, 1);
            this.tblMain.Controls.Add(this.m_camera, 0, 1);
            this.tblMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tblMain.Location = new System.Drawing.Point(0, 0);
            this.tblMain.Margin = new System.Windows.Forms.Padding(8);
            this.tblMain.Name = "tblMain";
            this.tblMain.RowCount = 2;
            this.tblMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 55F));
            this.tblMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tblMain.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tblMain.Size = new System.Drawing.Size(2312, 1275);
            this.tblMain.TabIndex = 1;
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("宋体", 13.875F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.label1.Location = new System.Drawing.Point(1819, 8);
            this.label1.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(161, 47);
            this.label1.TabIndex = 4;
            this.label1.Text = "消息：";
            // 
            // toolBarCamOp
            // 
            this.toolBarCamOp.Dock = System.Windows.Forms.DockStyle.None;
            this.toolBarCamOp.GripMargin = new System.Windows.Forms.Padding(1);
            this.toolBarCamOp.ImageScalingSize = new System.Drawing.Size(28, 28);
            this.toolBarCamOp.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolBtnConnect,
            this.toolBtnSwitchCam,
            this.toolBtnDisConnect,
            this.toolStripSeparator2,
            this.toolBtnPhoto,
            this.toolStripSeparator3,
            this.toolStripSeparator1,
            this.toolStripButton2});
            this.toolBarCamOp.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolBarCamOp.Location = new System.Drawing.Point(0, 0);
            this.toolBarCamOp.Name = "toolBarCamOp";
            this.toolBarCamOp.Padding = new System.Windows.Forms.Padding(0);
            this.toolBarCamOp.Size = new System.Drawing.Size(738, 48);
            this.toolBarCamOp.TabIndex = 5;
            this.toolBarCamOp.Visible = false;
            // 
            // toolBtnConnect
            // 
            this.toolBtnConnect.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnConnect.Image")));
            this.toolBtnConnect.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnConnect.Name = "toolBtnConnect";
            this.toolBtnConnect.Size = new System.Drawing.Size(109, 45);
            this.toolBtnConnect.Text = "连接";
            this.toolBtnConnect.ToolTipText = "连接摄像头";
            this.toolBtnConnect.Click += new System.EventHandler(this.toolBtnConnect_Click);
            // 
            // toolBtnSwitchCam
            // 
            this.toolBtnSwitchCam.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnSwitchCam.Image")));
            this.toolBtnSwitchCam.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnSwitchCam.Name = "toolBtnSwitchCam";
            this.toolBtnSwitchCam.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
            this.toolBtnSwitchCam.Size = new System.Drawing.Size(148, 45);
            this.toolBtnSwitchCam.Text = "初始化 ";
            this.toolBtnSwitchCam.ToolTipText = "初始化动作活体";
            this.toolBtnSwitchCam.Click += new System.EventHandler(this.toolBtnSwitchCam_Click);
            // 
            // toolBtnDisConnect
            // 
            this.toolBtnDisConnect.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnDisConnect.Image")));
            this.toolBtnDisConnect.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnDisConnect.Name = "toolBtnDisConnect";
            this.toolBtnDisConnect.Size = new System.Drawing.Size(109, 45);
            this.toolBtnDisConnect.Text = "断开";
            this.toolBtnDisConnect.ToolTipText = "断开摄像头连接";
            this.toolBtnDisConnect.Click += new System.EventHandler(this.toolBtnDisConnect_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 48);
            // 
            // toolBtnPhoto
            // 
            this.toolBtnPhoto.Image = ((System.Drawing.Image)(resources.GetObject("toolBtnPhoto.Image")));
            this.toolBtnPhoto.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolBtnPhoto.Name = "toolBtnPhoto";
            this.toolBtnPhoto.Size = new System.Drawing.Size(109, 45);
            this.toolBtnPhoto.Text = "拍照";
            this.toolBtnPhoto.Click += new System.EventHandler(this.toolBtnPhoto_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 48);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 48);
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton2.Image")));
            this.toolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolStripButton2.Margin = new System.Windows.Forms.Padding(0);
            this.toolStripButton2.Name = "toolStripButton2";
            this.toolStripButton2.Size = new System.Drawing.Size(109, 48);
            this.toolStripButton2.Text = "设置";
            this.toolStripButton2.Click += new System.EventHandler(this.toolBtnSetup_Click);
            // 
            // listBox_msg
            // 
            this.listBox_msg.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.listBox_msg.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.listBox_msg.FormattingEnabled = true;
            this.listBox_msg.HorizontalScrollbar = true;
            this.listBox_msg.ItemHeight = 30;
            this.listBox_msg.Location = new System.Drawing.Point(1819, 57);
            this.listBox_msg.Margin = new System.Windows.Forms.Padding(2);
            this.listBox_msg.Name = "listBox_msg";
            this.listBox_msg.Size = new System.Drawing.Size(491, 1204);
            this.listBox_msg.TabIndex = 3;
            // 
            // m_camera
            // 
            this.m_camera.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_camera.Enabled = true;
            this.m_camera.Location = new System.Drawing.Point(8, 63);
            this.m_camera.Margin = new System.Windows.Forms.Padding(8);
            this.m_camera.Name = "m_camera";
            this.m_camera.OcxState = ((System.Windows.Forms.AxHost.State)(resources.GetObject("m_camera.OcxState")));
            this.m_camera.Size = new System.Drawing.Size(1801, 1204);
            this.m_camera.TabIndex = 7;
            // 
            // CameraScan_JY_Detection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(15F, 30F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tblMain);
            this.Margin = new System.Windows.Forms.Padding(8);
            this.Name = "CameraScan_JY_Detection";
            this.Size = new System.Drawing.Size(2312, 1275);
            this.Load += new System.EventHandler(this.CameraScan_JY_Load);
            this.tblMain.ResumeLayout(false);
            this.tblMain.PerformLayout();
            this.toolBarCamOp.ResumeLayout(false);
            this.toolBarCamOp.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_camera)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.TableLayoutPanel tblMain;
        private System.Windows.Forms.ListBox listBox_msg;
        private System.Windows.Forms.Label label1;
        private AxDOCCAMERAOCXLib.AxDoccameraOcx m_camera;
        private System.Windows.Forms.ToolStrip toolBarCamOp;
        private System.Windows.Forms.ToolStripButton toolBtnConnect;
        private System.Windows.Forms.ToolStripButton toolBtnSwitchCam;
        private System.Windows.Forms.ToolStripButton toolBtnDisConnect;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolBtnPhoto;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
    }
}
