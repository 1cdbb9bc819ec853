<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class YWSplitItem
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.chkSel = New System.Windows.Forms.CheckBox
        Me.cboYWXL = New System.Windows.Forms.ComboBox
        Me.lvFWXX = New ZALRETO.FCListView
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkSel
        '
        Me.chkSel.AutoSize = True
        Me.chkSel.Location = New System.Drawing.Point(3, 6)
        Me.chkSel.Name = "chkSel"
        Me.chkSel.Size = New System.Drawing.Size(15, 14)
        Me.chkSel.TabIndex = 5
        Me.chkSel.UseVisualStyleBackColor = True
        '
        'cboYWXL
        '
        Me.cboYWXL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYWXL.FormattingEnabled = True
        Me.cboYWXL.Location = New System.Drawing.Point(23, 3)
        Me.cboYWXL.Name = "cboYWXL"
        Me.cboYWXL.Size = New System.Drawing.Size(188, 20)
        Me.cboYWXL.TabIndex = 4
        '
        'lvFWXX
        '
        Me.lvFWXX.AlternatingShowColor = False
        Me.lvFWXX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvFWXX.BackColor = System.Drawing.Color.White
        Me.lvFWXX.CheckBoxes = True
        Me.lvFWXX.DataFileName = Nothing
        Me.lvFWXX.FullRowSelect = True
        Me.lvFWXX.GridLines = True
        Me.lvFWXX.Location = New System.Drawing.Point(3, 29)
        Me.lvFWXX.Name = "lvFWXX"
        Me.lvFWXX.PerPageNum = 20
        Me.lvFWXX.Size = New System.Drawing.Size(426, 58)
        Me.lvFWXX.TabIndex = 6
        Me.lvFWXX.UseCompatibleStateImageBehavior = False
        Me.lvFWXX.View = System.Windows.Forms.View.Details
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Location = New System.Drawing.Point(217, 5)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(72, 16)
        Me.chkSelectAll.TabIndex = 8
        Me.chkSelectAll.Text = "房屋全选"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'YWSplitItem
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.lvFWXX)
        Me.Controls.Add(Me.chkSel)
        Me.Controls.Add(Me.cboYWXL)
        Me.Name = "YWSplitItem"
        Me.Size = New System.Drawing.Size(432, 90)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkSel As System.Windows.Forms.CheckBox
    Friend WithEvents cboYWXL As System.Windows.Forms.ComboBox
    Friend WithEvents lvFWXX As ZALRETO.FCListView
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
End Class
