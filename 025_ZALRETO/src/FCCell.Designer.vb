<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCCell
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Friend WithEvents Lab As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lab = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Lab
        '
        Me.Lab.BackColor = System.Drawing.Color.Transparent
        Me.Lab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lab.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lab.Location = New System.Drawing.Point(0, 0)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(236, 89)
        Me.Lab.TabIndex = 0
        Me.Lab.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FCCell
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Lab)
        Me.Name = "FCCell"
        Me.Size = New System.Drawing.Size(236, 89)
        Me.ResumeLayout(False)

    End Sub

End Class
