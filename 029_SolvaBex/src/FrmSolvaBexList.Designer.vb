<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSolvaBexList
    Inherits ZALRETO.FCBaseForm

    'Form 重写 Dispose，以清理组件列表。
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
        Me.spcMain = New System.Windows.Forms.SplitContainer
        Me.tvList = New ZALRETO.FCTreeView
        Me.pnlCell = New System.Windows.Forms.Panel
        Me.btnPrintAll = New System.Windows.Forms.Button
        Me.btnPrintCur = New System.Windows.Forms.Button
        Me.llblSelAll = New System.Windows.Forms.LinkLabel
        Me.llblUnSel = New System.Windows.Forms.LinkLabel
        Me.spcMain.Panel1.SuspendLayout()
        Me.spcMain.Panel2.SuspendLayout()
        Me.spcMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'spcMain
        '
        Me.spcMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spcMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spcMain.Location = New System.Drawing.Point(12, 12)
        Me.spcMain.Name = "spcMain"
        '
        'spcMain.Panel1
        '
        Me.spcMain.Panel1.Controls.Add(Me.tvList)
        '
        'spcMain.Panel2
        '
        Me.spcMain.Panel2.Controls.Add(Me.pnlCell)
        Me.spcMain.Size = New System.Drawing.Size(967, 627)
        Me.spcMain.SplitterDistance = 192
        Me.spcMain.SplitterWidth = 1
        Me.spcMain.TabIndex = 0
        '
        'tvList
        '
        Me.tvList.BackColor = System.Drawing.Color.White
        Me.tvList.CheckChildren = False
        Me.tvList.DataSource = Nothing
        Me.tvList.DisplayTextLength = -1
        Me.tvList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvList.FilePath = Nothing
        Me.tvList.FilterExtend = Nothing
        Me.tvList.GroupDisplayFiled = Nothing
        Me.tvList.GroupFilterField = Nothing
        Me.tvList.GroupImageIndex = Nothing
        Me.tvList.GroupIndex = Nothing
        Me.tvList.GroupTipField = Nothing
        Me.tvList.GroupValueFiled = Nothing
        Me.tvList.Indent = 20
        Me.tvList.ItemHeight = 20
        Me.tvList.Location = New System.Drawing.Point(0, 0)
        Me.tvList.Name = "tvList"
        Me.tvList.PathName = Nothing
        Me.tvList.ShowPopMenu = False
        Me.tvList.Size = New System.Drawing.Size(192, 627)
        Me.tvList.TabIndex = 0
        Me.tvList.XMLPath = Nothing
        '
        'pnlCell
        '
        Me.pnlCell.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCell.Location = New System.Drawing.Point(0, 0)
        Me.pnlCell.Name = "pnlCell"
        Me.pnlCell.Size = New System.Drawing.Size(774, 627)
        Me.pnlCell.TabIndex = 0
        '
        'btnPrintAll
        '
        Me.btnPrintAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintAll.Location = New System.Drawing.Point(859, 645)
        Me.btnPrintAll.Name = "btnPrintAll"
        Me.btnPrintAll.Size = New System.Drawing.Size(120, 23)
        Me.btnPrintAll.TabIndex = 1
        Me.btnPrintAll.Text = "打印全部表页(&A)"
        Me.btnPrintAll.UseVisualStyleBackColor = True
        '
        'btnPrintCur
        '
        Me.btnPrintCur.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrintCur.Location = New System.Drawing.Point(733, 645)
        Me.btnPrintCur.Name = "btnPrintCur"
        Me.btnPrintCur.Size = New System.Drawing.Size(120, 23)
        Me.btnPrintCur.TabIndex = 1
        Me.btnPrintCur.Text = "打印当前表页(&P)"
        Me.btnPrintCur.UseVisualStyleBackColor = True
        '
        'llblSelAll
        '
        Me.llblSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llblSelAll.AutoSize = True
        Me.llblSelAll.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.llblSelAll.Location = New System.Drawing.Point(37, 650)
        Me.llblSelAll.Name = "llblSelAll"
        Me.llblSelAll.Size = New System.Drawing.Size(53, 12)
        Me.llblSelAll.TabIndex = 2
        Me.llblSelAll.TabStop = True
        Me.llblSelAll.Text = "全部选择"
        '
        'llblUnSel
        '
        Me.llblUnSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.llblUnSel.AutoSize = True
        Me.llblUnSel.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llblUnSel.Location = New System.Drawing.Point(112, 650)
        Me.llblUnSel.Name = "llblUnSel"
        Me.llblUnSel.Size = New System.Drawing.Size(53, 12)
        Me.llblUnSel.TabIndex = 2
        Me.llblUnSel.TabStop = True
        Me.llblUnSel.Text = "取消选择"
        '
        'SolvaBexList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(991, 678)
        Me.Controls.Add(Me.llblUnSel)
        Me.Controls.Add(Me.llblSelAll)
        Me.Controls.Add(Me.btnPrintCur)
        Me.Controls.Add(Me.btnPrintAll)
        Me.Controls.Add(Me.spcMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SolvaBexList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "多表单打印"
        Me.spcMain.Panel1.ResumeLayout(False)
        Me.spcMain.Panel2.ResumeLayout(False)
        Me.spcMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents spcMain As System.Windows.Forms.SplitContainer
    Protected WithEvents btnPrintAll As System.Windows.Forms.Button
    Protected WithEvents btnPrintCur As System.Windows.Forms.Button
    Protected WithEvents llblSelAll As System.Windows.Forms.LinkLabel
    Protected WithEvents llblUnSel As System.Windows.Forms.LinkLabel
    Protected WithEvents tvList As ZALRETO.FCTreeView
    Protected WithEvents pnlCell As System.Windows.Forms.Panel
End Class
