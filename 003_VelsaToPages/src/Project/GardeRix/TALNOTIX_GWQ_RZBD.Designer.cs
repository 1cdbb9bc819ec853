namespace VelsaTo.Pages.Project.GardeRix
{
    partial class TALNOTIX_GWQ_RZBD
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.pb_video = new System.Windows.Forms.PictureBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.lb_address = new System.Windows.Forms.Label();
            this.lb_Agency = new System.Windows.Forms.Label();
            this.lb_folk = new System.Windows.Forms.Label();
            this.lb_num = new System.Windows.Forms.Label();
            this.lb_birth = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.pb_photo = new System.Windows.Forms.PictureBox();
            this.label4 = new System.Windows.Forms.Label();
            this.lb_name = new System.Windows.Forms.Label();
            this.lb_sex = new System.Windows.Forms.Label();
            this.PictureBox_LiveBack = new System.Windows.Forms.PictureBox();
            this.label9 = new System.Windows.Forms.Label();
            this.lb_expire = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.list_state = new System.Windows.Forms.ListBox();
            this.tBox_VideoShow = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pb_video)).BeginInit();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pb_photo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox_LiveBack)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pb_video
            // 
            this.pb_video.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.pb_video.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pb_video.Location = new System.Drawing.Point(3, 3);
            this.pb_video.Name = "pb_video";
            this.pb_video.Size = new System.Drawing.Size(794, 594);
            this.pb_video.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pb_video.TabIndex = 1;
            this.pb_video.TabStop = false;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 3;
            this.tableLayoutPanel1.SetColumnSpan(this.tableLayoutPanel2, 2);
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 320F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel2.Controls.Add(this.lb_address, 2, 7);
            this.tableLayoutPanel2.Controls.Add(this.lb_Agency, 2, 6);
            this.tableLayoutPanel2.Controls.Add(this.lb_folk, 2, 5);
            this.tableLayoutPanel2.Controls.Add(this.lb_num, 2, 4);
            this.tableLayoutPanel2.Controls.Add(this.lb_birth, 2, 3);
            this.tableLayoutPanel2.Controls.Add(this.label7, 1, 4);
            this.tableLayoutPanel2.Controls.Add(this.label1, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.label2, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.label3, 1, 3);
            this.tableLayoutPanel2.Controls.Add(this.label8, 1, 5);
            this.tableLayoutPanel2.Controls.Add(this.label6, 1, 6);
            this.tableLayoutPanel2.Controls.Add(this.label5, 1, 7);
            this.tableLayoutPanel2.Controls.Add(this.pb_photo, 0, 1);
            this.tableLayoutPanel2.Controls.Add(this.label4, 0, 7);
            this.tableLayoutPanel2.Controls.Add(this.lb_name, 2, 1);
            this.tableLayoutPanel2.Controls.Add(this.lb_sex, 2, 2);
            this.tableLayoutPanel2.Controls.Add(this.PictureBox_LiveBack, 0, 9);
            this.tableLayoutPanel2.Controls.Add(this.label9, 1, 8);
            this.tableLayoutPanel2.Controls.Add(this.lb_expire, 2, 8);
            this.tableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel2.Location = new System.Drawing.Point(3, 603);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 10;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50F));
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(1744, 822);
            this.tableLayoutPanel2.TabIndex = 0;
            // 
            // lb_address
            // 
            this.lb_address.AutoSize = true;
            this.lb_address.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_address.Location = new System.Drawing.Point(523, 320);
            this.lb_address.Name = "lb_address";
            this.lb_address.Size = new System.Drawing.Size(1218, 50);
            this.lb_address.TabIndex = 22;
            this.lb_address.Text = "未知";
            this.lb_address.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lb_Agency
            // 
            this.lb_Agency.AutoSize = true;
            this.lb_Agency.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_Agency.Location = new System.Drawing.Point(523, 270);
            this.lb_Agency.Name = "lb_Agency";
            this.lb_Agency.Size = new System.Drawing.Size(1218, 50);
            this.lb_Agency.TabIndex = 21;
            this.lb_Agency.Text = "未知";
            this.lb_Agency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lb_folk
            // 
            this.lb_folk.AutoSize = true;
            this.lb_folk.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_folk.Location = new System.Drawing.Point(523, 220);
            this.lb_folk.Name = "lb_folk";
            this.lb_folk.Size = new System.Drawing.Size(1218, 50);
            this.lb_folk.TabIndex = 17;
            this.lb_folk.Text = "未知";
            this.lb_folk.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lb_num
            // 
            this.lb_num.AutoSize = true;
            this.lb_num.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_num.Location = new System.Drawing.Point(523, 170);
            this.lb_num.Name = "lb_num";
            this.lb_num.Size = new System.Drawing.Size(1218, 50);
            this.lb_num.TabIndex = 16;
            this.lb_num.Text = "未知";
            this.lb_num.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lb_birth
            // 
            this.lb_birth.AutoSize = true;
            this.lb_birth.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_birth.Location = new System.Drawing.Point(523, 120);
            this.lb_birth.Name = "lb_birth";
            this.lb_birth.Size = new System.Drawing.Size(1218, 50);
            this.lb_birth.TabIndex = 15;
            this.lb_birth.Text = "未知";
            this.lb_birth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label7.Location = new System.Drawing.Point(323, 170);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(194, 50);
            this.label7.TabIndex = 6;
            this.label7.Text = "身份证号：";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label1.Location = new System.Drawing.Point(323, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(194, 50);
            this.label1.TabIndex = 0;
            this.label1.Text = "姓名：";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label2.Location = new System.Drawing.Point(323, 70);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(194, 50);
            this.label2.TabIndex = 1;
            this.label2.Text = "性别：";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label3.Location = new System.Drawing.Point(323, 120);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(194, 50);
            this.label3.TabIndex = 2;
            this.label3.Text = "出生日期：";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.label8.Location = new System.Drawing.Point(323, 220);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(194, 50);
            this.label8.TabIndex = 7;
            this.label8.Text = "民族：";
            this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label6.Location = new System.Drawing.Point(323, 270);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(194, 50);
            this.label6.TabIndex = 5;
            this.label6.Text = "发证机关：";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label5.Location = new System.Drawing.Point(323, 320);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(194, 50);
            this.label5.TabIndex = 4;
            this.label5.Text = "地址：";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // pb_photo
            // 
            this.pb_photo.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.pb_photo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pb_photo.Location = new System.Drawing.Point(3, 23);
            this.pb_photo.Name = "pb_photo";
            this.tableLayoutPanel2.SetRowSpan(this.pb_photo, 6);
            this.pb_photo.Size = new System.Drawing.Size(314, 294);
            this.pb_photo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pb_photo.TabIndex = 8;
            this.pb_photo.TabStop = false;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label4.Location = new System.Drawing.Point(3, 320);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(314, 50);
            this.label4.TabIndex = 9;
            this.label4.Text = "头像";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lb_name
            // 
            this.lb_name.AutoSize = true;
            this.lb_name.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_name.Location = new System.Drawing.Point(523, 20);
            this.lb_name.Name = "lb_name";
            this.lb_name.Size = new System.Drawing.Size(1218, 50);
            this.lb_name.TabIndex = 10;
            this.lb_name.Text = "未知";
            this.lb_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lb_sex
            // 
            this.lb_sex.AutoSize = true;
            this.lb_sex.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_sex.Location = new System.Drawing.Point(523, 70);
            this.lb_sex.Name = "lb_sex";
            this.lb_sex.Size = new System.Drawing.Size(1218, 50);
            this.lb_sex.TabIndex = 11;
            this.lb_sex.Text = "未知";
            this.lb_sex.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // PictureBox_LiveBack
            // 
            this.PictureBox_LiveBack.BackColor = System.Drawing.Color.Gainsboro;
            this.PictureBox_LiveBack.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PictureBox_LiveBack.Location = new System.Drawing.Point(3, 423);
            this.PictureBox_LiveBack.Name = "PictureBox_LiveBack";
            this.PictureBox_LiveBack.Size = new System.Drawing.Size(314, 396);
            this.PictureBox_LiveBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.PictureBox_LiveBack.TabIndex = 23;
            this.PictureBox_LiveBack.TabStop = false;
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label9.Location = new System.Drawing.Point(323, 370);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(194, 50);
            this.label9.TabIndex = 24;
            this.label9.Text = "有效期：";
            this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // lb_expire
            // 
            this.lb_expire.AutoSize = true;
            this.lb_expire.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lb_expire.Location = new System.Drawing.Point(523, 370);
            this.lb_expire.Name = "lb_expire";
            this.lb_expire.Size = new System.Drawing.Size(1218, 50);
            this.lb_expire.TabIndex = 25;
            this.lb_expire.Text = "未知";
            this.lb_expire.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.AutoScroll = true;
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 800F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.tableLayoutPanel2, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.pb_video, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.list_state, 1, 0);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 600F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(1750, 1428);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // list_state
            // 
            this.list_state.BackColor = System.Drawing.SystemColors.Menu;
            this.list_state.Dock = System.Windows.Forms.DockStyle.Fill;
            this.list_state.FormattingEnabled = true;
            this.list_state.HorizontalScrollbar = true;
            this.list_state.ItemHeight = 30;
            this.list_state.Location = new System.Drawing.Point(810, 10);
            this.list_state.Margin = new System.Windows.Forms.Padding(10, 10, 10, 2);
            this.list_state.Name = "list_state";
            this.list_state.Size = new System.Drawing.Size(930, 588);
            this.list_state.TabIndex = 2;
            // 
            // tBox_VideoShow
            // 
            this.tBox_VideoShow.Enabled = true;
            this.tBox_VideoShow.Interval = 50;
            this.tBox_VideoShow.Tick += new System.EventHandler(this.tBox_VideoShow_Tick);
            // 
            // TALNOTIX_GWQ_RZBD
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(15F, 30F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(1750, 1428);
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "TALNOTIX_GWQ_RZBD";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "人证比对";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.TALNOTIX_GWQ_RZBD_FormClosing);
            this.Load += new System.EventHandler(this.TALNOTIX_GWQ_RZBD_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pb_video)).EndInit();
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pb_photo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PictureBox_LiveBack)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.PictureBox pb_video;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label lb_address;
        private System.Windows.Forms.Label lb_Agency;
        private System.Windows.Forms.Label lb_folk;
        private System.Windows.Forms.Label lb_num;
        private System.Windows.Forms.Label lb_birth;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.PictureBox pb_photo;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label lb_name;
        private System.Windows.Forms.Label lb_sex;
        private System.Windows.Forms.ListBox list_state;
        private System.Windows.Forms.PictureBox PictureBox_LiveBack;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label lb_expire;
        private System.Windows.Forms.Timer tBox_VideoShow;
    }
}
