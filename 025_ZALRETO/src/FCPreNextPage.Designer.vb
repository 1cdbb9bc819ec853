<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCPreNextPage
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

    '注意: 下面的过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labPage = New System.Windows.Forms.Label
        Me.labPre = New System.Windows.Forms.Label
        Me.labNext = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'labPage
        '
        Me.labPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.labPage.Location = New System.Drawing.Point(141, 5)
        Me.labPage.Name = "labPage"
        Me.labPage.Size = New System.Drawing.Size(74, 22)
        Me.labPage.TabIndex = 0
        Me.labPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'labPre
        '
        Me.labPre.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.labPre.Image = My.Resources.Resources.上一页
        Me.labPre.Location = New System.Drawing.Point(92, 5)
        Me.labPre.Name = "labPre"
        Me.labPre.Size = New System.Drawing.Size(44, 22)
        Me.labPre.TabIndex = 0
        Me.labPre.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'labNext
        '
        Me.labNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.labNext.Image = My.Resources.Resources.下一页2
        Me.labNext.Location = New System.Drawing.Point(221, 5)
        Me.labNext.Name = "labNext"
        Me.labNext.Size = New System.Drawing.Size(44, 22)
        Me.labNext.TabIndex = 0
        Me.labNext.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'FCPreNextPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.labNext)
        Me.Controls.Add(Me.labPre)
        Me.Controls.Add(Me.labPage)
        Me.Name = "FCPreNextPage"
        Me.Size = New System.Drawing.Size(356, 32)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents labPage As System.Windows.Forms.Label
    Friend WithEvents labPre As System.Windows.Forms.Label
    Friend WithEvents labNext As System.Windows.Forms.Label
End Class
