<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCStatDateSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 下面的过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtEnd = New ZALRETO.SimpleDateTextBox
        Me.txtBegin = New ZALRETO.SimpleDateTextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbQuickSelect = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(310, 5)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(100, 21)
        Me.txtEnd.TabIndex = 6
        '
        'txtBegin
        '
        Me.txtBegin.Location = New System.Drawing.Point(181, 5)
        Me.txtBegin.Name = "txtBegin"
        Me.txtBegin.Size = New System.Drawing.Size(100, 21)
        Me.txtBegin.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(286, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "至"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(122, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "统计区间"
        '
        'cmbQuickSelect
        '
        Me.cmbQuickSelect.FormattingEnabled = True
        Me.cmbQuickSelect.Location = New System.Drawing.Point(4, 5)
        Me.cmbQuickSelect.Name = "cmbQuickSelect"
        Me.cmbQuickSelect.Size = New System.Drawing.Size(102, 20)
        Me.cmbQuickSelect.TabIndex = 3
        '
        'FCStatDateSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtEnd)
        Me.Controls.Add(Me.txtBegin)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbQuickSelect)
        Me.Name = "FCStatDateSelector"
        Me.Size = New System.Drawing.Size(415, 30)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEnd As ZALRETO.SimpleDateTextBox
    Friend WithEvents txtBegin As ZALRETO.SimpleDateTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbQuickSelect As System.Windows.Forms.ComboBox

End Class
