<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm设置常用语
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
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

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btn上移 As FCButton
    Friend WithEvents btn下移 As FCButton
    Friend WithEvents btn显示 As FCButton
    Friend WithEvents btn隐藏 As FCButton
    Friend WithEvents btn确定 As FCButton
    Friend WithEvents btn取消 As FCButton
    Friend WithEvents chkCYY As FCCheckList
    Friend WithEvents btn增加 As FCButton
    Friend WithEvents btn删除 As FCButton
    Friend WithEvents txtXGZ As System.Windows.Forms.TextBox
    Friend WithEvents btn修改 As FCButton
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。    
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm设置常用语))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkSelAll = New System.Windows.Forms.CheckBox
        Me.txtXGZ = New System.Windows.Forms.TextBox
        Me.btn上移 = New ZALRETO.FCButton
        Me.chkCYY = New ZALRETO.FCCheckList
        Me.btn下移 = New ZALRETO.FCButton
        Me.btn显示 = New ZALRETO.FCButton
        Me.btn隐藏 = New ZALRETO.FCButton
        Me.btn增加 = New ZALRETO.FCButton
        Me.btn删除 = New ZALRETO.FCButton
        Me.btn修改 = New ZALRETO.FCButton
        Me.btn确定 = New ZALRETO.FCButton
        Me.btn取消 = New ZALRETO.FCButton
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkSelAll)
        Me.GroupBox2.Controls.Add(Me.txtXGZ)
        Me.GroupBox2.Controls.Add(Me.btn上移)
        Me.GroupBox2.Controls.Add(Me.chkCYY)
        Me.GroupBox2.Controls.Add(Me.btn下移)
        Me.GroupBox2.Controls.Add(Me.btn显示)
        Me.GroupBox2.Controls.Add(Me.btn隐藏)
        Me.GroupBox2.Controls.Add(Me.btn增加)
        Me.GroupBox2.Controls.Add(Me.btn删除)
        Me.GroupBox2.Controls.Add(Me.btn修改)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 272)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "常用语设置"
        '
        'chkSelAll
        '
        Me.chkSelAll.Location = New System.Drawing.Point(8, 200)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(120, 24)
        Me.chkSelAll.TabIndex = 3
        Me.chkSelAll.Text = "全选/全不选"
        '
        'txtXGZ
        '
        Me.txtXGZ.Location = New System.Drawing.Point(8, 232)
        Me.txtXGZ.Name = "txtXGZ"
        Me.txtXGZ.Size = New System.Drawing.Size(192, 21)
        Me.txtXGZ.TabIndex = 2
        '
        'btn上移
        '
        Me.btn上移.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn上移.Location = New System.Drawing.Point(206, 24)
        Me.btn上移.Name = "btn上移"
        Me.btn上移.Size = New System.Drawing.Size(75, 23)
        Me.btn上移.TabIndex = 1
        Me.btn上移.Text = "上移(&P)"
        '
        'chkCYY
        '
        Me.chkCYY.Location = New System.Drawing.Point(8, 24)
        Me.chkCYY.Name = "chkCYY"
        Me.chkCYY.Size = New System.Drawing.Size(192, 164)
        Me.chkCYY.TabIndex = 0
        '
        'btn下移
        '
        Me.btn下移.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn下移.Location = New System.Drawing.Point(206, 69)
        Me.btn下移.Name = "btn下移"
        Me.btn下移.Size = New System.Drawing.Size(75, 23)
        Me.btn下移.TabIndex = 1
        Me.btn下移.Text = "下移(&N)"
        '
        'btn显示
        '
        Me.btn显示.BackgroundImage = CType(resources.GetObject("btn显示.BackgroundImage"), System.Drawing.Image)
        Me.btn显示.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn显示.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn显示.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn显示.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn显示.Location = New System.Drawing.Point(104, 144)
        Me.btn显示.Name = "btn显示"
        Me.btn显示.Size = New System.Drawing.Size(72, 32)
        Me.btn显示.TabIndex = 1
        Me.btn显示.Text = "显示"
        Me.btn显示.Visible = False
        '
        'btn隐藏
        '
        Me.btn隐藏.BackgroundImage = CType(resources.GetObject("btn隐藏.BackgroundImage"), System.Drawing.Image)
        Me.btn隐藏.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn隐藏.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn隐藏.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn隐藏.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn隐藏.Location = New System.Drawing.Point(104, 112)
        Me.btn隐藏.Name = "btn隐藏"
        Me.btn隐藏.Size = New System.Drawing.Size(72, 32)
        Me.btn隐藏.TabIndex = 1
        Me.btn隐藏.Text = "隐藏"
        Me.btn隐藏.Visible = False
        '
        'btn增加
        '
        Me.btn增加.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn增加.Location = New System.Drawing.Point(206, 114)
        Me.btn增加.Name = "btn增加"
        Me.btn增加.Size = New System.Drawing.Size(75, 23)
        Me.btn增加.TabIndex = 1
        Me.btn增加.Text = "增加(&A)"
        '
        'btn删除
        '
        Me.btn删除.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn删除.Location = New System.Drawing.Point(206, 159)
        Me.btn删除.Name = "btn删除"
        Me.btn删除.Size = New System.Drawing.Size(75, 23)
        Me.btn删除.TabIndex = 1
        Me.btn删除.Text = "删除(&D)"
        '
        'btn修改
        '
        Me.btn修改.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn修改.Location = New System.Drawing.Point(206, 232)
        Me.btn修改.Name = "btn修改"
        Me.btn修改.Size = New System.Drawing.Size(75, 23)
        Me.btn修改.TabIndex = 1
        Me.btn修改.Text = "修改(&M)"
        '
        'btn确定
        '
        Me.btn确定.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn确定.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn确定.Location = New System.Drawing.Point(133, 286)
        Me.btn确定.Name = "btn确定"
        Me.btn确定.Size = New System.Drawing.Size(75, 23)
        Me.btn确定.TabIndex = 1
        Me.btn确定.Text = "确定(&O)"
        '
        'btn取消
        '
        Me.btn取消.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn取消.FCButtonStyle = ZALRETO.FCButton.ButtonStyle.其他
        Me.btn取消.Location = New System.Drawing.Point(214, 286)
        Me.btn取消.Name = "btn取消"
        Me.btn取消.Size = New System.Drawing.Size(75, 23)
        Me.btn取消.TabIndex = 1
        Me.btn取消.Text = "取消(&C)"
        '
        'frm设置常用语
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn取消
        Me.ClientSize = New System.Drawing.Size(305, 314)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btn确定)
        Me.Controls.Add(Me.btn取消)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm设置常用语"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "常用语设置"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
