<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolvaBexInner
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
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolvaBexInner))
        Me.cmbFontSize = New ZALRETO.FCCXComboBox
        Me.cmbFont = New ZALRETO.FCCXComboBox
        Me.MyCell = New AxCELL50Lib.AxCell
        Me.toolFormat = New System.Windows.Forms.ToolStrip
        Me.tbtnFontBold = New System.Windows.Forms.ToolStripButton
        Me.tbtnFontItalic = New System.Windows.Forms.ToolStripButton
        Me.tbtnFontUnderline = New System.Windows.Forms.ToolStripButton
        Me.tbtnFontColor = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnMultiLine = New System.Windows.Forms.ToolStripButton
        Me.tbtnLeft = New System.Windows.Forms.ToolStripButton
        Me.tbtnCenter = New System.Windows.Forms.ToolStripButton
        Me.tbtnRight = New System.Windows.Forms.ToolStripButton
        Me.tbtnTop = New System.Windows.Forms.ToolStripButton
        Me.tbtnMiddle = New System.Windows.Forms.ToolStripButton
        Me.tbtnBottom = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbtnGridLine = New System.Windows.Forms.ToolStripSplitButton
        Me.miDrawGrid = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawBorder = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawLeft = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawRight = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawTop = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawBottom = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawSlash = New System.Windows.Forms.ToolStripMenuItem
        Me.miDrawBackSlash = New System.Windows.Forms.ToolStripMenuItem
        Me.tbtnEraseGridLine = New System.Windows.Forms.ToolStripSplitButton
        Me.miEraseGrid = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseBorder = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseLeft = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseRight = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseTop = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseBottom = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseSlash = New System.Windows.Forms.ToolStripMenuItem
        Me.miEraseBackSlash = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbBYSJY = New System.Windows.Forms.ToolStripButton
        Me.cmbGridLine = New ZALRETO.comboEX.ComboImage
        Me.LineImg = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuUnit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miUnitCut = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitSelPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.miUnitClearContext = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitClearAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.miUnitMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitSeparate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.miUnitData = New System.Windows.Forms.ToolStripMenuItem
        Me.miUnitStyle = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miRowCut = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowSelPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.miRowInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.miRowHeight = New System.Windows.Forms.ToolStripMenuItem
        Me.miRowBestHeight = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuCol = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miColCut = New System.Windows.Forms.ToolStripMenuItem
        Me.miColCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.miColPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.miColSelPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.miColInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.miColDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.miColAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.miColWidth = New System.Windows.Forms.ToolStripMenuItem
        Me.miColBestWidth = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuSheet = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miPageInsert = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.miPageRename = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageSort = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.miPageSize = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageDataSource = New System.Windows.Forms.ToolStripMenuItem
        Me.miPageFillCur = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tsbSZGS = New System.Windows.Forms.ToolStripButton
        CType(Me.MyCell, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolFormat.SuspendLayout()
        Me.ContextMenuUnit.SuspendLayout()
        Me.ContextMenuRow.SuspendLayout()
        Me.ContextMenuCol.SuspendLayout()
        Me.ContextMenuSheet.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbFontSize
        '
        Me.cmbFontSize.FormattingEnabled = True
        Me.cmbFontSize.Items.AddRange(New Object() {"5", "6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "30", "36", "42", "48", "72", "100", "150", "300", "500", "800", "1200", "2000"})
        Me.cmbFontSize.Location = New System.Drawing.Point(128, 2)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(72, 20)
        Me.cmbFontSize.TabIndex = 5
        '
        'cmbFont
        '
        Me.cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont.FormattingEnabled = True
        Me.cmbFont.Location = New System.Drawing.Point(12, 2)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(114, 20)
        Me.cmbFont.TabIndex = 4
        '
        'MyCell
        '
        Me.MyCell.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyCell.Enabled = True
        Me.MyCell.Location = New System.Drawing.Point(12, 28)
        Me.MyCell.Name = "MyCell"
        Me.MyCell.OcxState = CType(resources.GetObject("MyCell.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MyCell.Size = New System.Drawing.Size(843, 482)
        Me.MyCell.TabIndex = 1
        '
        'toolFormat
        '
        Me.toolFormat.BackColor = System.Drawing.Color.Transparent
        Me.toolFormat.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolFormat.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnFontBold, Me.tbtnFontItalic, Me.tbtnFontUnderline, Me.tbtnFontColor, Me.ToolStripSeparator1, Me.tbtnMultiLine, Me.tbtnLeft, Me.tbtnCenter, Me.tbtnRight, Me.tbtnTop, Me.tbtnMiddle, Me.tbtnBottom, Me.ToolStripSeparator2, Me.tbtnGridLine, Me.tbtnEraseGridLine, Me.ToolStripSeparator3, Me.tsbBYSJY, Me.tsbSZGS})
        Me.toolFormat.Location = New System.Drawing.Point(0, 0)
        Me.toolFormat.Name = "toolFormat"
        Me.toolFormat.Size = New System.Drawing.Size(867, 25)
        Me.toolFormat.TabIndex = 6
        Me.toolFormat.Text = "ToolStrip1"
        '
        'tbtnFontBold
        '
        Me.tbtnFontBold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnFontBold.Image = My.Resources.Resources.粗体11
        Me.tbtnFontBold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnFontBold.Margin = New System.Windows.Forms.Padding(205, 1, 0, 2)
        Me.tbtnFontBold.Name = "tbtnFontBold"
        Me.tbtnFontBold.Size = New System.Drawing.Size(23, 22)
        Me.tbtnFontBold.Text = "粗体"
        '
        'tbtnFontItalic
        '
        Me.tbtnFontItalic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnFontItalic.Image = My.Resources.Resources.斜体11
        Me.tbtnFontItalic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnFontItalic.Name = "tbtnFontItalic"
        Me.tbtnFontItalic.Size = New System.Drawing.Size(23, 22)
        Me.tbtnFontItalic.Text = "斜体"
        '
        'tbtnFontUnderline
        '
        Me.tbtnFontUnderline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnFontUnderline.Image = My.Resources.Resources.下划线2
        Me.tbtnFontUnderline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnFontUnderline.Name = "tbtnFontUnderline"
        Me.tbtnFontUnderline.Size = New System.Drawing.Size(23, 22)
        Me.tbtnFontUnderline.Text = "下划线"
        '
        'tbtnFontColor
        '
        Me.tbtnFontColor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnFontColor.Image = My.Resources.Resources.字体颜色
        Me.tbtnFontColor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnFontColor.Name = "tbtnFontColor"
        Me.tbtnFontColor.Size = New System.Drawing.Size(23, 22)
        Me.tbtnFontColor.Text = "字体颜色"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnMultiLine
        '
        Me.tbtnMultiLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnMultiLine.Image = My.Resources.Resources.折行显示
        Me.tbtnMultiLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnMultiLine.Name = "tbtnMultiLine"
        Me.tbtnMultiLine.Size = New System.Drawing.Size(23, 22)
        Me.tbtnMultiLine.Text = "折行显示"
        '
        'tbtnLeft
        '
        Me.tbtnLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnLeft.Image = My.Resources.Resources.居左
        Me.tbtnLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnLeft.Name = "tbtnLeft"
        Me.tbtnLeft.Size = New System.Drawing.Size(23, 22)
        Me.tbtnLeft.Text = "左对齐"
        '
        'tbtnCenter
        '
        Me.tbtnCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnCenter.Image = My.Resources.Resources.居中
        Me.tbtnCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnCenter.Name = "tbtnCenter"
        Me.tbtnCenter.Size = New System.Drawing.Size(23, 22)
        Me.tbtnCenter.Text = "水平居中"
        '
        'tbtnRight
        '
        Me.tbtnRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnRight.Image = My.Resources.Resources.居右
        Me.tbtnRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnRight.Name = "tbtnRight"
        Me.tbtnRight.Size = New System.Drawing.Size(23, 22)
        Me.tbtnRight.Text = "右对齐"
        '
        'tbtnTop
        '
        Me.tbtnTop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnTop.Image = My.Resources.Resources.居上
        Me.tbtnTop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnTop.Name = "tbtnTop"
        Me.tbtnTop.Size = New System.Drawing.Size(23, 22)
        Me.tbtnTop.Text = "上对齐"
        '
        'tbtnMiddle
        '
        Me.tbtnMiddle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnMiddle.Image = My.Resources.Resources.垂直居中
        Me.tbtnMiddle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnMiddle.Name = "tbtnMiddle"
        Me.tbtnMiddle.Size = New System.Drawing.Size(23, 22)
        Me.tbtnMiddle.Text = "垂直居中"
        '
        'tbtnBottom
        '
        Me.tbtnBottom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnBottom.Image = My.Resources.Resources.居下
        Me.tbtnBottom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnBottom.Name = "tbtnBottom"
        Me.tbtnBottom.Size = New System.Drawing.Size(23, 22)
        Me.tbtnBottom.Text = "下对齐"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbtnGridLine
        '
        Me.tbtnGridLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnGridLine.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miDrawGrid, Me.miDrawBorder, Me.miDrawLeft, Me.miDrawRight, Me.miDrawTop, Me.miDrawBottom, Me.miDrawSlash, Me.miDrawBackSlash})
        Me.tbtnGridLine.Image = My.Resources.Resources.网格线
        Me.tbtnGridLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnGridLine.Margin = New System.Windows.Forms.Padding(112, 1, 0, 2)
        Me.tbtnGridLine.Name = "tbtnGridLine"
        Me.tbtnGridLine.Size = New System.Drawing.Size(32, 22)
        Me.tbtnGridLine.Text = "网格线"
        '
        'miDrawGrid
        '
        Me.miDrawGrid.Name = "miDrawGrid"
        Me.miDrawGrid.Size = New System.Drawing.Size(148, 22)
        Me.miDrawGrid.Text = "画网格线"
        '
        'miDrawBorder
        '
        Me.miDrawBorder.Name = "miDrawBorder"
        Me.miDrawBorder.Size = New System.Drawing.Size(148, 22)
        Me.miDrawBorder.Text = "画框线"
        '
        'miDrawLeft
        '
        Me.miDrawLeft.Name = "miDrawLeft"
        Me.miDrawLeft.Size = New System.Drawing.Size(148, 22)
        Me.miDrawLeft.Text = "画单元格左线"
        '
        'miDrawRight
        '
        Me.miDrawRight.Name = "miDrawRight"
        Me.miDrawRight.Size = New System.Drawing.Size(148, 22)
        Me.miDrawRight.Text = "画单元格右线"
        '
        'miDrawTop
        '
        Me.miDrawTop.Name = "miDrawTop"
        Me.miDrawTop.Size = New System.Drawing.Size(148, 22)
        Me.miDrawTop.Text = "画单元格上线"
        '
        'miDrawBottom
        '
        Me.miDrawBottom.Name = "miDrawBottom"
        Me.miDrawBottom.Size = New System.Drawing.Size(148, 22)
        Me.miDrawBottom.Text = "画单元格下线"
        '
        'miDrawSlash
        '
        Me.miDrawSlash.Name = "miDrawSlash"
        Me.miDrawSlash.Size = New System.Drawing.Size(148, 22)
        Me.miDrawSlash.Text = "画正斜线"
        '
        'miDrawBackSlash
        '
        Me.miDrawBackSlash.Name = "miDrawBackSlash"
        Me.miDrawBackSlash.Size = New System.Drawing.Size(148, 22)
        Me.miDrawBackSlash.Text = "画反斜线"
        '
        'tbtnEraseGridLine
        '
        Me.tbtnEraseGridLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnEraseGridLine.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miEraseGrid, Me.miEraseBorder, Me.miEraseLeft, Me.miEraseRight, Me.miEraseTop, Me.miEraseBottom, Me.miEraseSlash, Me.miEraseBackSlash})
        Me.tbtnEraseGridLine.Image = My.Resources.Resources.抹网格线最终
        Me.tbtnEraseGridLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbtnEraseGridLine.Name = "tbtnEraseGridLine"
        Me.tbtnEraseGridLine.Size = New System.Drawing.Size(32, 22)
        Me.tbtnEraseGridLine.Text = "抹网格线"
        '
        'miEraseGrid
        '
        Me.miEraseGrid.Name = "miEraseGrid"
        Me.miEraseGrid.Size = New System.Drawing.Size(148, 22)
        Me.miEraseGrid.Text = "抹网格线"
        '
        'miEraseBorder
        '
        Me.miEraseBorder.Name = "miEraseBorder"
        Me.miEraseBorder.Size = New System.Drawing.Size(148, 22)
        Me.miEraseBorder.Text = "抹框线"
        '
        'miEraseLeft
        '
        Me.miEraseLeft.Name = "miEraseLeft"
        Me.miEraseLeft.Size = New System.Drawing.Size(148, 22)
        Me.miEraseLeft.Text = "抹单元格左线"
        '
        'miEraseRight
        '
        Me.miEraseRight.Name = "miEraseRight"
        Me.miEraseRight.Size = New System.Drawing.Size(148, 22)
        Me.miEraseRight.Text = "抹单元格右线"
        '
        'miEraseTop
        '
        Me.miEraseTop.Name = "miEraseTop"
        Me.miEraseTop.Size = New System.Drawing.Size(148, 22)
        Me.miEraseTop.Text = "抹单元格上线"
        '
        'miEraseBottom
        '
        Me.miEraseBottom.Name = "miEraseBottom"
        Me.miEraseBottom.Size = New System.Drawing.Size(148, 22)
        Me.miEraseBottom.Text = "抹单元格下线"
        '
        'miEraseSlash
        '
        Me.miEraseSlash.Name = "miEraseSlash"
        Me.miEraseSlash.Size = New System.Drawing.Size(148, 22)
        Me.miEraseSlash.Text = "抹正斜线"
        '
        'miEraseBackSlash
        '
        Me.miEraseBackSlash.Name = "miEraseBackSlash"
        Me.miEraseBackSlash.Size = New System.Drawing.Size(148, 22)
        Me.miEraseBackSlash.Text = "抹反斜线"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbBYSJY
        '
        Me.tsbBYSJY.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbBYSJY.Image = CType(resources.GetObject("tsbBYSJY.Image"), System.Drawing.Image)
        Me.tsbBYSJY.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBYSJY.Name = "tsbBYSJY"
        Me.tsbBYSJY.Size = New System.Drawing.Size(72, 22)
        Me.tsbBYSJY.Text = "表页数据源"
        Me.tsbBYSJY.Visible = False
        '
        'cmbGridLine
        '
        Me.cmbGridLine.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbGridLine.FormattingEnabled = True
        Me.cmbGridLine.imagelist = Nothing
        Me.cmbGridLine.Location = New System.Drawing.Point(479, 1)
        Me.cmbGridLine.Name = "cmbGridLine"
        Me.cmbGridLine.Size = New System.Drawing.Size(108, 22)
        Me.cmbGridLine.TabIndex = 7
        '
        'LineImg
        '
        Me.LineImg.ImageStream = CType(resources.GetObject("LineImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LineImg.TransparentColor = System.Drawing.Color.Transparent
        Me.LineImg.Images.SetKeyName(0, "")
        Me.LineImg.Images.SetKeyName(1, "")
        Me.LineImg.Images.SetKeyName(2, "")
        Me.LineImg.Images.SetKeyName(3, "")
        Me.LineImg.Images.SetKeyName(4, "")
        Me.LineImg.Images.SetKeyName(5, "")
        Me.LineImg.Images.SetKeyName(6, "")
        Me.LineImg.Images.SetKeyName(7, "")
        Me.LineImg.Images.SetKeyName(8, "")
        Me.LineImg.Images.SetKeyName(9, "")
        Me.LineImg.Images.SetKeyName(10, "")
        '
        'ContextMenuUnit
        '
        Me.ContextMenuUnit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miUnitCut, Me.miUnitCopy, Me.miUnitPaste, Me.miUnitSelPaste, Me.ToolStripSeparator4, Me.miUnitClearContext, Me.miUnitClearAll, Me.ToolStripSeparator5, Me.miUnitMerge, Me.miUnitSeparate, Me.ToolStripSeparator6, Me.miUnitData, Me.miUnitStyle})
        Me.ContextMenuUnit.Name = "ContextMenuUnit"
        Me.ContextMenuUnit.Size = New System.Drawing.Size(186, 242)
        '
        'miUnitCut
        '
        Me.miUnitCut.Name = "miUnitCut"
        Me.miUnitCut.Size = New System.Drawing.Size(185, 22)
        Me.miUnitCut.Text = "剪切(&T)"
        '
        'miUnitCopy
        '
        Me.miUnitCopy.Name = "miUnitCopy"
        Me.miUnitCopy.Size = New System.Drawing.Size(185, 22)
        Me.miUnitCopy.Text = "复制(&C)"
        '
        'miUnitPaste
        '
        Me.miUnitPaste.Name = "miUnitPaste"
        Me.miUnitPaste.Size = New System.Drawing.Size(185, 22)
        Me.miUnitPaste.Text = "粘贴(&P)"
        '
        'miUnitSelPaste
        '
        Me.miUnitSelPaste.Name = "miUnitSelPaste"
        Me.miUnitSelPaste.Size = New System.Drawing.Size(185, 22)
        Me.miUnitSelPaste.Text = "选择性粘贴(&S)..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(182, 6)
        '
        'miUnitClearContext
        '
        Me.miUnitClearContext.Name = "miUnitClearContext"
        Me.miUnitClearContext.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.miUnitClearContext.Size = New System.Drawing.Size(185, 22)
        Me.miUnitClearContext.Text = "清除内容(&C)"
        '
        'miUnitClearAll
        '
        Me.miUnitClearAll.Name = "miUnitClearAll"
        Me.miUnitClearAll.Size = New System.Drawing.Size(185, 22)
        Me.miUnitClearAll.Text = "清除全部(&A)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(182, 6)
        '
        'miUnitMerge
        '
        Me.miUnitMerge.Name = "miUnitMerge"
        Me.miUnitMerge.Size = New System.Drawing.Size(185, 22)
        Me.miUnitMerge.Text = "设置组合(&J)"
        '
        'miUnitSeparate
        '
        Me.miUnitSeparate.Name = "miUnitSeparate"
        Me.miUnitSeparate.Size = New System.Drawing.Size(185, 22)
        Me.miUnitSeparate.Text = "取消组合(&U)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(182, 6)
        '
        'miUnitData
        '
        Me.miUnitData.Name = "miUnitData"
        Me.miUnitData.Size = New System.Drawing.Size(185, 22)
        Me.miUnitData.Text = "单元格数据..."
        '
        'miUnitStyle
        '
        Me.miUnitStyle.Name = "miUnitStyle"
        Me.miUnitStyle.Size = New System.Drawing.Size(185, 22)
        Me.miUnitStyle.Text = "单元格格式..."
        '
        'ContextMenuRow
        '
        Me.ContextMenuRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miRowCut, Me.miRowCopy, Me.miRowPaste, Me.miRowSelPaste, Me.ToolStripSeparator7, Me.miRowInsert, Me.miRowDelete, Me.miRowAdd, Me.ToolStripSeparator8, Me.miRowHeight, Me.miRowBestHeight})
        Me.ContextMenuRow.Name = "ContextMenuRow"
        Me.ContextMenuRow.Size = New System.Drawing.Size(161, 214)
        '
        'miRowCut
        '
        Me.miRowCut.Name = "miRowCut"
        Me.miRowCut.Size = New System.Drawing.Size(160, 22)
        Me.miRowCut.Text = "剪切(&T)"
        '
        'miRowCopy
        '
        Me.miRowCopy.Name = "miRowCopy"
        Me.miRowCopy.Size = New System.Drawing.Size(160, 22)
        Me.miRowCopy.Text = "复制(&C)"
        '
        'miRowPaste
        '
        Me.miRowPaste.Name = "miRowPaste"
        Me.miRowPaste.Size = New System.Drawing.Size(160, 22)
        Me.miRowPaste.Text = "粘贴(&P)"
        '
        'miRowSelPaste
        '
        Me.miRowSelPaste.Name = "miRowSelPaste"
        Me.miRowSelPaste.Size = New System.Drawing.Size(160, 22)
        Me.miRowSelPaste.Text = "选择性粘贴(&S)..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(157, 6)
        '
        'miRowInsert
        '
        Me.miRowInsert.Name = "miRowInsert"
        Me.miRowInsert.Size = New System.Drawing.Size(160, 22)
        Me.miRowInsert.Text = "插入表行(&I)"
        '
        'miRowDelete
        '
        Me.miRowDelete.Name = "miRowDelete"
        Me.miRowDelete.Size = New System.Drawing.Size(160, 22)
        Me.miRowDelete.Text = "删除表行(&D)"
        '
        'miRowAdd
        '
        Me.miRowAdd.Name = "miRowAdd"
        Me.miRowAdd.Size = New System.Drawing.Size(160, 22)
        Me.miRowAdd.Text = "追加表行(&A)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(157, 6)
        '
        'miRowHeight
        '
        Me.miRowHeight.Name = "miRowHeight"
        Me.miRowHeight.Size = New System.Drawing.Size(160, 22)
        Me.miRowHeight.Text = "行高(&H)"
        '
        'miRowBestHeight
        '
        Me.miRowBestHeight.Name = "miRowBestHeight"
        Me.miRowBestHeight.Size = New System.Drawing.Size(160, 22)
        Me.miRowBestHeight.Text = "最适合行高(&B)"
        '
        'ContextMenuCol
        '
        Me.ContextMenuCol.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miColCut, Me.miColCopy, Me.miColPaste, Me.miColSelPaste, Me.ToolStripSeparator9, Me.miColInsert, Me.miColDelete, Me.miColAdd, Me.ToolStripSeparator10, Me.miColWidth, Me.miColBestWidth})
        Me.ContextMenuCol.Name = "ContextMenuCol"
        Me.ContextMenuCol.Size = New System.Drawing.Size(161, 214)
        '
        'miColCut
        '
        Me.miColCut.Name = "miColCut"
        Me.miColCut.Size = New System.Drawing.Size(160, 22)
        Me.miColCut.Text = "剪切(&T)"
        '
        'miColCopy
        '
        Me.miColCopy.Name = "miColCopy"
        Me.miColCopy.Size = New System.Drawing.Size(160, 22)
        Me.miColCopy.Text = "复制(&C)"
        '
        'miColPaste
        '
        Me.miColPaste.Name = "miColPaste"
        Me.miColPaste.Size = New System.Drawing.Size(160, 22)
        Me.miColPaste.Text = "粘贴(&P)"
        '
        'miColSelPaste
        '
        Me.miColSelPaste.Name = "miColSelPaste"
        Me.miColSelPaste.Size = New System.Drawing.Size(160, 22)
        Me.miColSelPaste.Text = "选择性粘贴(&S)..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(157, 6)
        '
        'miColInsert
        '
        Me.miColInsert.Name = "miColInsert"
        Me.miColInsert.Size = New System.Drawing.Size(160, 22)
        Me.miColInsert.Text = "插入表列(&I)"
        '
        'miColDelete
        '
        Me.miColDelete.Name = "miColDelete"
        Me.miColDelete.Size = New System.Drawing.Size(160, 22)
        Me.miColDelete.Text = "删除表列(&D)"
        '
        'miColAdd
        '
        Me.miColAdd.Name = "miColAdd"
        Me.miColAdd.Size = New System.Drawing.Size(160, 22)
        Me.miColAdd.Text = "追加表列(&A)"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(157, 6)
        '
        'miColWidth
        '
        Me.miColWidth.Name = "miColWidth"
        Me.miColWidth.Size = New System.Drawing.Size(160, 22)
        Me.miColWidth.Text = "列宽(&H)"
        '
        'miColBestWidth
        '
        Me.miColBestWidth.Name = "miColBestWidth"
        Me.miColBestWidth.Size = New System.Drawing.Size(160, 22)
        Me.miColBestWidth.Text = "最适合列宽(&B)"
        '
        'ContextMenuSheet
        '
        Me.ContextMenuSheet.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miPageInsert, Me.miPageDelete, Me.miPageAdd, Me.ToolStripSeparator11, Me.miPageRename, Me.miPageSort, Me.ToolStripSeparator12, Me.miPageSize, Me.miPageSaveAs, Me.miPageDataSource, Me.miPageFillCur})
        Me.ContextMenuSheet.Name = "ContextMenuSheet"
        Me.ContextMenuSheet.Size = New System.Drawing.Size(164, 214)
        '
        'miPageInsert
        '
        Me.miPageInsert.Name = "miPageInsert"
        Me.miPageInsert.Size = New System.Drawing.Size(163, 22)
        Me.miPageInsert.Text = "插入表页(&I)..."
        '
        'miPageDelete
        '
        Me.miPageDelete.Name = "miPageDelete"
        Me.miPageDelete.Size = New System.Drawing.Size(163, 22)
        Me.miPageDelete.Text = "删除表页(&D)..."
        '
        'miPageAdd
        '
        Me.miPageAdd.Name = "miPageAdd"
        Me.miPageAdd.Size = New System.Drawing.Size(163, 22)
        Me.miPageAdd.Text = "追加表页(&A)..."
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(160, 6)
        '
        'miPageRename
        '
        Me.miPageRename.Name = "miPageRename"
        Me.miPageRename.Size = New System.Drawing.Size(163, 22)
        Me.miPageRename.Text = "重命名(&R)..."
        '
        'miPageSort
        '
        Me.miPageSort.Name = "miPageSort"
        Me.miPageSort.Size = New System.Drawing.Size(163, 22)
        Me.miPageSort.Text = "表页排序(&S)..."
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(160, 6)
        '
        'miPageSize
        '
        Me.miPageSize.Name = "miPageSize"
        Me.miPageSize.Size = New System.Drawing.Size(163, 22)
        Me.miPageSize.Text = "表尺寸(&F)..."
        '
        'miPageSaveAs
        '
        Me.miPageSaveAs.Name = "miPageSaveAs"
        Me.miPageSaveAs.Size = New System.Drawing.Size(163, 22)
        Me.miPageSaveAs.Text = "表页另存为(&O)..."
        '
        'miPageDataSource
        '
        Me.miPageDataSource.Name = "miPageDataSource"
        Me.miPageDataSource.Size = New System.Drawing.Size(163, 22)
        Me.miPageDataSource.Text = "表页数据源..."
        Me.miPageDataSource.Visible = False
        '
        'miPageFillCur
        '
        Me.miPageFillCur.Name = "miPageFillCur"
        Me.miPageFillCur.Size = New System.Drawing.Size(163, 22)
        Me.miPageFillCur.Text = "填充当前表页..."
        Me.miPageFillCur.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(-2, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(869, 23)
        Me.Label1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(856, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 38)
        Me.Label2.TabIndex = 9
        '
        'tsbSZGS
        '
        Me.tsbSZGS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSZGS.Image = CType(resources.GetObject("tsbSZGS.Image"), System.Drawing.Image)
        Me.tsbSZGS.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSZGS.Name = "tsbSZGS"
        Me.tsbSZGS.Size = New System.Drawing.Size(60, 22)
        Me.tsbSZGS.Text = "设置公式"
        Me.tsbSZGS.Visible = False
        '
        'SolvaBexInner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(867, 522)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MyCell)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbGridLine)
        Me.Controls.Add(Me.cmbFontSize)
        Me.Controls.Add(Me.cmbFont)
        Me.Controls.Add(Me.toolFormat)
        Me.Name = "SolvaBexInner"
        Me.Text = "SolvaBexInner"
        CType(Me.MyCell, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolFormat.ResumeLayout(False)
        Me.toolFormat.PerformLayout()
        Me.ContextMenuUnit.ResumeLayout(False)
        Me.ContextMenuRow.ResumeLayout(False)
        Me.ContextMenuCol.ResumeLayout(False)
        Me.ContextMenuSheet.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MyCell As AxCELL50Lib.AxCell
    Friend WithEvents cmbFont As ZALRETO.FCCXComboBox
    Friend WithEvents cmbFontSize As ZALRETO.FCCXComboBox
    Friend WithEvents toolFormat As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnFontBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnFontItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnFontUnderline As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnFontColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnMiddle As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbtnBottom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbtnGridLine As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents tbtnEraseGridLine As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmbGridLine As ZALRETO.comboEX.ComboImage
    Friend WithEvents tbtnMultiLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents LineImg As System.Windows.Forms.ImageList
    Friend WithEvents miDrawGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawBorder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawSlash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miDrawBackSlash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseBorder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseSlash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miEraseBackSlash As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuUnit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuRow As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuSheet As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miUnitCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitSelPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miUnitClearContext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitClearAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miUnitMerge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitSeparate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miUnitData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miUnitStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowSelPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miRowInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miRowHeight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miRowBestHeight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColSelPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miColInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miColWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miColBestWidth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miPageRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageSort As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miPageSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageDataSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPageFillCur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tsbBYSJY As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSZGS As System.Windows.Forms.ToolStripButton
End Class
