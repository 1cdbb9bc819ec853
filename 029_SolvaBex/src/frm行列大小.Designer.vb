Partial Class frm行列大小
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents ButOK As System.Windows.Forms.Button
    Friend WithEvents TxtHeight As ZALRETO.NumTextBox
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents ComDW As System.Windows.Forms.ComboBox
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelHeight = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtHeight = New ZALRETO.NumTextBox
        Me.ComDW = New System.Windows.Forms.ComboBox
        Me.ButOK = New System.Windows.Forms.Button
        Me.ButCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LabelHeight
        '
        Me.LabelHeight.Location = New System.Drawing.Point(14, 24)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(48, 16)
        Me.LabelHeight.TabIndex = 0
        Me.LabelHeight.Text = "行高"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(14, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "单位"
        '
        'TxtHeight
        '
        Me.TxtHeight.Location = New System.Drawing.Point(70, 22)
        Me.TxtHeight.Name = "TxtHeight"
        Me.TxtHeight.Size = New System.Drawing.Size(88, 21)
        Me.TxtHeight.TabIndex = 2
        '
        'ComDW
        '
        Me.ComDW.Items.AddRange(New Object() {"象素", "毫米"})
        Me.ComDW.Location = New System.Drawing.Point(70, 54)
        Me.ComDW.Name = "ComDW"
        Me.ComDW.Size = New System.Drawing.Size(88, 20)
        Me.ComDW.TabIndex = 3
        '
        'ButOK
        '
        Me.ButOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButOK.Location = New System.Drawing.Point(182, 20)
        Me.ButOK.Name = "ButOK"
        Me.ButOK.Size = New System.Drawing.Size(75, 23)
        Me.ButOK.TabIndex = 4
        Me.ButOK.Text = "确定(&O)"
        '
        'ButCancel
        '
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButCancel.Location = New System.Drawing.Point(182, 52)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButCancel.TabIndex = 5
        Me.ButCancel.Text = "取消(&C)"
        '
        'frm行列大小
        '
        Me.AcceptButton = Me.ButOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.ButCancel
        Me.ClientSize = New System.Drawing.Size(270, 85)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButOK)
        Me.Controls.Add(Me.ComDW)
        Me.Controls.Add(Me.TxtHeight)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelHeight)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm行列大小"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "行列大小"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
