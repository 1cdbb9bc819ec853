<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCPageControl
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
        Me.components = New System.ComponentModel.Container
        Me.btnFirst = New System.Windows.Forms.Button
        Me.btnPre = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnLast = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboPageNum = New System.Windows.Forms.ComboBox
        Me.lblPageCount = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(12, 0)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(28, 24)
        Me.btnFirst.TabIndex = 0
        Me.btnFirst.Text = "|<"
        Me.ToolTip1.SetToolTip(Me.btnFirst, "第一页")
        Me.btnFirst.UseVisualStyleBackColor = True
        '
        'btnPre
        '
        Me.btnPre.Location = New System.Drawing.Point(46, 0)
        Me.btnPre.Name = "btnPre"
        Me.btnPre.Size = New System.Drawing.Size(28, 24)
        Me.btnPre.TabIndex = 0
        Me.btnPre.Text = "<"
        Me.ToolTip1.SetToolTip(Me.btnPre, "上一页")
        Me.btnPre.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(80, 0)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(28, 24)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = ">"
        Me.ToolTip1.SetToolTip(Me.btnNext, "下一页")
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnLast
        '
        Me.btnLast.Location = New System.Drawing.Point(114, 0)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(28, 24)
        Me.btnLast.TabIndex = 0
        Me.btnLast.Text = ">|"
        Me.ToolTip1.SetToolTip(Me.btnLast, "最后一页")
        Me.btnLast.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(148, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "第"
        '
        'cboPageNum
        '
        Me.cboPageNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPageNum.FormattingEnabled = True
        Me.cboPageNum.Location = New System.Drawing.Point(171, 2)
        Me.cboPageNum.Name = "cboPageNum"
        Me.cboPageNum.Size = New System.Drawing.Size(66, 20)
        Me.cboPageNum.TabIndex = 2
        '
        'lblPageCount
        '
        Me.lblPageCount.AutoSize = True
        Me.lblPageCount.Location = New System.Drawing.Point(243, 5)
        Me.lblPageCount.Name = "lblPageCount"
        Me.lblPageCount.Size = New System.Drawing.Size(35, 12)
        Me.lblPageCount.TabIndex = 3
        Me.lblPageCount.Text = "/20页"
        '
        'FCPageControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblPageCount)
        Me.Controls.Add(Me.cboPageNum)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPre)
        Me.Controls.Add(Me.btnFirst)
        Me.Name = "FCPageControl"
        Me.Size = New System.Drawing.Size(291, 25)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnPre As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboPageNum As System.Windows.Forms.ComboBox
    Friend WithEvents lblPageCount As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
