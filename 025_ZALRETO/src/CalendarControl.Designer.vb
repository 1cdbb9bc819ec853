<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    Friend WithEvents BtnFormer As System.Windows.Forms.Button
    Friend WithEvents BtnLater As System.Windows.Forms.Button
    Friend WithEvents LblToday As System.Windows.Forms.Label
    Friend WithEvents LblCurrent As System.Windows.Forms.Label
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents BtnWeekend As System.Windows.Forms.Button

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnFormer = New System.Windows.Forms.Button
        Me.BtnLater = New System.Windows.Forms.Button
        Me.LblToday = New System.Windows.Forms.Label
        Me.LblCurrent = New System.Windows.Forms.Label
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnClear = New System.Windows.Forms.Button
        Me.BtnWeekend = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'BtnFormer
        '
        Me.BtnFormer.Location = New System.Drawing.Point(8, 8)
        Me.BtnFormer.Name = "BtnFormer"
        Me.BtnFormer.Size = New System.Drawing.Size(24, 23)
        Me.BtnFormer.TabIndex = 0
        Me.BtnFormer.Text = "<"
        '
        'BtnLater
        '
        Me.BtnLater.Location = New System.Drawing.Point(112, 8)
        Me.BtnLater.Name = "BtnLater"
        Me.BtnLater.Size = New System.Drawing.Size(24, 23)
        Me.BtnLater.TabIndex = 0
        Me.BtnLater.Text = ">"
        '
        'LblToday
        '
        Me.LblToday.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblToday.ForeColor = System.Drawing.Color.Firebrick
        Me.LblToday.Location = New System.Drawing.Point(208, 8)
        Me.LblToday.Name = "LblToday"
        Me.LblToday.Size = New System.Drawing.Size(88, 23)
        Me.LblToday.TabIndex = 1
        Me.LblToday.Text = "LblToday"
        Me.LblToday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblCurrent
        '
        Me.LblCurrent.Location = New System.Drawing.Point(40, 11)
        Me.LblCurrent.Name = "LblCurrent"
        Me.LblCurrent.Size = New System.Drawing.Size(72, 16)
        Me.LblCurrent.TabIndex = 1
        Me.LblCurrent.Text = "2012年十月"
        Me.LblCurrent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnSave
        '
        Me.BtnSave.Location = New System.Drawing.Point(112, 320)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(48, 23)
        Me.BtnSave.TabIndex = 2
        Me.BtnSave.Text = "保存"
        Me.BtnSave.Visible = False
        '
        'BtnClear
        '
        Me.BtnClear.Location = New System.Drawing.Point(232, 320)
        Me.BtnClear.Name = "BtnClear"
        Me.BtnClear.Size = New System.Drawing.Size(64, 23)
        Me.BtnClear.TabIndex = 2
        Me.BtnClear.Text = "清除本月"
        '
        'BtnWeekend
        '
        Me.BtnWeekend.Location = New System.Drawing.Point(164, 320)
        Me.BtnWeekend.Name = "BtnWeekend"
        Me.BtnWeekend.Size = New System.Drawing.Size(64, 23)
        Me.BtnWeekend.TabIndex = 2
        Me.BtnWeekend.Text = "设置周末"
        '
        'CalendarControl
        '
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.LblToday)
        Me.Controls.Add(Me.BtnFormer)
        Me.Controls.Add(Me.BtnLater)
        Me.Controls.Add(Me.LblCurrent)
        Me.Controls.Add(Me.BtnClear)
        Me.Controls.Add(Me.BtnWeekend)
        Me.Name = "CalendarControl"
        Me.Size = New System.Drawing.Size(304, 352)
        Me.ResumeLayout(False)

    End Sub

End Class
