<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm设置查询项
    Inherits FCBaseForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnModify As FCButton
    Friend WithEvents btnHide As FCButton
    Friend WithEvents btnShow As FCButton
    Friend WithEvents btnDown As FCButton
    Friend WithEvents btnUp As FCButton
    Friend WithEvents chkSelAll As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCXXM As System.Windows.Forms.TextBox
    Friend WithEvents chkCXXM As FCCheckList
    Friend WithEvents btnCancel As FCButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As FCButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkCXXM = New FCCheckList
        Me.btnModify = New FCButton
        Me.btnHide = New FCButton
        Me.btnShow = New FCButton
        Me.btnDown = New FCButton
        Me.btnUp = New FCButton
        Me.chkSelAll = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtCXXM = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New FCButton
        Me.btnOK = New FCButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkCXXM
        '
        Me.chkCXXM.Location = New System.Drawing.Point(8, 26)
        Me.chkCXXM.Name = "chkCXXM"
        Me.chkCXXM.Size = New System.Drawing.Size(198, 244)
        Me.chkCXXM.TabIndex = 0
        '
        'btnModify
        '
        Me.btnModify.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnModify.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnModify.Location = New System.Drawing.Point(195, 18)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 23)
        Me.btnModify.TabIndex = 10
        Me.btnModify.Text = "修改(&M)"
        '
        'btnHide
        '
        Me.btnHide.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnHide.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnHide.Location = New System.Drawing.Point(212, 113)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(75, 23)
        Me.btnHide.TabIndex = 9
        Me.btnHide.Text = "隐藏(&H)"
        '
        'btnShow
        '
        Me.btnShow.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnShow.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnShow.Location = New System.Drawing.Point(212, 84)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(75, 23)
        Me.btnShow.TabIndex = 8
        Me.btnShow.Text = "显示(&S)"
        '
        'btnDown
        '
        Me.btnDown.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnDown.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnDown.Location = New System.Drawing.Point(212, 55)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(75, 23)
        Me.btnDown.TabIndex = 7
        Me.btnDown.Text = "下移(&D)"
        '
        'btnUp
        '
        Me.btnUp.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnUp.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnUp.Location = New System.Drawing.Point(212, 26)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(75, 23)
        Me.btnUp.TabIndex = 6
        Me.btnUp.Text = "上移(&P)"
        '
        'chkSelAll
        '
        Me.chkSelAll.AutoSize = True
        Me.chkSelAll.Location = New System.Drawing.Point(8, 277)
        Me.chkSelAll.Name = "chkSelAll"
        Me.chkSelAll.Size = New System.Drawing.Size(48, 16)
        Me.chkSelAll.TabIndex = 22
        Me.chkSelAll.Text = "全选"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtCXXM)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnModify)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 301)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(279, 52)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "修改查询项标题文字"
        '
        'txtCXXM
        '
        Me.txtCXXM.Location = New System.Drawing.Point(59, 20)
        Me.txtCXXM.Name = "txtCXXM"
        Me.txtCXXM.Size = New System.Drawing.Size(130, 21)
        Me.txtCXXM.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "查询项"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(212, 359)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(131, 359)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 24
        Me.btnOK.Text = "确定(&O)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "查询项"
        '
        'Frm设置查询项
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(293, 393)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkSelAll)
        Me.Controls.Add(Me.btnHide)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.chkCXXM)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm设置查询项"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置查询项"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
