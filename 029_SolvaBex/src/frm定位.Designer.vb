Option Explicit On
Partial Class frm定位
#Region " Windows 窗体设计器生成的代码 "
    Inherits System.Windows.Forms.Form
    Friend WithEvents ButOK As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtUnit As System.Windows.Forms.TextBox
    Friend WithEvents TxtSheet As ZALRETO.NumTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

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
        Me.ButOK = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtUnit = New System.Windows.Forms.TextBox()
        Me.TxtSheet = New ZALRETO.NumTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ButOK
        '
        Me.ButOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButOK.Location = New System.Drawing.Point(192, 14)
        Me.ButOK.Name = "ButOK"
        Me.ButOK.Size = New System.Drawing.Size(75, 23)
        Me.ButOK.TabIndex = 0
        Me.ButOK.Text = "定位(&G)"
        '
        'ButCancel
        '
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButCancel.Location = New System.Drawing.Point(192, 52)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ButCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButCancel.TabIndex = 1
        Me.ButCancel.Text = "关闭(&C)"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "单位格"
        '
        'TxtUnit
        '
        Me.TxtUnit.Location = New System.Drawing.Point(80, 16)
        Me.TxtUnit.Name = "TxtUnit"
        Me.TxtUnit.Size = New System.Drawing.Size(80, 21)
        Me.TxtUnit.TabIndex = 3
        '
        'TxtSheet
        '
        Me.TxtSheet.Location = New System.Drawing.Point(80, 54)
        Me.TxtSheet.Name = "TxtSheet"
        Me.TxtSheet.Size = New System.Drawing.Size(80, 21)
        Me.TxtSheet.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "页号"
        '
        'frm定位
        '
        Me.AcceptButton = Me.ButOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.ButCancel
        Me.ClientSize = New System.Drawing.Size(274, 90)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtSheet)
        Me.Controls.Add(Me.TxtUnit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButCancel)
        Me.Controls.Add(Me.ButOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm定位"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "定位"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
