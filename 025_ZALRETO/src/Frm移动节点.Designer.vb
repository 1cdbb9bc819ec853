<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm移动节点
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm移动节点))
        Me.btnConfirm = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.imageSTSC = New System.Windows.Forms.ImageList(Me.components)
        Me.tvMove = New ZALRETO.FCTreeView
        Me.SuspendLayout()
        '
        'btnConfirm
        '
        Me.btnConfirm.Location = New System.Drawing.Point(198, 259)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.btnConfirm.TabIndex = 1
        Me.btnConfirm.Text = "确认(&O)"
        Me.btnConfirm.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(279, 259)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'imageSTSC
        '
        Me.imageSTSC.ImageStream = CType(resources.GetObject("imageSTSC.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageSTSC.TransparentColor = System.Drawing.Color.Magenta
        Me.imageSTSC.Images.SetKeyName(0, "打开文件夹.bmp")
        Me.imageSTSC.Images.SetKeyName(1, "视图.bmp")
        '
        'tvMove
        '
        Me.tvMove.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.tvMove.CheckChildren = False
        Me.tvMove.DataSource = Nothing
        Me.tvMove.DisplayTextLength = -1
        Me.tvMove.FilePath = Nothing
        Me.tvMove.FilterExtend = Nothing
        Me.tvMove.GroupDisplayFiled = Nothing
        Me.tvMove.GroupFilterField = Nothing
        Me.tvMove.GroupImageIndex = Nothing
        Me.tvMove.GroupIndex = Nothing
        Me.tvMove.GroupTipField = Nothing
        Me.tvMove.GroupValueFiled = Nothing
        Me.tvMove.ImageIndex = 0
        Me.tvMove.ImageList = Me.imageSTSC
        Me.tvMove.Location = New System.Drawing.Point(12, 12)
        Me.tvMove.Name = "tvMove"
        Me.tvMove.PathName = Nothing
        Me.tvMove.SelectedImageIndex = 0
        Me.tvMove.ShowPopMenu = True
        Me.tvMove.Size = New System.Drawing.Size(342, 241)
        Me.tvMove.TabIndex = 0
        Me.tvMove.XMLPath = Nothing
        '
        'Frm移动节点
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 294)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnConfirm)
        Me.Controls.Add(Me.tvMove)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm移动节点"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Frm移动节点"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvMove As ZALRETO.FCTreeView
    Friend WithEvents btnConfirm As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents imageSTSC As System.Windows.Forms.ImageList
End Class
