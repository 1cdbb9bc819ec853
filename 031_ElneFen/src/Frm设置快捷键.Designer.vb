<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm设置快捷键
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKSSM As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtZJSM As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTHSM As System.Windows.Forms.TextBox
    Friend WithEvents grpKJJ As System.Windows.Forms.GroupBox
    Friend WithEvents btn设置 As System.Windows.Forms.Button
    Friend WithEvents btn取消 As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Frm设置快捷键))
        Me.grpKJJ = New System.Windows.Forms.GroupBox
        Me.txtKSSM = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtZJSM = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtTHSM = New System.Windows.Forms.TextBox
        Me.btn设置 = New System.Windows.Forms.Button
        Me.btn取消 = New System.Windows.Forms.Button
        Me.grpKJJ.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpKJJ
        '
        Me.grpKJJ.Controls.Add(Me.txtKSSM)
        Me.grpKJJ.Controls.Add(Me.Label1)
        Me.grpKJJ.Controls.Add(Me.txtZJSM)
        Me.grpKJJ.Controls.Add(Me.Label2)
        Me.grpKJJ.Controls.Add(Me.Label3)
        Me.grpKJJ.Controls.Add(Me.txtTHSM)
        Me.grpKJJ.Location = New System.Drawing.Point(10, 8)
        Me.grpKJJ.Name = "grpKJJ"
        Me.grpKJJ.Size = New System.Drawing.Size(199, 120)
        Me.grpKJJ.TabIndex = 0
        Me.grpKJJ.TabStop = False
        Me.grpKJJ.Text = "自定义快捷键"
        '
        'txtKSSM
        '
        Me.txtKSSM.Location = New System.Drawing.Point(87, 20)
        Me.txtKSSM.Name = "txtKSSM"
        Me.txtKSSM.ReadOnly = True
        Me.txtKSSM.Size = New System.Drawing.Size(96, 23)
        Me.txtKSSM.TabIndex = 1
        Me.txtKSSM.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "开始扫描"
        '
        'txtZJSM
        '
        Me.txtZJSM.Location = New System.Drawing.Point(87, 52)
        Me.txtZJSM.Name = "txtZJSM"
        Me.txtZJSM.ReadOnly = True
        Me.txtZJSM.Size = New System.Drawing.Size(96, 23)
        Me.txtZJSM.TabIndex = 2
        Me.txtZJSM.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 19)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "追加扫描"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 19)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "替换扫描"
        '
        'txtTHSM
        '
        Me.txtTHSM.Location = New System.Drawing.Point(87, 84)
        Me.txtTHSM.Name = "txtTHSM"
        Me.txtTHSM.ReadOnly = True
        Me.txtTHSM.Size = New System.Drawing.Size(96, 23)
        Me.txtTHSM.TabIndex = 2
        Me.txtTHSM.Text = ""
        '
        'btn设置
        '
        Me.btn设置.BackgroundImage = CType(resources.GetObject("btn设置.BackgroundImage"), System.Drawing.Image)
        Me.btn设置.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn设置.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn设置.Location = New System.Drawing.Point(26, 136)
        Me.btn设置.Name = "btn设置"
        Me.btn设置.Size = New System.Drawing.Size(70, 25)
        Me.btn设置.TabIndex = 1
        Me.btn设置.Text = "设置(&S)"
        '
        'btn取消
        '
        Me.btn取消.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn取消.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn取消.Location = New System.Drawing.Point(122, 136)
        Me.btn取消.Name = "btn取消"
        Me.btn取消.Size = New System.Drawing.Size(70, 25)
        Me.btn取消.TabIndex = 1
        Me.btn取消.Text = "取消(&C)"
        '
        'Frm设置快捷键
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 16)
        Me.ClientSize = New System.Drawing.Size(218, 176)
        Me.Controls.Add(Me.btn设置)
        Me.Controls.Add(Me.grpKJJ)
        Me.Controls.Add(Me.btn取消)
        Me.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm设置快捷键"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置快捷键"
        Me.grpKJJ.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
