Partial Class frm表页SQL
    Inherits System.Windows.Forms.Form

    '窗体重写 Dispose 以清理组件列表。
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
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents btnSQLAdd As System.Windows.Forms.Button
    Friend WithEvents btnSQLModi As System.Windows.Forms.Button
    Friend WithEvents btnSQLDel As System.Windows.Forms.Button
    Friend WithEvents btnSQLClr As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtBMC As System.Windows.Forms.TextBox
    Friend WithEvents txtZDHS As System.Windows.Forms.TextBox
    Friend WithEvents comboBSJLX As System.Windows.Forms.ComboBox
    Friend WithEvents btnCSAdd As System.Windows.Forms.Button
    Friend WithEvents btnCSDel As System.Windows.Forms.Button
    Friend WithEvents 表名称 As System.Windows.Forms.ColumnHeader
    Friend WithEvents 表SQL As System.Windows.Forms.ColumnHeader
    Friend WithEvents 数据类型 As System.Windows.Forms.ColumnHeader
    Friend WithEvents 最大行数 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvSQL As ZALRETO.FCListView
    Friend WithEvents lvCS As ZALRETO.FCListView
    Friend WithEvents btnSQLUpdate As System.Windows.Forms.Button
    Friend WithEvents btnTestSQL As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkMultiPage As System.Windows.Forms.CheckBox
    Friend WithEvents btnSQLCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lvSQL = New ZALRETO.FCListView
        Me.表名称 = New System.Windows.Forms.ColumnHeader
        Me.表SQL = New System.Windows.Forms.ColumnHeader
        Me.数据类型 = New System.Windows.Forms.ColumnHeader
        Me.最大行数 = New System.Windows.Forms.ColumnHeader
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.comboBSJLX = New System.Windows.Forms.ComboBox
        Me.txtBMC = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSQLAdd = New System.Windows.Forms.Button
        Me.txtSQL = New System.Windows.Forms.TextBox
        Me.btnSQLModi = New System.Windows.Forms.Button
        Me.btnSQLDel = New System.Windows.Forms.Button
        Me.btnTestSQL = New System.Windows.Forms.Button
        Me.btnSQLClr = New System.Windows.Forms.Button
        Me.txtZDHS = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnSQLUpdate = New System.Windows.Forms.Button
        Me.btnSQLCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnCSAdd = New System.Windows.Forms.Button
        Me.btnCSDel = New System.Windows.Forms.Button
        Me.lvCS = New ZALRETO.FCListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.chkMultiPage = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvSQL
        '
        Me.lvSQL.AlternatingShowColor = False
        Me.lvSQL.BackColor = System.Drawing.Color.White
        Me.lvSQL.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.表名称, Me.表SQL, Me.数据类型, Me.最大行数})
        Me.lvSQL.DataFileName = Nothing
        Me.lvSQL.FullRowSelect = True
        Me.lvSQL.GridLines = True
        Me.lvSQL.Location = New System.Drawing.Point(8, 8)
        Me.lvSQL.MultiSelect = False
        Me.lvSQL.Name = "lvSQL"
        Me.lvSQL.PerPageNum = 20
        Me.lvSQL.Size = New System.Drawing.Size(745, 168)
        Me.lvSQL.TabIndex = 0
        Me.lvSQL.UseCompatibleStateImageBehavior = False
        Me.lvSQL.View = System.Windows.Forms.View.Details
        '
        '表名称
        '
        Me.表名称.Text = "表名称"
        Me.表名称.Width = 122
        '
        '表SQL
        '
        Me.表SQL.Text = "表SQL"
        Me.表SQL.Width = 523
        '
        '数据类型
        '
        Me.数据类型.Text = "数据类型"
        Me.数据类型.Width = 0
        '
        '最大行数
        '
        Me.最大行数.Text = "最大行数"
        Me.最大行数.Width = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkMultiPage)
        Me.GroupBox1.Controls.Add(Me.comboBSJLX)
        Me.GroupBox1.Controls.Add(Me.txtBMC)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.btnSQLAdd)
        Me.GroupBox1.Controls.Add(Me.txtSQL)
        Me.GroupBox1.Controls.Add(Me.btnSQLModi)
        Me.GroupBox1.Controls.Add(Me.btnSQLDel)
        Me.GroupBox1.Controls.Add(Me.btnTestSQL)
        Me.GroupBox1.Controls.Add(Me.btnSQLClr)
        Me.GroupBox1.Controls.Add(Me.txtZDHS)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnSQLUpdate)
        Me.GroupBox1.Controls.Add(Me.btnSQLCancel)
        Me.GroupBox1.Location = New System.Drawing.Point(176, 184)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(577, 208)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "设置表页SQL"
        '
        'comboBSJLX
        '
        Me.comboBSJLX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBSJLX.Items.AddRange(New Object() {"单一数据", "画表格数据", "不画表格数据", "固定表格数", "水平表格数据", "多页一条数据表格", "多页纵向数据表格"})
        Me.comboBSJLX.Location = New System.Drawing.Point(216, 24)
        Me.comboBSJLX.Name = "comboBSJLX"
        Me.comboBSJLX.Size = New System.Drawing.Size(96, 20)
        Me.comboBSJLX.TabIndex = 5
        '
        'txtBMC
        '
        Me.txtBMC.Location = New System.Drawing.Point(48, 24)
        Me.txtBMC.Name = "txtBMC"
        Me.txtBMC.Size = New System.Drawing.Size(96, 21)
        Me.txtBMC.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "表名称"
        '
        'btnSQLAdd
        '
        Me.btnSQLAdd.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLAdd.Location = New System.Drawing.Point(19, 176)
        Me.btnSQLAdd.Name = "btnSQLAdd"
        Me.btnSQLAdd.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLAdd.TabIndex = 2
        Me.btnSQLAdd.Text = "新建(&N)"
        '
        'txtSQL
        '
        Me.txtSQL.Location = New System.Drawing.Point(8, 48)
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSQL.Size = New System.Drawing.Size(563, 120)
        Me.txtSQL.TabIndex = 7
        '
        'btnSQLModi
        '
        Me.btnSQLModi.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLModi.Location = New System.Drawing.Point(97, 176)
        Me.btnSQLModi.Name = "btnSQLModi"
        Me.btnSQLModi.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLModi.TabIndex = 2
        Me.btnSQLModi.Text = "修改(&M)"
        '
        'btnSQLDel
        '
        Me.btnSQLDel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLDel.Location = New System.Drawing.Point(331, 176)
        Me.btnSQLDel.Name = "btnSQLDel"
        Me.btnSQLDel.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLDel.TabIndex = 2
        Me.btnSQLDel.Text = "删除(&D)"
        '
        'btnTestSQL
        '
        Me.btnTestSQL.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnTestSQL.Location = New System.Drawing.Point(487, 176)
        Me.btnTestSQL.Name = "btnTestSQL"
        Me.btnTestSQL.Size = New System.Drawing.Size(70, 23)
        Me.btnTestSQL.TabIndex = 2
        Me.btnTestSQL.Text = "测试SQL"
        '
        'btnSQLClr
        '
        Me.btnSQLClr.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLClr.Location = New System.Drawing.Point(409, 176)
        Me.btnSQLClr.Name = "btnSQLClr"
        Me.btnSQLClr.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLClr.TabIndex = 2
        Me.btnSQLClr.Text = "清空SQL"
        '
        'txtZDHS
        '
        Me.txtZDHS.Location = New System.Drawing.Point(384, 24)
        Me.txtZDHS.Name = "txtZDHS"
        Me.txtZDHS.Size = New System.Drawing.Size(96, 21)
        Me.txtZDHS.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(160, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "数据类型"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(328, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "最大行数"
        '
        'btnSQLUpdate
        '
        Me.btnSQLUpdate.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLUpdate.Location = New System.Drawing.Point(175, 176)
        Me.btnSQLUpdate.Name = "btnSQLUpdate"
        Me.btnSQLUpdate.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLUpdate.TabIndex = 2
        Me.btnSQLUpdate.Text = "更新(&U)"
        '
        'btnSQLCancel
        '
        Me.btnSQLCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSQLCancel.Location = New System.Drawing.Point(253, 176)
        Me.btnSQLCancel.Name = "btnSQLCancel"
        Me.btnSQLCancel.Size = New System.Drawing.Size(70, 23)
        Me.btnSQLCancel.TabIndex = 2
        Me.btnSQLCancel.Text = "取消(&C)"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnOK.Location = New System.Drawing.Point(597, 398)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "确定(&O)"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(678, 398)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "取消(&C)"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnCSAdd)
        Me.GroupBox2.Controls.Add(Me.btnCSDel)
        Me.GroupBox2.Controls.Add(Me.lvCS)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 208)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "设置表页参数"
        '
        'btnCSAdd
        '
        Me.btnCSAdd.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCSAdd.Location = New System.Drawing.Point(8, 176)
        Me.btnCSAdd.Name = "btnCSAdd"
        Me.btnCSAdd.Size = New System.Drawing.Size(60, 23)
        Me.btnCSAdd.TabIndex = 3
        Me.btnCSAdd.Text = "增加(&A)"
        '
        'btnCSDel
        '
        Me.btnCSDel.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnCSDel.Location = New System.Drawing.Point(92, 176)
        Me.btnCSDel.Name = "btnCSDel"
        Me.btnCSDel.Size = New System.Drawing.Size(60, 23)
        Me.btnCSDel.TabIndex = 2
        Me.btnCSDel.Text = "删除(&D)"
        '
        'lvCS
        '
        Me.lvCS.AlternatingShowColor = False
        Me.lvCS.BackColor = System.Drawing.Color.White
        Me.lvCS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader1, Me.ColumnHeader3})
        Me.lvCS.DataFileName = Nothing
        Me.lvCS.GridLines = True
        Me.lvCS.Location = New System.Drawing.Point(8, 16)
        Me.lvCS.Name = "lvCS"
        Me.lvCS.PerPageNum = 20
        Me.lvCS.Size = New System.Drawing.Size(144, 152)
        Me.lvCS.TabIndex = 1
        Me.lvCS.UseCompatibleStateImageBehavior = False
        Me.lvCS.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "参数名"
        Me.ColumnHeader2.Width = 79
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "参数类型"
        Me.ColumnHeader1.Width = 93
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Width = 0
        '
        'chkMultiPage
        '
        Me.chkMultiPage.AutoSize = True
        Me.chkMultiPage.Location = New System.Drawing.Point(493, 26)
        Me.chkMultiPage.Name = "chkMultiPage"
        Me.chkMultiPage.Size = New System.Drawing.Size(72, 16)
        Me.chkMultiPage.TabIndex = 8
        Me.chkMultiPage.Text = "多页填充"
        Me.chkMultiPage.UseVisualStyleBackColor = True
        '
        'frm表页SQL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(765, 425)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lvSQL)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm表页SQL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "表页数据源"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
