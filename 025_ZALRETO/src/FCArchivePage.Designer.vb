<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCArchivePage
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FCArchivePage))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.llblDetail = New System.Windows.Forms.LinkLabel()
        Me.labSYQZH = New System.Windows.Forms.Label()
        Me.labFWZL = New System.Windows.Forms.Label()
        Me.labXM = New System.Windows.Forms.Label()
        Me.labDAH = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tlTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.llblDetail)
        Me.Panel1.Controls.Add(Me.labSYQZH)
        Me.Panel1.Controls.Add(Me.labFWZL)
        Me.Panel1.Controls.Add(Me.labXM)
        Me.Panel1.Controls.Add(Me.labDAH)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(110, 170)
        Me.Panel1.TabIndex = 0
        '
        'llblDetail
        '
        Me.llblDetail.AutoSize = True
        Me.llblDetail.Location = New System.Drawing.Point(6, 6)
        Me.llblDetail.Name = "llblDetail"
        Me.llblDetail.Size = New System.Drawing.Size(53, 12)
        Me.llblDetail.TabIndex = 2
        Me.llblDetail.TabStop = True
        Me.llblDetail.Text = "详细信息"
        Me.tlTips.SetToolTip(Me.llblDetail, "单击查看案卷详细信息")
        '
        'labSYQZH
        '
        Me.labSYQZH.AutoSize = True
        Me.labSYQZH.Font = New System.Drawing.Font("楷体_GB2312", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labSYQZH.Location = New System.Drawing.Point(8, 154)
        Me.labSYQZH.Name = "labSYQZH"
        Me.labSYQZH.Size = New System.Drawing.Size(35, 12)
        Me.labSYQZH.TabIndex = 1
        Me.labSYQZH.Text = "00001"
        '
        'labFWZL
        '
        Me.labFWZL.AutoSize = True
        Me.labFWZL.Font = New System.Drawing.Font("楷体_GB2312", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labFWZL.Location = New System.Drawing.Point(8, 117)
        Me.labFWZL.Name = "labFWZL"
        Me.labFWZL.Size = New System.Drawing.Size(95, 12)
        Me.labFWZL.TabIndex = 1
        Me.labFWZL.Text = "天河现代公寓..."
        '
        'labXM
        '
        Me.labXM.AutoSize = True
        Me.labXM.Font = New System.Drawing.Font("楷体_GB2312", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labXM.Location = New System.Drawing.Point(8, 80)
        Me.labXM.Name = "labXM"
        Me.labXM.Size = New System.Drawing.Size(29, 12)
        Me.labXM.TabIndex = 1
        Me.labXM.Text = "张三"
        '
        'labDAH
        '
        Me.labDAH.AutoSize = True
        Me.labDAH.Font = New System.Drawing.Font("楷体_GB2312", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labDAH.Location = New System.Drawing.Point(8, 43)
        Me.labDAH.Name = "labDAH"
        Me.labDAH.Size = New System.Drawing.Size(35, 12)
        Me.labDAH.TabIndex = 1
        Me.labDAH.Text = "02-01"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(5, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(77, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "所有权证号:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "房屋坐落:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "姓名:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "档案号:"
        '
        'FCArchivePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.Panel1)
        Me.Name = "FCArchivePage"
        Me.Size = New System.Drawing.Size(110, 170)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labDAH As System.Windows.Forms.Label
    Friend WithEvents labSYQZH As System.Windows.Forms.Label
    Friend WithEvents labFWZL As System.Windows.Forms.Label
    Friend WithEvents labXM As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents llblDetail As System.Windows.Forms.LinkLabel
    Friend WithEvents tlTips As System.Windows.Forms.ToolTip

End Class
