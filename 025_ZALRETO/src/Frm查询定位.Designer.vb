<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm查询定位
    Inherits FCBaseForm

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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSearchCol As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents btnSearchNext As FCButton
    Friend WithEvents btnCancel As FCButton
    Friend WithEvents chkFull As System.Windows.Forms.CheckBox
    Friend WithEvents chkBig As System.Windows.Forms.CheckBox
    Friend WithEvents tmChk As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbtDown As System.Windows.Forms.RadioButton
    Friend WithEvents rbtUp As System.Windows.Forms.RadioButton

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboSearchCol = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.btnSearchNext = New FCButton()
        Me.btnCancel = New FCButton()
        Me.chkFull = New System.Windows.Forms.CheckBox()
        Me.chkBig = New System.Windows.Forms.CheckBox()
        Me.tmChk = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbtDown = New System.Windows.Forms.RadioButton()
        Me.rbtUp = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "查询列"
        '
        'cboSearchCol
        '
        Me.cboSearchCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSearchCol.Location = New System.Drawing.Point(64, 18)
        Me.cboSearchCol.Name = "cboSearchCol"
        Me.cboSearchCol.Size = New System.Drawing.Size(160, 20)
        Me.cboSearchCol.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "查询值"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(64, 49)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(160, 21)
        Me.txtValue.TabIndex = 3
        '
        'btnSearchNext
        '
        Me.btnSearchNext.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnSearchNext.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSearchNext.Location = New System.Drawing.Point(248, 16)
        Me.btnSearchNext.Name = "btnSearchNext"
        Me.btnSearchNext.Size = New System.Drawing.Size(96, 25)
        Me.btnSearchNext.TabIndex = 4
        Me.btnSearchNext.Text = "查找下一个(&F)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(248, 48)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "关闭(&C)"
        '
        'chkFull
        '
        Me.chkFull.Location = New System.Drawing.Point(8, 85)
        Me.chkFull.Name = "chkFull"
        Me.chkFull.Size = New System.Drawing.Size(88, 24)
        Me.chkFull.TabIndex = 5
        Me.chkFull.Text = "全字匹配"
        '
        'chkBig
        '
        Me.chkBig.Location = New System.Drawing.Point(8, 117)
        Me.chkBig.Name = "chkBig"
        Me.chkBig.Size = New System.Drawing.Size(104, 24)
        Me.chkBig.TabIndex = 5
        Me.chkBig.Text = "区分大小写"
        '
        'tmChk
        '
        Me.tmChk.Enabled = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboSearchCol)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtValue)
        Me.GroupBox1.Controls.Add(Me.btnSearchNext)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.chkFull)
        Me.GroupBox1.Controls.Add(Me.chkBig)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 145)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbtDown)
        Me.GroupBox2.Controls.Add(Me.rbtUp)
        Me.GroupBox2.Location = New System.Drawing.Point(120, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(224, 56)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "方向"
        '
        'rbtDown
        '
        Me.rbtDown.Checked = True
        Me.rbtDown.Location = New System.Drawing.Point(32, 24)
        Me.rbtDown.Name = "rbtDown"
        Me.rbtDown.Size = New System.Drawing.Size(64, 24)
        Me.rbtDown.TabIndex = 0
        Me.rbtDown.TabStop = True
        Me.rbtDown.Text = "向下"
        '
        'rbtUp
        '
        Me.rbtUp.Location = New System.Drawing.Point(128, 24)
        Me.rbtUp.Name = "rbtUp"
        Me.rbtUp.Size = New System.Drawing.Size(64, 24)
        Me.rbtUp.TabIndex = 0
        Me.rbtUp.Text = "向上"
        '
        'Frm查询定位
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(378, 159)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm查询定位"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "查询"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
