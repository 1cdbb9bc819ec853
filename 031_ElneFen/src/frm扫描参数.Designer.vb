Partial Public Class frm扫描参数
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要使用代码编辑器修改它。
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents comboTXYS As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents numLD As System.Windows.Forms.NumericUpDown
    Friend WithEvents munDBD As System.Windows.Forms.NumericUpDown
    Friend WithEvents comboYMDX As System.Windows.Forms.ComboBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.comboTXYS = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.numLD = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.munDBD = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.comboYMDX = New System.Windows.Forms.ComboBox
        Me.txtX = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtY = New System.Windows.Forms.TextBox
        CType(Me.numLD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.munDBD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(98, 179)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(179, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "图像颜色"
        '
        'comboTXYS
        '
        Me.comboTXYS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTXYS.Items.AddRange(New Object() {"二值", "灰度", "彩色"})
        Me.comboTXYS.Location = New System.Drawing.Point(91, 13)
        Me.comboTXYS.Name = "comboTXYS"
        Me.comboTXYS.Size = New System.Drawing.Size(152, 20)
        Me.comboTXYS.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "亮　　度"
        '
        'numLD
        '
        Me.numLD.Location = New System.Drawing.Point(91, 44)
        Me.numLD.Name = "numLD"
        Me.numLD.Size = New System.Drawing.Size(152, 21)
        Me.numLD.TabIndex = 4
        Me.numLD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "对 比 度"
        '
        'munDBD
        '
        Me.munDBD.Location = New System.Drawing.Point(91, 76)
        Me.munDBD.Name = "munDBD"
        Me.munDBD.Size = New System.Drawing.Size(152, 21)
        Me.munDBD.TabIndex = 4
        Me.munDBD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "分 辨 率"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "页面大小"
        '
        'comboYMDX
        '
        Me.comboYMDX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboYMDX.Items.AddRange(New Object() {"A4", "A3", "B4", "B5"})
        Me.comboYMDX.Location = New System.Drawing.Point(91, 144)
        Me.comboYMDX.Name = "comboYMDX"
        Me.comboYMDX.Size = New System.Drawing.Size(152, 20)
        Me.comboYMDX.TabIndex = 3
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(91, 112)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(64, 21)
        Me.txtX.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(155, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "×"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(179, 112)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(64, 21)
        Me.txtY.TabIndex = 5
        '
        'frm扫描参数
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(262, 209)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.numLD)
        Me.Controls.Add(Me.comboTXYS)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.munDBD)
        Me.Controls.Add(Me.comboYMDX)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm扫描参数"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "扫描参数"
        CType(Me.numLD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.munDBD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
