<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm选择扫描仪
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
    Friend WithEvents lstScanner As System.Windows.Forms.ListBox
    Friend WithEvents btn选定 As System.Windows.Forms.Button
    Friend WithEvents btn取消 As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstScanner = New System.Windows.Forms.ListBox
        Me.btn选定 = New System.Windows.Forms.Button
        Me.btn取消 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "扫描仪："
        '
        'lstScanner
        '
        Me.lstScanner.ItemHeight = 12
        Me.lstScanner.Location = New System.Drawing.Point(8, 32)
        Me.lstScanner.Name = "lstScanner"
        Me.lstScanner.Size = New System.Drawing.Size(288, 136)
        Me.lstScanner.TabIndex = 1
        '
        'btn选定
        '
        Me.btn选定.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn选定.Location = New System.Drawing.Point(302, 116)
        Me.btn选定.Name = "btn选定"
        Me.btn选定.Size = New System.Drawing.Size(75, 23)
        Me.btn选定.TabIndex = 2
        Me.btn选定.Text = "选定(&S)"
        '
        'btn取消
        '
        Me.btn取消.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn取消.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn取消.Location = New System.Drawing.Point(302, 145)
        Me.btn取消.Name = "btn取消"
        Me.btn取消.Size = New System.Drawing.Size(75, 23)
        Me.btn取消.TabIndex = 2
        Me.btn取消.Text = "取消(&C)"
        '
        'frm选择扫描仪
        '
        Me.AcceptButton = Me.btn选定
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn取消
        Me.ClientSize = New System.Drawing.Size(382, 175)
        Me.Controls.Add(Me.btn选定)
        Me.Controls.Add(Me.lstScanner)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn取消)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm选择扫描仪"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "选择扫描仪"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
