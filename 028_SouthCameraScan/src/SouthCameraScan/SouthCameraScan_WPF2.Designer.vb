Namespace SouthCameraScan
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SouthCameraScan_WPF2
    Inherits System.Windows.Forms.UserControl

    'UserControl1 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SouthCameraScan_WPF2))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnPhoto = New System.Windows.Forms.Button
        Me.btnAppend = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.btnDelPhoto = New System.Windows.Forms.Button
        Me.btnPhotoSet = New System.Windows.Forms.Button
        Me.btnDelPic = New System.Windows.Forms.Button
        Me.tbcMain = New System.Windows.Forms.TabControl
        Me.tpBrow = New System.Windows.Forms.TabPage
        Me.spcBrow = New System.Windows.Forms.SplitContainer
        Me.picView = New System.Windows.Forms.PictureBox
        Me.labPicName = New System.Windows.Forms.Label
        Me.tpPhoto = New System.Windows.Forms.TabPage
        Me.spcPhoto = New System.Windows.Forms.SplitContainer
        Me.myCannon = New SouthCannon.SouthCannon
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblPre = New System.Windows.Forms.Label
        Me.lblNext = New System.Windows.Forms.Label
        Me.pnlNavigate = New ZALRETO.FCPictureNavigationWPF
        Me.spcPic = New System.Windows.Forms.SplitContainer
        Me.tbcMain.SuspendLayout()
        Me.tpBrow.SuspendLayout()
        Me.spcBrow.Panel1.SuspendLayout()
        Me.spcBrow.Panel2.SuspendLayout()
        Me.spcBrow.SuspendLayout()
        CType(Me.picView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpPhoto.SuspendLayout()
        Me.spcPhoto.Panel1.SuspendLayout()
        Me.spcPhoto.Panel2.SuspendLayout()
        Me.spcPhoto.SuspendLayout()
        CType(Me.myCannon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spcPic.Panel1.SuspendLayout()
        Me.spcPic.Panel2.SuspendLayout()
        Me.spcPic.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPhoto
        '
        Me.btnPhoto.Image = My.Resources.Resources.拍照
        Me.btnPhoto.Location = New System.Drawing.Point(11, 2)
        Me.btnPhoto.Name = "btnPhoto"
        Me.btnPhoto.Size = New System.Drawing.Size(35, 22)
        Me.btnPhoto.TabIndex = 0
        Me.btnPhoto.Tag = "拍照"
        Me.ToolTip1.SetToolTip(Me.btnPhoto, "拍照")
        Me.btnPhoto.UseVisualStyleBackColor = True
        '
        'btnAppend
        '
        Me.btnAppend.Image = My.Resources.Resources.追加
        Me.btnAppend.Location = New System.Drawing.Point(52, 2)
        Me.btnAppend.Name = "btnAppend"
        Me.btnAppend.Size = New System.Drawing.Size(35, 22)
        Me.btnAppend.TabIndex = 0
        Me.btnAppend.Tag = "追加"
        Me.ToolTip1.SetToolTip(Me.btnAppend, "追加")
        Me.btnAppend.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Image = My.Resources.Resources.替换
        Me.btnReplace.Location = New System.Drawing.Point(93, 2)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(35, 22)
        Me.btnReplace.TabIndex = 0
        Me.btnReplace.Tag = "替换"
        Me.ToolTip1.SetToolTip(Me.btnReplace, "替换")
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnDelPhoto
        '
        Me.btnDelPhoto.Image = My.Resources.Resources.删除
        Me.btnDelPhoto.Location = New System.Drawing.Point(134, 2)
        Me.btnDelPhoto.Name = "btnDelPhoto"
        Me.btnDelPhoto.Size = New System.Drawing.Size(35, 22)
        Me.btnDelPhoto.TabIndex = 0
        Me.btnDelPhoto.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.btnDelPhoto, "删除")
        Me.btnDelPhoto.UseVisualStyleBackColor = True
        '
        'btnPhotoSet
        '
        Me.btnPhotoSet.Image = My.Resources.Resources.相机设置
        Me.btnPhotoSet.Location = New System.Drawing.Point(175, 2)
        Me.btnPhotoSet.Name = "btnPhotoSet"
        Me.btnPhotoSet.Size = New System.Drawing.Size(35, 22)
        Me.btnPhotoSet.TabIndex = 0
        Me.btnPhotoSet.Tag = "相机设置"
        Me.ToolTip1.SetToolTip(Me.btnPhotoSet, "相机设置")
        Me.btnPhotoSet.UseVisualStyleBackColor = True
        '
        'btnDelPic
        '
        Me.btnDelPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelPic.Image = My.Resources.Resources.删除
        Me.btnDelPic.Location = New System.Drawing.Point(574, 2)
        Me.btnDelPic.Name = "btnDelPic"
        Me.btnDelPic.Size = New System.Drawing.Size(35, 22)
        Me.btnDelPic.TabIndex = 0
        Me.btnDelPic.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.btnDelPic, "删除")
        Me.btnDelPic.UseVisualStyleBackColor = True
        Me.btnDelPic.Visible = False
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tpBrow)
        Me.tbcMain.Controls.Add(Me.tpPhoto)
        Me.tbcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcMain.Location = New System.Drawing.Point(0, 0)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(631, 437)
        Me.tbcMain.TabIndex = 0
        '
        'tpBrow
        '
        Me.tpBrow.BackColor = System.Drawing.SystemColors.Control
        Me.tpBrow.Controls.Add(Me.spcBrow)
        Me.tpBrow.Location = New System.Drawing.Point(4, 22)
        Me.tpBrow.Name = "tpBrow"
        Me.tpBrow.Padding = New System.Windows.Forms.Padding(3)
        Me.tpBrow.Size = New System.Drawing.Size(623, 411)
        Me.tpBrow.TabIndex = 0
        Me.tpBrow.Text = "浏览视图"
        '
        'spcBrow
        '
        Me.spcBrow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcBrow.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spcBrow.Location = New System.Drawing.Point(3, 3)
        Me.spcBrow.Name = "spcBrow"
        Me.spcBrow.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcBrow.Panel1
        '
        Me.spcBrow.Panel1.Controls.Add(Me.picView)
        '
        'spcBrow.Panel2
        '
        Me.spcBrow.Panel2.Controls.Add(Me.labPicName)
        Me.spcBrow.Panel2.Controls.Add(Me.btnDelPic)
        Me.spcBrow.Size = New System.Drawing.Size(617, 405)
        Me.spcBrow.SplitterDistance = 379
        Me.spcBrow.SplitterWidth = 1
        Me.spcBrow.TabIndex = 0
        '
        'picView
        '
        Me.picView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picView.Location = New System.Drawing.Point(0, 0)
        Me.picView.Name = "picView"
        Me.picView.Size = New System.Drawing.Size(617, 379)
        Me.picView.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picView.TabIndex = 0
        Me.picView.TabStop = False
        '
        'labPicName
        '
        Me.labPicName.AutoSize = True
        Me.labPicName.Location = New System.Drawing.Point(7, 7)
        Me.labPicName.Name = "labPicName"
        Me.labPicName.Size = New System.Drawing.Size(137, 12)
        Me.labPicName.TabIndex = 1
        Me.labPicName.Text = "房产买卖审批表--第一页"
        '
        'tpPhoto
        '
        Me.tpPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.tpPhoto.Controls.Add(Me.spcPhoto)
        Me.tpPhoto.Location = New System.Drawing.Point(4, 22)
        Me.tpPhoto.Name = "tpPhoto"
        Me.tpPhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPhoto.Size = New System.Drawing.Size(623, 411)
        Me.tpPhoto.TabIndex = 1
        Me.tpPhoto.Text = "拍照视图"
        '
        'spcPhoto
        '
        Me.spcPhoto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcPhoto.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spcPhoto.IsSplitterFixed = True
        Me.spcPhoto.Location = New System.Drawing.Point(3, 3)
        Me.spcPhoto.Name = "spcPhoto"
        Me.spcPhoto.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcPhoto.Panel1
        '
        Me.spcPhoto.Panel1.Controls.Add(Me.myCannon)
        '
        'spcPhoto.Panel2
        '
        Me.spcPhoto.Panel2.Controls.Add(Me.lblStatus)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnPhotoSet)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnDelPhoto)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnReplace)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnAppend)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnPhoto)
        Me.spcPhoto.Size = New System.Drawing.Size(617, 405)
        Me.spcPhoto.SplitterDistance = 379
        Me.spcPhoto.SplitterWidth = 1
        Me.spcPhoto.TabIndex = 0
        '
        'myCannon
        '
        Me.myCannon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.myCannon.Enabled = True
        Me.myCannon.Location = New System.Drawing.Point(0, 0)
        Me.myCannon.Name = "myCannon"
        Me.myCannon.OcxState = CType(resources.GetObject("myCannon.OcxState"), System.Windows.Forms.AxHost.State)
        Me.myCannon.Size = New System.Drawing.Size(617, 379)
        Me.myCannon.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(484, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(41, 12)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "      "
        '
        'lblPre
        '
        Me.lblPre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPre.Image = CType(resources.GetObject("lblPre.Image"), System.Drawing.Image)
        Me.lblPre.Location = New System.Drawing.Point(16, 34)
        Me.lblPre.Name = "lblPre"
        Me.lblPre.Size = New System.Drawing.Size(40, 42)
        Me.lblPre.TabIndex = 2
        Me.lblPre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNext
        '
        Me.lblNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNext.Image = CType(resources.GetObject("lblNext.Image"), System.Drawing.Image)
        Me.lblNext.Location = New System.Drawing.Point(576, 32)
        Me.lblNext.Name = "lblNext"
        Me.lblNext.Size = New System.Drawing.Size(40, 42)
        Me.lblNext.TabIndex = 3
        Me.lblNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlNavigate
        '
        Me.pnlNavigate.AllowDrag = False
        Me.pnlNavigate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNavigate.CellHeight = 20
        Me.pnlNavigate.CellSep = 5
        Me.pnlNavigate.CellVSep = 5
        Me.pnlNavigate.CellWidth = 30
        Me.pnlNavigate.CtrlKey = False
        Me.pnlNavigate.FixHeight = False
        Me.pnlNavigate.FixPerPageCount = True
        Me.pnlNavigate.FixWidth = False
        Me.pnlNavigate.Location = New System.Drawing.Point(64, 7)
        Me.pnlNavigate.MultiSelect = True
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.PageShow = True
        Me.pnlNavigate.PerPageCount = 5
        Me.pnlNavigate.SelectedIndex = -1
        Me.pnlNavigate.SelectedIndexs = New Integer(-1) {}
        Me.pnlNavigate.SelectedItem = Nothing
        Me.pnlNavigate.SelectedItems = CType(resources.GetObject("pnlNavigate.SelectedItems"), System.Collections.ArrayList)
        Me.pnlNavigate.ShiftKey = False
        Me.pnlNavigate.Size = New System.Drawing.Size(504, 97)
        Me.pnlNavigate.TabIndex = 4
        '
        'spcPic
        '
        Me.spcPic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcPic.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcPic.IsSplitterFixed = True
        Me.spcPic.Location = New System.Drawing.Point(0, 0)
        Me.spcPic.Name = "spcPic"
        Me.spcPic.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcPic.Panel1
        '
        Me.spcPic.Panel1.Controls.Add(Me.pnlNavigate)
        Me.spcPic.Panel1.Controls.Add(Me.lblNext)
        Me.spcPic.Panel1.Controls.Add(Me.lblPre)
        '
        'spcPic.Panel2
        '
        Me.spcPic.Panel2.Controls.Add(Me.tbcMain)
        Me.spcPic.Size = New System.Drawing.Size(631, 549)
        Me.spcPic.SplitterDistance = 111
        Me.spcPic.SplitterWidth = 1
        Me.spcPic.TabIndex = 1
        '
        'SouthCameraScan_WPF2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spcPic)
        Me.Name = "SouthCameraScan_WPF2"
        Me.Size = New System.Drawing.Size(631, 549)
        Me.tbcMain.ResumeLayout(False)
        Me.tpBrow.ResumeLayout(False)
        Me.spcBrow.Panel1.ResumeLayout(False)
        Me.spcBrow.Panel2.ResumeLayout(False)
        Me.spcBrow.Panel2.PerformLayout()
        Me.spcBrow.ResumeLayout(False)
        CType(Me.picView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpPhoto.ResumeLayout(False)
        Me.spcPhoto.Panel1.ResumeLayout(False)
        Me.spcPhoto.Panel2.ResumeLayout(False)
        Me.spcPhoto.Panel2.PerformLayout()
        Me.spcPhoto.ResumeLayout(False)
        CType(Me.myCannon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spcPic.Panel1.ResumeLayout(False)
        Me.spcPic.Panel2.ResumeLayout(False)
        Me.spcPic.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpBrow As System.Windows.Forms.TabPage
    Friend WithEvents spcBrow As System.Windows.Forms.SplitContainer
    Friend WithEvents labPicName As System.Windows.Forms.Label
    Friend WithEvents btnDelPic As System.Windows.Forms.Button
    Friend WithEvents tpPhoto As System.Windows.Forms.TabPage
    Friend WithEvents spcPhoto As System.Windows.Forms.SplitContainer
    Friend WithEvents myCannon As SouthCannon.SouthCannon
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnPhotoSet As System.Windows.Forms.Button
    Friend WithEvents btnDelPhoto As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents btnAppend As System.Windows.Forms.Button
    Friend WithEvents btnPhoto As System.Windows.Forms.Button
    Friend WithEvents lblPre As System.Windows.Forms.Label
    Friend WithEvents lblNext As System.Windows.Forms.Label
    Friend WithEvents pnlNavigate As ZALRETO.FCPictureNavigationWPF
    Friend WithEvents spcPic As System.Windows.Forms.SplitContainer
    Friend WithEvents picView As System.Windows.Forms.PictureBox

End Class
End Namespace
