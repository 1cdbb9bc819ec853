<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm打印设置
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn设置 As System.Windows.Forms.Button
    Friend WithEvents btn取消 As System.Windows.Forms.Button
    Friend WithEvents combo纸型 As System.Windows.Forms.ComboBox
    Friend WithEvents combo颜色 As System.Windows.Forms.ComboBox
    Friend WithEvents combo质量 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents combo打印机 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt比例 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbt纵向 As System.Windows.Forms.RadioButton
    Friend WithEvents rbt横向 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chk自动边距 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents txtUp As System.Windows.Forms.TextBox
    Friend WithEvents txtDown As System.Windows.Forms.TextBox

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtRight = New System.Windows.Forms.TextBox
        Me.txtLeft = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.chk自动边距 = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtUp = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtDown = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbt纵向 = New System.Windows.Forms.RadioButton
        Me.rbt横向 = New System.Windows.Forms.RadioButton
        Me.txt比例 = New System.Windows.Forms.TextBox
        Me.combo纸型 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.combo颜色 = New System.Windows.Forms.ComboBox
        Me.combo质量 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.combo打印机 = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btn设置 = New System.Windows.Forms.Button
        Me.btn取消 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.txt比例)
        Me.GroupBox1.Controls.Add(Me.combo纸型)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.combo颜色)
        Me.GroupBox1.Controls.Add(Me.combo质量)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.combo打印机)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 248)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "打印设置"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtRight)
        Me.GroupBox3.Controls.Add(Me.txtLeft)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.chk自动边距)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.txtUp)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.txtDown)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Location = New System.Drawing.Point(100, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 80)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(144, 20)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(56, 21)
        Me.txtRight.TabIndex = 2
        '
        'txtLeft
        '
        Me.txtLeft.Location = New System.Drawing.Point(40, 20)
        Me.txtLeft.Name = "txtLeft"
        Me.txtLeft.Size = New System.Drawing.Size(56, 21)
        Me.txtLeft.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "左"
        '
        'chk自动边距
        '
        Me.chk自动边距.Location = New System.Drawing.Point(8, -3)
        Me.chk自动边距.Name = "chk自动边距"
        Me.chk自动边距.Size = New System.Drawing.Size(152, 27)
        Me.chk自动边距.TabIndex = 0
        Me.chk自动边距.Text = "自动调整页边距(毫米)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "上"
        '
        'txtUp
        '
        Me.txtUp.Location = New System.Drawing.Point(40, 48)
        Me.txtUp.Name = "txtUp"
        Me.txtUp.Size = New System.Drawing.Size(56, 21)
        Me.txtUp.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(112, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 12)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "右"
        '
        'txtDown
        '
        Me.txtDown.Location = New System.Drawing.Point(144, 48)
        Me.txtDown.Name = "txtDown"
        Me.txtDown.Size = New System.Drawing.Size(56, 21)
        Me.txtDown.TabIndex = 2
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(112, 52)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 12)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "下"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbt纵向)
        Me.GroupBox2.Controls.Add(Me.rbt横向)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(80, 80)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "方向"
        '
        'rbt纵向
        '
        Me.rbt纵向.Checked = True
        Me.rbt纵向.Location = New System.Drawing.Point(8, 16)
        Me.rbt纵向.Name = "rbt纵向"
        Me.rbt纵向.Size = New System.Drawing.Size(64, 24)
        Me.rbt纵向.TabIndex = 0
        Me.rbt纵向.TabStop = True
        Me.rbt纵向.Text = "纵向"
        '
        'rbt横向
        '
        Me.rbt横向.Location = New System.Drawing.Point(8, 48)
        Me.rbt横向.Name = "rbt横向"
        Me.rbt横向.Size = New System.Drawing.Size(64, 24)
        Me.rbt横向.TabIndex = 0
        Me.rbt横向.Text = "横向"
        '
        'txt比例
        '
        Me.txt比例.Location = New System.Drawing.Point(100, 212)
        Me.txt比例.Name = "txt比例"
        Me.txt比例.Size = New System.Drawing.Size(80, 21)
        Me.txt比例.TabIndex = 2
        '
        'combo纸型
        '
        Me.combo纸型.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo纸型.Location = New System.Drawing.Point(68, 56)
        Me.combo纸型.Name = "combo纸型"
        Me.combo纸型.Size = New System.Drawing.Size(240, 20)
        Me.combo纸型.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "纸型"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "颜色"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 216)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "图片打印比例"
        '
        'combo颜色
        '
        Me.combo颜色.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo颜色.Location = New System.Drawing.Point(52, 181)
        Me.combo颜色.Name = "combo颜色"
        Me.combo颜色.Size = New System.Drawing.Size(80, 20)
        Me.combo颜色.TabIndex = 1
        '
        'combo质量
        '
        Me.combo质量.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo质量.Location = New System.Drawing.Point(228, 181)
        Me.combo质量.Name = "combo质量"
        Me.combo质量.Size = New System.Drawing.Size(80, 20)
        Me.combo质量.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "打印机"
        '
        'combo打印机
        '
        Me.combo打印机.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo打印机.Location = New System.Drawing.Point(68, 24)
        Me.combo打印机.Name = "combo打印机"
        Me.combo打印机.Size = New System.Drawing.Size(240, 20)
        Me.combo打印机.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(188, 184)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "质量"
        '
        'btn设置
        '
        Me.btn设置.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn设置.Location = New System.Drawing.Point(168, 262)
        Me.btn设置.Name = "btn设置"
        Me.btn设置.Size = New System.Drawing.Size(75, 23)
        Me.btn设置.TabIndex = 1
        Me.btn设置.Text = "设置(&S)"
        '
        'btn取消
        '
        Me.btn取消.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn取消.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn取消.Location = New System.Drawing.Point(249, 262)
        Me.btn取消.Name = "btn取消"
        Me.btn取消.Size = New System.Drawing.Size(75, 23)
        Me.btn取消.TabIndex = 1
        Me.btn取消.Text = "取消(&C)"
        '
        'frm打印设置
        '
        Me.AcceptButton = Me.btn设置
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn取消
        Me.ClientSize = New System.Drawing.Size(334, 289)
        Me.Controls.Add(Me.btn设置)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn取消)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frm打印设置"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "打印设置"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
