<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm定制高级查询
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tvCXXM As FCTreeView
    Friend WithEvents dgCXTJ As FCDataGrid
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btn确定 As FCButton
    Friend WithEvents btn关闭 As FCButton
    Friend WithEvents mbi增加条件 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mbi删除条件 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mbi验证 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mbi导出 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mbi导入 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mbi查看定制条件 As System.Windows.Forms.ToolStripMenuItem

    'Windows 窗体设计器所必需的
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm定制高级查询))
        Me.ToolBar1 = New System.Windows.Forms.ToolStrip()
        Me.mbi增加条件 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mbi删除条件 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mbi验证 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mbi查看定制条件 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mbi导出 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mbi导入 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tvCXXM = New ZALRETO.FCTreeView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.dgCXTJ = New ZALRETO.FCDataGrid()
        Me.btn确定 = New ZALRETO.FCButton()
        Me.btn关闭 = New ZALRETO.FCButton()
        CType(Me.dgCXTJ, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Items.AddRange(New System.Windows.Forms.ToolStripMenuItem() {Me.mbi增加条件, Me.mbi删除条件, Me.mbi验证, Me.mbi查看定制条件, Me.mbi导出, Me.mbi导入})
        Me.ToolBar1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Size = New System.Drawing.Size(682, 26)
        Me.ToolBar1.TabIndex = 0
        Me.ToolBar1.Text = "ToolBar1"
        '
        'mbi增加条件
        '
        Me.mbi增加条件.ImageIndex = 4
        Me.mbi增加条件.Text = "增件条件"
        Me.mbi增加条件.ToolTipText = "增件条件"
        '
        'mbi删除条件
        '
        Me.mbi删除条件.ImageIndex = 6
        Me.mbi删除条件.Text = "删除条件"
        Me.mbi删除条件.ToolTipText = "删除条件"
        '
        'mbi验证
        '
        Me.mbi验证.ImageIndex = 3
        Me.mbi验证.Text = "验证"
        Me.mbi验证.ToolTipText = "验证"
        '
        'mbi查看定制条件
        '
        Me.mbi查看定制条件.ImageIndex = 7
        Me.mbi查看定制条件.Text = "查看定制条件"
        Me.mbi查看定制条件.ToolTipText = "查看定制条件"
        '
        'mbi导出
        '
        Me.mbi导出.ImageIndex = 0
        Me.mbi导出.Text = "导出"
        Me.mbi导出.ToolTipText = "导出"
        '
        'mbi导入
        '
        Me.mbi导入.ImageIndex = 1
        Me.mbi导入.Text = "导入"
        Me.mbi导入.ToolTipText = "导入"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        '
        'tvCXXM
        '
        Me.tvCXXM.CheckChildren = False
        Me.tvCXXM.DataSource = Nothing
        Me.tvCXXM.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvCXXM.FilePath = Nothing
        Me.tvCXXM.FilterExtend = Nothing
        Me.tvCXXM.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tvCXXM.GroupDisplayFiled = Nothing
        Me.tvCXXM.GroupFilterField = Nothing
        Me.tvCXXM.GroupImageIndex = Nothing
        Me.tvCXXM.GroupIndex = Nothing
        Me.tvCXXM.GroupValueFiled = Nothing
        Me.tvCXXM.ItemHeight = 20
        Me.tvCXXM.Location = New System.Drawing.Point(0, 26)
        Me.tvCXXM.Name = "tvCXXM"
        Me.tvCXXM.PathName = Nothing
        Me.tvCXXM.ShowPopMenu = True
        Me.tvCXXM.Size = New System.Drawing.Size(128, 382)
        Me.tvCXXM.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(128, 26)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 382)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'dgCXTJ
        '
        Me.dgCXTJ.AllowDGSorting = True
        Me.dgCXTJ.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgCXTJ.CaptionVisible = False
        Me.dgCXTJ.DataMember = ""
        Me.dgCXTJ.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgCXTJ.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.dgCXTJ.ForeColor = System.Drawing.Color.Black
        Me.dgCXTJ.GridLineColor = System.Drawing.Color.Black
        Me.dgCXTJ.HeaderBackColor = System.Drawing.Color.GreenYellow
        Me.dgCXTJ.HeaderFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dgCXTJ.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgCXTJ.InputCheckNull = False
        Me.dgCXTJ.Location = New System.Drawing.Point(132, 26)
        Me.dgCXTJ.Name = "dgCXTJ"
        Me.dgCXTJ.NotNullColumns = Nothing
        Me.dgCXTJ.RowFilter = Nothing
        Me.dgCXTJ.SelectionBackColor = System.Drawing.Color.Red
        Me.dgCXTJ.Size = New System.Drawing.Size(550, 341)
        Me.dgCXTJ.TabIndex = 3
        '
        'btn确定
        '
        Me.btn确定.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn确定.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn确定.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn确定.Location = New System.Drawing.Point(514, 373)
        Me.btn确定.Name = "btn确定"
        Me.btn确定.Size = New System.Drawing.Size(75, 23)
        Me.btn确定.TabIndex = 4
        Me.btn确定.Text = "确定(&O)"
        '
        'btn关闭
        '
        Me.btn关闭.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn关闭.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn关闭.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn关闭.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn关闭.Location = New System.Drawing.Point(595, 373)
        Me.btn关闭.Name = "btn关闭"
        Me.btn关闭.Size = New System.Drawing.Size(75, 23)
        Me.btn关闭.TabIndex = 4
        Me.btn关闭.Text = "关闭(&C)"
        '
        'Frm定制高级查询
        '
        Me.AcceptButton = Me.btn确定
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 16)
        Me.CancelButton = Me.btn关闭
        Me.ClientSize = New System.Drawing.Size(682, 408)
        Me.Controls.Add(Me.btn确定)
        Me.Controls.Add(Me.dgCXTJ)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.tvCXXM)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.btn关闭)
        Me.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm定制高级查询"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "定制高级查询"
        CType(Me.dgCXTJ, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
