Imports DalteTia

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm批替代值
    Inherits FCBaseForm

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
    Friend WithEvents TxtValue As System.Windows.Forms.TextBox
    Friend WithEvents ButOK As FCButton
    Friend WithEvents ButCancle As FCButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComBoxCol As System.Windows.Forms.ComboBox
    Friend WithEvents comboVal As System.Windows.Forms.ComboBox
    Friend WithEvents txtDateValue As System.Windows.Forms.TextBox
    Friend WithEvents txtNumValue As System.Windows.Forms.TextBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.TxtValue = New System.Windows.Forms.TextBox
        Me.ButOK = New FCButton
        Me.ButCancle = New FCButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ComBoxCol = New System.Windows.Forms.ComboBox
        Me.comboVal = New System.Windows.Forms.ComboBox
        Me.txtDateValue = New System.Windows.Forms.TextBox
        Me.txtNumValue = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "替代值"
        '
        'TxtValue
        '
        Me.TxtValue.Location = New System.Drawing.Point(71, 46)
        Me.TxtValue.Name = "TxtValue"
        Me.TxtValue.Size = New System.Drawing.Size(216, 21)
        Me.TxtValue.TabIndex = 1
        '
        'ButOK
        '
        Me.ButOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButOK.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.ButOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButOK.Location = New System.Drawing.Point(137, 112)
        Me.ButOK.Name = "ButOK"
        Me.ButOK.Size = New System.Drawing.Size(75, 23)
        Me.ButOK.TabIndex = 2
        Me.ButOK.Text = "确定(&O)"
        '
        'ButCancle
        '
        Me.ButCancle.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancle.FCButtonStyle = FCButton.ButtonStyle.其他
        Me.ButCancle.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButCancle.Location = New System.Drawing.Point(218, 112)
        Me.ButCancle.Name = "ButCancle"
        Me.ButCancle.Size = New System.Drawing.Size(75, 23)
        Me.ButCancle.TabIndex = 3
        Me.ButCancle.Text = "取消(&C)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(281, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "提示：您的设置值将替代当前页面的当前列的所有项"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "选择列"
        '
        'ComBoxCol
        '
        Me.ComBoxCol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComBoxCol.Location = New System.Drawing.Point(71, 15)
        Me.ComBoxCol.Name = "ComBoxCol"
        Me.ComBoxCol.Size = New System.Drawing.Size(216, 20)
        Me.ComBoxCol.TabIndex = 7
        '
        'comboVal
        '
        Me.comboVal.Location = New System.Drawing.Point(71, 46)
        Me.comboVal.Name = "comboVal"
        Me.comboVal.Size = New System.Drawing.Size(216, 20)
        Me.comboVal.TabIndex = 8
        '
        'txtDateValue
        '
        Me.txtDateValue.Location = New System.Drawing.Point(71, 46)
        Me.txtDateValue.Name = "txtDateValue"
        Me.txtDateValue.Size = New System.Drawing.Size(216, 21)
        Me.txtDateValue.TabIndex = 9
        '
        'txtNumValue
        '
        Me.txtNumValue.Location = New System.Drawing.Point(71, 46)
        Me.txtNumValue.Name = "txtNumValue"
        Me.txtNumValue.Size = New System.Drawing.Size(216, 21)
        Me.txtNumValue.TabIndex = 9
        '
        'Frm批替代值
        '
        Me.AcceptButton = Me.ButOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.ButCancle
        Me.ClientSize = New System.Drawing.Size(305, 148)
        Me.Controls.Add(Me.ComBoxCol)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButCancle)
        Me.Controls.Add(Me.ButOK)
        Me.Controls.Add(Me.comboVal)
        Me.Controls.Add(Me.TxtValue)
        Me.Controls.Add(Me.txtNumValue)
        Me.Controls.Add(Me.txtDateValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm批替代值"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Frm设置FCDataGrid列数值"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
