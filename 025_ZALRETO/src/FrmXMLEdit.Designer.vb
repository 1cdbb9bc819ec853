<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmXMLEdit
    Inherits FCBaseForm

    'Form 重写 Dispose，以清理组件列表。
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboFileName = New Zalreto.FCSearchComboBox(Me.components)
        Me.btnBrow = New System.Windows.Forms.Button()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.dgXML = New Zalreto.FCDataGrid()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTable = New System.Windows.Forms.ComboBox()
        Me.btnOpenTable = New System.Windows.Forms.Button()
        CType(Me.dgXML, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "xml文件地址"
        '
        'cboFileName
        '
        Me.cboFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFileName.AutoComplete = True
        Me.cboFileName.ForeColor = System.Drawing.Color.DarkGray
        Me.cboFileName.FormattingEnabled = True
        Me.cboFileName.Location = New System.Drawing.Point(89, 6)
        Me.cboFileName.MaxValues = 20
        Me.cboFileName.Name = "cboFileName"
        Me.cboFileName.Size = New System.Drawing.Size(501, 20)
        Me.cboFileName.TabIndex = 1
        Me.cboFileName.TipText = Nothing
        Me.cboFileName.UserDataDir = Nothing
        '
        'btnBrow
        '
        Me.btnBrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrow.Location = New System.Drawing.Point(596, 3)
        Me.btnBrow.Name = "btnBrow"
        Me.btnBrow.Size = New System.Drawing.Size(75, 23)
        Me.btnBrow.TabIndex = 2
        Me.btnBrow.Text = "浏览(&B)..."
        Me.btnBrow.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpen.Location = New System.Drawing.Point(677, 3)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(75, 23)
        Me.btnOpen.TabIndex = 3
        Me.btnOpen.Text = "打开(&O)"
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'dgXML
        '
        Me.dgXML.AllowDGSorting = True
        Me.dgXML.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgXML.BackgroundColor = System.Drawing.Color.White
        Me.dgXML.CanDefField = True
        Me.dgXML.CaptionVisible = False
        Me.dgXML.DataMember = ""
        Me.dgXML.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgXML.InputCheckNull = False
        Me.dgXML.LastSelRowIndex = -1
        Me.dgXML.Location = New System.Drawing.Point(13, 59)
        Me.dgXML.Name = "dgXML"
        Me.dgXML.NotNullColumns = Nothing
        Me.dgXML.RowFilter = Nothing
        Me.dgXML.RowHeadersHeight = 23
        Me.dgXML.RowHeadersWidth = 30
        Me.dgXML.SelectionMode = Zalreto.FCDataGrid.DGSelectionMode.CellSelect
        Me.dgXML.Size = New System.Drawing.Size(739, 401)
        Me.dgXML.TabIndex = 4
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(678, 466)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "取消(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(597, 466)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "请选择打开的表名"
        '
        'cboTable
        '
        Me.cboTable.FormattingEnabled = True
        Me.cboTable.Location = New System.Drawing.Point(119, 32)
        Me.cboTable.Name = "cboTable"
        Me.cboTable.Size = New System.Drawing.Size(471, 20)
        Me.cboTable.TabIndex = 7
        '
        'btnOpenTable
        '
        Me.btnOpenTable.Location = New System.Drawing.Point(597, 30)
        Me.btnOpenTable.Name = "btnOpenTable"
        Me.btnOpenTable.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenTable.TabIndex = 8
        Me.btnOpenTable.Text = "打开(&O)"
        Me.btnOpenTable.UseVisualStyleBackColor = True
        '
        'FrmXMLEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(765, 494)
        Me.Controls.Add(Me.btnOpenTable)
        Me.Controls.Add(Me.cboTable)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgXML)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnBrow)
        Me.Controls.Add(Me.cboFileName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FrmXMLEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "xml文件编辑器"
        CType(Me.dgXML, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboFileName As Zalreto.FCSearchComboBox
    Friend WithEvents btnBrow As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents dgXML As Zalreto.FCDataGrid
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents btnOpenTable As System.Windows.Forms.Button
End Class
