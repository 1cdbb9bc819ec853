namespace VelsaTo.Pages.Project.GalneBex
{
    partial class DH_EVS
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

        #region Windows 窗体设计器生成的代码

        /// <summary>
        /// 设计器支持所需的方法 - 不要修改
        /// 使用代码编辑器修改此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DH_EVS));
            this.realplay_pictureBox = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.realplay_pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // realplay_pictureBox
            // 
            this.realplay_pictureBox.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.realplay_pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.realplay_pictureBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.realplay_pictureBox.Location = new System.Drawing.Point(0, 0);
            this.realplay_pictureBox.Name = "realplay_pictureBox";
            this.realplay_pictureBox.Size = new System.Drawing.Size(1248, 632);
            this.realplay_pictureBox.TabIndex = 2;
            this.realplay_pictureBox.TabStop = false;
            // 
            // DH_EVS
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(15F, 30F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.ClientSize = new System.Drawing.Size(1248, 632);
            this.Controls.Add(this.realplay_pictureBox);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "DH_EVS";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DH_EVS";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DH_EVS_FormClosing);
            this.Load += new System.EventHandler(this.DH_EVS_Load);
            ((System.ComponentModel.ISupportInitialize)(this.realplay_pictureBox)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.PictureBox realplay_pictureBox;
    }
}
