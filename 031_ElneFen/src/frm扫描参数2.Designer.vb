Partial Class frm扫描参数2
    Inherits System.Windows.Forms.Form

    '窗体重写 dispose 以清理组件列表。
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents comboTXYS As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents comboYMDX As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents comboSPFBL As System.Windows.Forms.ComboBox
    Friend WithEvents comboCZFBL As System.Windows.Forms.ComboBox
    Friend WithEvents numLD As System.Windows.Forms.NumericUpDown
    Friend WithEvents numDBD As System.Windows.Forms.NumericUpDown

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.comboTXYS = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.comboYMDX = New System.Windows.Forms.ComboBox
        Me.comboSPFBL = New System.Windows.Forms.ComboBox
        Me.comboCZFBL = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.numLD = New System.Windows.Forms.NumericUpDown
        Me.numDBD = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        CType(Me.numLD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numDBD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(28, 240)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(140, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "取消(&C)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "图像颜色"
        '
        'comboTXYS
        '
        Me.comboTXYS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboTXYS.Location = New System.Drawing.Point(96, 21)
        Me.comboTXYS.Name = "comboTXYS"
        Me.comboTXYS.Size = New System.Drawing.Size(104, 20)
        Me.comboTXYS.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(54, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "亮度"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(40, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "对比度"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "水平分辨率"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "页面大小"
        '
        'comboYMDX
        '
        Me.comboYMDX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboYMDX.Location = New System.Drawing.Point(96, 117)
        Me.comboYMDX.Name = "comboYMDX"
        Me.comboYMDX.Size = New System.Drawing.Size(104, 20)
        Me.comboYMDX.TabIndex = 3
        '
        'comboSPFBL
        '
        Me.comboSPFBL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboSPFBL.Location = New System.Drawing.Point(96, 53)
        Me.comboSPFBL.Name = "comboSPFBL"
        Me.comboSPFBL.Size = New System.Drawing.Size(104, 20)
        Me.comboSPFBL.TabIndex = 3
        '
        'comboCZFBL
        '
        Me.comboCZFBL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboCZFBL.Location = New System.Drawing.Point(96, 85)
        Me.comboCZFBL.Name = "comboCZFBL"
        Me.comboCZFBL.Size = New System.Drawing.Size(104, 20)
        Me.comboCZFBL.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "垂直分辨率"
        '
        'numLD
        '
        Me.numLD.Location = New System.Drawing.Point(96, 149)
        Me.numLD.Name = "numLD"
        Me.numLD.Size = New System.Drawing.Size(104, 21)
        Me.numLD.TabIndex = 4
        Me.numLD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'numDBD
        '
        Me.numDBD.Location = New System.Drawing.Point(96, 182)
        Me.numDBD.Name = "numDBD"
        Me.numDBD.Size = New System.Drawing.Size(104, 21)
        Me.numDBD.TabIndex = 4
        Me.numDBD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.comboTXYS)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.comboSPFBL)
        Me.GroupBox1.Controls.Add(Me.comboCZFBL)
        Me.GroupBox1.Controls.Add(Me.comboYMDX)
        Me.GroupBox1.Controls.Add(Me.numDBD)
        Me.GroupBox1.Controls.Add(Me.numLD)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(216, 224)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "扫描参数"
        '
        'frm扫描参数2
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(242, 272)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm扫描参数2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "扫描参数"
        CType(Me.numLD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numDBD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
