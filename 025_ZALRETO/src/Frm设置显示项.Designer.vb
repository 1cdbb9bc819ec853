<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm设置显示项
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkCol As ZALRETO.FCCheckList
    Friend WithEvents btnUp As ZALRETO.FCButton
    Friend WithEvents btnDown As ZALRETO.FCButton
    Friend WithEvents btnShow As ZALRETO.FCButton
    Friend WithEvents btnHide As ZALRETO.FCButton
    Friend WithEvents txtWidth As ZALRETO.NumTextBox
    Friend WithEvents txtHeadText As System.Windows.Forms.TextBox
    Friend WithEvents comboAlign As System.Windows.Forms.ComboBox
    Friend WithEvents btnOK As ZALRETO.FCButton
    Friend WithEvents btnCancel As ZALRETO.FCButton
    Friend WithEvents btnModify As ZALRETO.FCButton
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnModify = New ZALRETO.FCButton()
        Me.btnHide = New ZALRETO.FCButton()
        Me.btnShow = New ZALRETO.FCButton()
        Me.btnDown = New ZALRETO.FCButton()
        Me.btnCancel = New ZALRETO.FCButton()
        Me.btnOK = New ZALRETO.FCButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkCol = New ZALRETO.FCCheckList()
        Me.btnUp = New ZALRETO.FCButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHeadText = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.comboAlign = New System.Windows.Forms.ComboBox()
        Me.txtWidth = New ZALRETO.NumTextBox()
        Me.chkSelAll = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnModify
        '
        Me.btnModify.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnModify.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnModify.Location = New System.Drawing.Point(213, 184)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 23)
        Me.btnModify.TabIndex = 5
        Me.btnModify.Text = "修改(&M)"
        '
        'btnHide
        '
        Me.btnHide.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnHide.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnHide.Location = New System.Drawing.Point(213, 146)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(75, 23)
        Me.btnHide.TabIndex = 4
        Me.btnHide.Text = "隐藏(&H)"
        '
        'btnShow
        '
        Me.btnShow.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnShow.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnShow.Location = New System.Drawing.Point(213, 108)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(75, 23)
        Me.btnShow.TabIndex = 3
        Me.btnShow.Text = "显示(&S)"
        '
        'btnDown
        '
        Me.btnDown.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnDown.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnDown.Location = New System.Drawing.Point(213, 70)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(75, 23)
        Me.btnDown.TabIndex = 2
        Me.btnDown.Text = "下移(&N)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(211, 366)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(130, 366)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "确定(&O)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 12)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "请设置列信息"
        '
        'chkCol
        '
        Me.chkCol.Location = New System.Drawing.Point(13, 32)
        Me.chkCol.Name = "chkCol"
        Me.chkCol.Size = New System.Drawing.Size(194, 180)
        Me.chkCol.TabIndex = 0
        '
        'btnUp
        '
        Me.btnUp.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btnUp.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnUp.Location = New System.Drawing.Point(213, 32)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(75, 23)
        Me.btnUp.TabIndex = 1
        Me.btnUp.Text = "上移(&P)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtHeadText)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.comboAlign)
        Me.GroupBox1.Controls.Add(Me.txtWidth)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 248)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(280, 112)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "列信息"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(66, 53)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "列名称"
        '
        'txtHeadText
        '
        Me.txtHeadText.Location = New System.Drawing.Point(128, 49)
        Me.txtHeadText.Name = "txtHeadText"
        Me.txtHeadText.Size = New System.Drawing.Size(144, 21)
        Me.txtHeadText.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(51, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "对齐方式"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 12)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "所选栏的宽度（像素）"
        '
        'comboAlign
        '
        Me.comboAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboAlign.Items.AddRange(New Object() {"左对齐", "右对齐", "中间对齐"})
        Me.comboAlign.Location = New System.Drawing.Point(128, 79)
        Me.comboAlign.Name = "comboAlign"
        Me.comboAlign.Size = New System.Drawing.Size(144, 20)
        Me.comboAlign.TabIndex = 2
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(168, 20)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(104, 21)
        Me.txtWidth.TabIndex = 0
        '
        'chkSelAll
        '
        Me.chkSelAll.Location = New System.Drawing.Point(16, 221)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(112, 24)
        Me.chkSelAll.TabIndex = 21
        Me.chkSelAll.Text = "全选/全不选"
        '
        'Frm设置显示项
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(298, 396)
        Me.Controls.Add(Me.chkSelAll)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkCol)
        Me.Controls.Add(Me.btnModify)
        Me.Controls.Add(Me.btnHide)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnUp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm设置显示项"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "设置显示项"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
