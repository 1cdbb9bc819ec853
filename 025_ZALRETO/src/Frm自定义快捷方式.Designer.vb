<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm自定义快捷方式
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

    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn增加 As FCButton
    Friend WithEvents btn删除 As FCButton
    Friend WithEvents btn上移 As FCButton
    Friend WithEvents btn下移 As FCButton
    Friend WithEvents btn确定 As FCButton
    Friend WithEvents btn关闭 As FCButton
    Friend WithEvents lvKJFS As FCListView

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvKJFS = New FCListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btn增加 = New FCButton
        Me.btn删除 = New FCButton
        Me.btn上移 = New FCButton
        Me.btn下移 = New FCButton
        Me.btn确定 = New FCButton
        Me.btn关闭 = New FCButton
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvKJFS
        '
        Me.lvKJFS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvKJFS.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvKJFS.FullRowSelect = True
        Me.lvKJFS.GridLines = True
        Me.lvKJFS.Location = New System.Drawing.Point(0, 0)
        Me.lvKJFS.Name = "lvKJFS"
        Me.lvKJFS.Size = New System.Drawing.Size(360, 328)
        Me.lvKJFS.TabIndex = 0
        Me.lvKJFS.UseCompatibleStateImageBehavior = False
        Me.lvKJFS.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "快捷方式名"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "运行路径"
        Me.ColumnHeader2.Width = 252
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn增加)
        Me.GroupBox1.Controls.Add(Me.btn删除)
        Me.GroupBox1.Controls.Add(Me.btn上移)
        Me.GroupBox1.Controls.Add(Me.btn下移)
        Me.GroupBox1.Controls.Add(Me.btn确定)
        Me.GroupBox1.Controls.Add(Me.btn关闭)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(360, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(96, 328)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'btn增加
        '
        Me.btn增加.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn增加.Location = New System.Drawing.Point(9, 20)
        Me.btn增加.Name = "btn增加"
        Me.btn增加.Size = New System.Drawing.Size(75, 23)
        Me.btn增加.TabIndex = 0
        Me.btn增加.Text = "增加(&A)..."
        '
        'btn删除
        '
        Me.btn删除.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn删除.Location = New System.Drawing.Point(9, 70)
        Me.btn删除.Name = "btn删除"
        Me.btn删除.Size = New System.Drawing.Size(75, 23)
        Me.btn删除.TabIndex = 0
        Me.btn删除.Text = "删除(&D)"
        '
        'btn上移
        '
        Me.btn上移.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn上移.Location = New System.Drawing.Point(9, 119)
        Me.btn上移.Name = "btn上移"
        Me.btn上移.Size = New System.Drawing.Size(75, 23)
        Me.btn上移.TabIndex = 0
        Me.btn上移.Text = "上移(&P)"
        '
        'btn下移
        '
        Me.btn下移.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn下移.Location = New System.Drawing.Point(9, 172)
        Me.btn下移.Name = "btn下移"
        Me.btn下移.Size = New System.Drawing.Size(75, 23)
        Me.btn下移.TabIndex = 0
        Me.btn下移.Text = "下移(&N)"
        '
        'btn确定
        '
        Me.btn确定.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn确定.Location = New System.Drawing.Point(9, 223)
        Me.btn确定.Name = "btn确定"
        Me.btn确定.Size = New System.Drawing.Size(75, 23)
        Me.btn确定.TabIndex = 0
        Me.btn确定.Text = "确定(&O)"
        '
        'btn关闭
        '
        Me.btn关闭.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn关闭.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn关闭.Location = New System.Drawing.Point(9, 274)
        Me.btn关闭.Name = "btn关闭"
        Me.btn关闭.Size = New System.Drawing.Size(75, 23)
        Me.btn关闭.TabIndex = 0
        Me.btn关闭.Text = "关闭(&C)"
        '
        'Frm自定义快捷方式
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn关闭
        Me.ClientSize = New System.Drawing.Size(456, 328)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lvKJFS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm自定义快捷方式"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "自定义快捷方式"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
