Partial Class Frm快捷方式
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナーで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn浏览 As FCButton
    Friend WithEvents txtKJFSM As System.Windows.Forms.TextBox
    Friend WithEvents txtYXLJ As System.Windows.Forms.TextBox
    Friend WithEvents btn确定 As FCButton
    Friend WithEvents btn关闭 As FCButton
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn浏览 = New FCButton()
        Me.txtKJFSM = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtYXLJ = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn确定 = New FCButton()
        Me.btn关闭 = New FCButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn浏览)
        Me.GroupBox1.Controls.Add(Me.txtKJFSM)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtYXLJ)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(365, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "快捷方式"
        '
        'btn浏览
        '
        Me.btn浏览.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn浏览.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn浏览.Location = New System.Drawing.Point(277, 79)
        Me.btn浏览.Name = "btn浏览"
        Me.btn浏览.Size = New System.Drawing.Size(75, 23)
        Me.btn浏览.TabIndex = 2
        Me.btn浏览.Text = "浏览(&B)..."
        '
        'txtKJFSM
        '
        Me.txtKJFSM.Location = New System.Drawing.Point(96, 20)
        Me.txtKJFSM.Name = "txtKJFSM"
        Me.txtKJFSM.Size = New System.Drawing.Size(256, 21)
        Me.txtKJFSM.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "快捷方式名"
        '
        'txtYXLJ
        '
        Me.txtYXLJ.Location = New System.Drawing.Point(96, 52)
        Me.txtYXLJ.Name = "txtYXLJ"
        Me.txtYXLJ.Size = New System.Drawing.Size(256, 21)
        Me.txtYXLJ.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "运行路径"
        '
        'btn确定
        '
        Me.btn确定.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn确定.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn确定.Location = New System.Drawing.Point(218, 126)
        Me.btn确定.Name = "btn确定"
        Me.btn确定.Size = New System.Drawing.Size(75, 23)
        Me.btn确定.TabIndex = 2
        Me.btn确定.Text = "确定(&O)"
        '
        'btn关闭
        '
        Me.btn关闭.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn关闭.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btn关闭.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn关闭.Location = New System.Drawing.Point(299, 125)
        Me.btn关闭.Name = "btn关闭"
        Me.btn关闭.Size = New System.Drawing.Size(75, 23)
        Me.btn关闭.TabIndex = 2
        Me.btn关闭.Text = "关闭(&C)"
        '
        'Frm快捷方式
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn关闭
        Me.ClientSize = New System.Drawing.Size(382, 155)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn确定)
        Me.Controls.Add(Me.btn关闭)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm快捷方式"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "增加快捷方式"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
