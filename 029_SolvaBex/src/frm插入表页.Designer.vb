Option Explicit On 
Partial Class frm插入表页
#Region " Windows 窗体设计器生成的代码 "

    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtAdd As System.Windows.Forms.TextBox
    Friend WithEvents ButOpen As System.Windows.Forms.Button
    Friend WithEvents ButOK As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents RadClean As System.Windows.Forms.RadioButton
    Friend WithEvents RadCur As System.Windows.Forms.RadioButton
    Friend WithEvents RadFile As System.Windows.Forms.RadioButton
    Friend WithEvents Txtsheet As ZALRETO.NumTextBox
    Friend WithEvents GrpSet As System.Windows.Forms.GroupBox

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必须的
    Private components As System.ComponentModel.IContainer
    'Windows 窗体设计窗口所需
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GrpSet = New System.Windows.Forms.GroupBox()
        Me.ButOpen = New System.Windows.Forms.Button()
        Me.TxtAdd = New System.Windows.Forms.TextBox()
        Me.RadFile = New System.Windows.Forms.RadioButton()
        Me.RadCur = New System.Windows.Forms.RadioButton()
        Me.RadClean = New System.Windows.Forms.RadioButton()
        Me.ButOK = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.Txtsheet = New ZALRETO.NumTextBox()
        Me.GrpSet.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "插入表页数目"
        '
        'GrpSet
        '
        Me.GrpSet.Controls.Add(Me.ButOpen)
        Me.GrpSet.Controls.Add(Me.TxtAdd)
        Me.GrpSet.Controls.Add(Me.RadFile)
        Me.GrpSet.Controls.Add(Me.RadCur)
        Me.GrpSet.Controls.Add(Me.RadClean)
        Me.GrpSet.Location = New System.Drawing.Point(16, 64)
        Me.GrpSet.Name = "GrpSet"
        Me.GrpSet.Size = New System.Drawing.Size(216, 128)
        Me.GrpSet.TabIndex = 2
        Me.GrpSet.TabStop = False
        Me.GrpSet.Text = "新页表的内容"
        '
        'ButOpen
        '
        Me.ButOpen.Enabled = False
        Me.ButOpen.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButOpen.Location = New System.Drawing.Point(178, 94)
        Me.ButOpen.Name = "ButOpen"
        Me.ButOpen.Size = New System.Drawing.Size(32, 23)
        Me.ButOpen.TabIndex = 4
        Me.ButOpen.Text = "..."
        '
        'TxtAdd
        '
        Me.TxtAdd.Enabled = False
        Me.TxtAdd.Location = New System.Drawing.Point(16, 96)
        Me.TxtAdd.Name = "TxtAdd"
        Me.TxtAdd.Size = New System.Drawing.Size(152, 21)
        Me.TxtAdd.TabIndex = 3
        '
        'RadFile
        '
        Me.RadFile.Location = New System.Drawing.Point(16, 64)
        Me.RadFile.Name = "RadFile"
        Me.RadFile.Size = New System.Drawing.Size(144, 24)
        Me.RadFile.TabIndex = 2
        Me.RadFile.Text = "来自文件"
        '
        'RadCur
        '
        Me.RadCur.Location = New System.Drawing.Point(16, 40)
        Me.RadCur.Name = "RadCur"
        Me.RadCur.Size = New System.Drawing.Size(144, 24)
        Me.RadCur.TabIndex = 1
        Me.RadCur.Text = "以当前页为模板"
        '
        'RadClean
        '
        Me.RadClean.Checked = True
        Me.RadClean.Location = New System.Drawing.Point(16, 16)
        Me.RadClean.Name = "RadClean"
        Me.RadClean.Size = New System.Drawing.Size(144, 24)
        Me.RadClean.TabIndex = 0
        Me.RadClean.TabStop = True
        Me.RadClean.Text = "空页"
        '
        'ButOK
        '
        Me.ButOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButOK.Location = New System.Drawing.Point(240, 24)
        Me.ButOK.Name = "ButOK"
        Me.ButOK.Size = New System.Drawing.Size(75, 23)
        Me.ButOK.TabIndex = 3
        Me.ButOK.Text = "确定(&O)"
        '
        'ButCancel
        '
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButCancel.Location = New System.Drawing.Point(240, 56)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButCancel.TabIndex = 4
        Me.ButCancel.Text = "取消(&C)"
        '
        'Txtsheet
        '
        Me.Txtsheet.Location = New System.Drawing.Point(104, 24)
        Me.Txtsheet.Name = "Txtsheet"
        Me.Txtsheet.Size = New System.Drawing.Size(88, 21)
        Me.Txtsheet.TabIndex = 5
        Me.Txtsheet.Text = "1"
        '
        'frm插入表页
        '
        Me.AcceptButton = Me.ButOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.ButCancel
        Me.ClientSize = New System.Drawing.Size(322, 211)
        Me.Controls.Add(Me.Txtsheet)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButOK)
        Me.Controls.Add(Me.GrpSet)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm插入表页"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "插入表页"
        Me.GrpSet.ResumeLayout(False)
        Me.GrpSet.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
