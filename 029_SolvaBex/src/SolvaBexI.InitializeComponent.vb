Partial Public Class SolvaBexI
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SolvaBexI))
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.mbiFile = New System.Windows.Forms.MenuItem()
        Me.mbiFileNew = New System.Windows.Forms.MenuItem()
        Me.mbiFileOpen = New System.Windows.Forms.MenuItem()
        Me.mbiFileClose = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.mbiFileSave = New System.Windows.Forms.MenuItem()
        Me.mbiFileSaveAs = New System.Windows.Forms.MenuItem()
        Me.mbiFileSheetSaveAS = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mbiFileImport = New System.Windows.Forms.MenuItem()
        Me.mbiFileImpTXT = New System.Windows.Forms.MenuItem()
        Me.mbiFileImpCSV = New System.Windows.Forms.MenuItem()
        Me.mbiFileImpXLS = New System.Windows.Forms.MenuItem()
        Me.mbiFileImpMXLS = New System.Windows.Forms.MenuItem()
        Me.mbiFileExport = New System.Windows.Forms.MenuItem()
        Me.mbiFileExpTXT = New System.Windows.Forms.MenuItem()
        Me.mbiFileExpCSV = New System.Windows.Forms.MenuItem()
        Me.mbiExpHTML = New System.Windows.Forms.MenuItem()
        Me.mbiFileExpXLS = New System.Windows.Forms.MenuItem()
        Me.mbiFileExpPDF = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.mbiFilePageSetup = New System.Windows.Forms.MenuItem()
        Me.mbiFilePrintPreview = New System.Windows.Forms.MenuItem()
        Me.mbiFilePrint = New System.Windows.Forms.MenuItem()
        Me.MenuItem16 = New System.Windows.Forms.MenuItem()
        Me.mbiFileQuit = New System.Windows.Forms.MenuItem()
        Me.mbiEdit = New System.Windows.Forms.MenuItem()
        Me.mbiEditUnDo = New System.Windows.Forms.MenuItem()
        Me.mbiEditRedo = New System.Windows.Forms.MenuItem()
        Me.MenuItem73 = New System.Windows.Forms.MenuItem()
        Me.mbiEditCut = New System.Windows.Forms.MenuItem()
        Me.mbiEditCopy = New System.Windows.Forms.MenuItem()
        Me.mbiEditPaste = New System.Windows.Forms.MenuItem()
        Me.mbiEditSelPaste = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.mbiEditFind = New System.Windows.Forms.MenuItem()
        Me.mbiEditReplace = New System.Windows.Forms.MenuItem()
        Me.mbiEditGoto = New System.Windows.Forms.MenuItem()
        Me.MenuItem74 = New System.Windows.Forms.MenuItem()
        Me.mbiEditClear = New System.Windows.Forms.MenuItem()
        Me.mbiEditClearFormula = New System.Windows.Forms.MenuItem()
        Me.mbiEditClearContext = New System.Windows.Forms.MenuItem()
        Me.mbiEditClearFormat = New System.Windows.Forms.MenuItem()
        Me.mbiEditClearAll = New System.Windows.Forms.MenuItem()
        Me.mbiEditSelAll = New System.Windows.Forms.MenuItem()
        Me.mbiFormat = New System.Windows.Forms.MenuItem()
        Me.mbiFormatCell = New System.Windows.Forms.MenuItem()
        Me.mbiFormatSheetSize = New System.Windows.Forms.MenuItem()
        Me.mbiFormatRow = New System.Windows.Forms.MenuItem()
        Me.mbiFormatInsRow = New System.Windows.Forms.MenuItem()
        Me.mbiFormatDelRow = New System.Windows.Forms.MenuItem()
        Me.mbiFormatAppRow = New System.Windows.Forms.MenuItem()
        Me.MenuItem36 = New System.Windows.Forms.MenuItem()
        Me.mbiFormatRowHeight = New System.Windows.Forms.MenuItem()
        Me.mbiFormatRowHidden = New System.Windows.Forms.MenuItem()
        Me.mbiFormatRowUnHidden = New System.Windows.Forms.MenuItem()
        Me.mbiFormatCol = New System.Windows.Forms.MenuItem()
        Me.mbiFormatInsCol = New System.Windows.Forms.MenuItem()
        Me.mbiFormatDelCol = New System.Windows.Forms.MenuItem()
        Me.mbiFormatAppCol = New System.Windows.Forms.MenuItem()
        Me.MenuItem42 = New System.Windows.Forms.MenuItem()
        Me.mbiFormatColWidth = New System.Windows.Forms.MenuItem()
        Me.mbiFormatColHidden = New System.Windows.Forms.MenuItem()
        Me.mbiFormatColUnHidden = New System.Windows.Forms.MenuItem()
        Me.MenuItem46 = New System.Windows.Forms.MenuItem()
        Me.mbiFormatDrawLine = New System.Windows.Forms.MenuItem()
        Me.mbiFormatInsPic = New System.Windows.Forms.MenuItem()
        Me.mbiFormatDelPic = New System.Windows.Forms.MenuItem()
        Me.mbiFormatMerge = New System.Windows.Forms.MenuItem()
        Me.mbiFormatSeparator = New System.Windows.Forms.MenuItem()
        Me.MenuItem52 = New System.Windows.Forms.MenuItem()
        Me.mbiFormatBestHeight = New System.Windows.Forms.MenuItem()
        Me.mbiFormatBestWidth = New System.Windows.Forms.MenuItem()
        Me.MenuItem55 = New System.Windows.Forms.MenuItem()
        Me.mbiFormatCellData = New System.Windows.Forms.MenuItem()
        Me.mbiFormula = New System.Windows.Forms.MenuItem()
        Me.mbiFormulaInput = New System.Windows.Forms.MenuItem()
        Me.mbiSheet = New System.Windows.Forms.MenuItem()
        Me.mbiSheetRename = New System.Windows.Forms.MenuItem()
        Me.mbiSheetProtected = New System.Windows.Forms.MenuItem()
        Me.MenuItem62 = New System.Windows.Forms.MenuItem()
        Me.mbiSheetIns = New System.Windows.Forms.MenuItem()
        Me.mbiSheetDel = New System.Windows.Forms.MenuItem()
        Me.mbiSheetAppend = New System.Windows.Forms.MenuItem()
        Me.MenuItem66 = New System.Windows.Forms.MenuItem()
        Me.mbiSheetDataSource = New System.Windows.Forms.MenuItem()
        Me.mbiSheetFillData = New System.Windows.Forms.MenuItem()
        Me.mbiSheetClearData = New System.Windows.Forms.MenuItem()
        Me.mbiHelp = New System.Windows.Forms.MenuItem()
        Me.mbiHelpHelp = New System.Windows.Forms.MenuItem()
        Me.MenuItem72 = New System.Windows.Forms.MenuItem()
        Me.mbiHelpAbout = New System.Windows.Forms.MenuItem()
        Me.FileImg = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuUnit = New System.Windows.Forms.ContextMenu()
        Me.CmbiCut = New System.Windows.Forms.MenuItem()
        Me.CmbiCopy = New System.Windows.Forms.MenuItem()
        Me.CmbiPlaster = New System.Windows.Forms.MenuItem()
        Me.CmbiSelectP = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.CmbiFormula = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.CmbiDelC = New System.Windows.Forms.MenuItem()
        Me.CmbiDelF = New System.Windows.Forms.MenuItem()
        Me.CmbiDelAll = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.CmbiFormatMerge = New System.Windows.Forms.MenuItem()
        Me.CmbiFormatSeparator = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.CmbiFormatCellData = New System.Windows.Forms.MenuItem()
        Me.CmbiUnitF = New System.Windows.Forms.MenuItem()
        Me.CmbiSuperL = New System.Windows.Forms.MenuItem()
        Me.ContextMenuRow = New System.Windows.Forms.ContextMenu()
        Me.RmbiCut = New System.Windows.Forms.MenuItem()
        Me.RmbiCopy = New System.Windows.Forms.MenuItem()
        Me.RmbiPaste = New System.Windows.Forms.MenuItem()
        Me.RmbiSelPaste = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.RmbiInsertSheet = New System.Windows.Forms.MenuItem()
        Me.RmbiDelSheet = New System.Windows.Forms.MenuItem()
        Me.RmbiAppSheet = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.RmbiColWidth = New System.Windows.Forms.MenuItem()
        Me.RmbiBestWidth = New System.Windows.Forms.MenuItem()
        Me.RmbiHide = New System.Windows.Forms.MenuItem()
        Me.RmbiUndoHide = New System.Windows.Forms.MenuItem()
        Me.ContextMenuCol = New System.Windows.Forms.ContextMenu()
        Me.OmbiCut = New System.Windows.Forms.MenuItem()
        Me.OmbiCopy = New System.Windows.Forms.MenuItem()
        Me.OmbiPaste = New System.Windows.Forms.MenuItem()
        Me.OmbiSelPaste = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.OmbiInsetCol = New System.Windows.Forms.MenuItem()
        Me.OmbiDelCol = New System.Windows.Forms.MenuItem()
        Me.OmbiAppCol = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.OmbiColWidth = New System.Windows.Forms.MenuItem()
        Me.OmbiBestWidth = New System.Windows.Forms.MenuItem()
        Me.OmbiHide = New System.Windows.Forms.MenuItem()
        Me.OmbiUndoHide = New System.Windows.Forms.MenuItem()
        Me.ContextMenuSheet = New System.Windows.Forms.ContextMenu()
        Me.SmbiInsertSheet = New System.Windows.Forms.MenuItem()
        Me.SmbiDelSheet = New System.Windows.Forms.MenuItem()
        Me.SmbiAppSheet = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.SmbiRename = New System.Windows.Forms.MenuItem()
        Me.SmbiTaxis = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.SmbiSheetSize = New System.Windows.Forms.MenuItem()
        Me.SmbiSaveAs = New System.Windows.Forms.MenuItem()
        Me.SmbiDataSourse = New System.Windows.Forms.MenuItem()
        Me.SmbiFillSheet = New System.Windows.Forms.MenuItem()
        Me.StandardBar = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBSave = New System.Windows.Forms.ToolBarButton()
        Me.ToolBPrint = New System.Windows.Forms.ToolBarButton()
        Me.ToolBpriView = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBCut = New System.Windows.Forms.ToolBarButton()
        Me.ToolBCopy = New System.Windows.Forms.ToolBarButton()
        Me.ToolBpaste = New System.Windows.Forms.ToolBarButton()
        Me.ToolBUndo = New System.Windows.Forms.ToolBarButton()
        Me.ToolBGoon = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBFind = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBnet = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBApeak = New System.Windows.Forms.ToolBarButton()
        Me.ToolBLevel = New System.Windows.Forms.ToolBarButton()
        Me.ToolBHideLine = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton31 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBStart = New System.Windows.Forms.ToolBarButton()
        Me.ComBoxFind = New System.Windows.Forms.ComboBox()
        Me.ComBoxZone = New System.Windows.Forms.ComboBox()
        Me.ToolBarFormat = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton16 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton17 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton18 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton19 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton20 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton21 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton22 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton23 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBBig = New System.Windows.Forms.ToolBarButton()
        Me.ToolBInclined = New System.Windows.Forms.ToolBarButton()
        Me.ToolBLine = New System.Windows.Forms.ToolBarButton()
        Me.ToolBBackColor = New System.Windows.Forms.ToolBarButton()
        Me.ToolBFontColor = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton24 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBShow = New System.Windows.Forms.ToolBarButton()
        Me.ToolBLeft = New System.Windows.Forms.ToolBarButton()
        Me.ToolBCenter = New System.Windows.Forms.ToolBarButton()
        Me.ToolBRight = New System.Windows.Forms.ToolBarButton()
        Me.ToolBUp = New System.Windows.Forms.ToolBarButton()
        Me.ToolBMid = New System.Windows.Forms.ToolBarButton()
        Me.ToolBDown = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton25 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton26 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton27 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton28 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton29 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBDrawLine = New System.Windows.Forms.ToolBarButton()
        Me.ContextMenuDraw = New System.Windows.Forms.ContextMenu()
        Me.DmbiNet = New System.Windows.Forms.MenuItem()
        Me.DmbiOut = New System.Windows.Forms.MenuItem()
        Me.DmbiLeft = New System.Windows.Forms.MenuItem()
        Me.DmbiRight = New System.Windows.Forms.MenuItem()
        Me.DmbiUP = New System.Windows.Forms.MenuItem()
        Me.DmbiDown = New System.Windows.Forms.MenuItem()
        Me.DmbiInclined = New System.Windows.Forms.MenuItem()
        Me.DmbiInclinedd = New System.Windows.Forms.MenuItem()
        Me.ToolBUndoDraw = New System.Windows.Forms.ToolBarButton()
        Me.ContextMenuErasure = New System.Windows.Forms.ContextMenu()
        Me.EmbiNet = New System.Windows.Forms.MenuItem()
        Me.EmbiOut = New System.Windows.Forms.MenuItem()
        Me.EmbiLeft = New System.Windows.Forms.MenuItem()
        Me.EmbiRight = New System.Windows.Forms.MenuItem()
        Me.EmbiUP = New System.Windows.Forms.MenuItem()
        Me.EmbiDown = New System.Windows.Forms.MenuItem()
        Me.EmbiInclined = New System.Windows.Forms.MenuItem()
        Me.EmbiInclinedd = New System.Windows.Forms.MenuItem()
        Me.ToolBarButton30 = New System.Windows.Forms.ToolBarButton()
        Me.ComBoxFont = New System.Windows.Forms.ComboBox()
        Me.ComBoxSize = New System.Windows.Forms.ComboBox()
        Me.ComboImage = New ZALRETO.comboEX.ComboImage()
        Me.LineImg = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerUndo = New System.Windows.Forms.Timer(Me.components)
        Me.StatusBar = New System.Windows.Forms.StatusBar()
        Me.SBarPalPlace = New System.Windows.Forms.StatusBarPanel()
        Me.SBarPal1 = New System.Windows.Forms.StatusBarPanel()
        Me.SBarPal2 = New System.Windows.Forms.StatusBarPanel()
        Me.SBarPal3 = New System.Windows.Forms.StatusBarPanel()
        Me.ContextMenuStats = New System.Windows.Forms.ContextMenu()
        Me.TmbiPels = New System.Windows.Forms.MenuItem()
        Me.TmbiMm = New System.Windows.Forms.MenuItem()
        Me.comTJLB = New System.Windows.Forms.ComboBox()
        Me.lst统计表 = New System.Windows.Forms.ListBox()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.txtAdd = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnADD_LB = New System.Windows.Forms.Button()
        Me.btn_DEL_LB = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MyCell = New AxCELL50Lib.AxCell()
        CType(Me.SBarPalPlace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBarPal1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBarPal2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBarPal3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MyCell, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFile, Me.mbiEdit, Me.mbiFormat, Me.mbiFormula, Me.mbiSheet, Me.mbiHelp})
        '
        'mbiFile
        '
        Me.mbiFile.Index = 0
        Me.mbiFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFileNew, Me.mbiFileOpen, Me.mbiFileClose, Me.MenuItem6, Me.mbiFileSave, Me.mbiFileSaveAs, Me.mbiFileSheetSaveAS, Me.MenuItem10, Me.mbiFileImport, Me.mbiFileExport, Me.MenuItem13, Me.mbiFilePageSetup, Me.mbiFilePrintPreview, Me.mbiFilePrint, Me.MenuItem16, Me.mbiFileQuit})
        Me.mbiFile.Text = "文件(&F)"
        '
        'mbiFileNew
        '
        Me.mbiFileNew.Index = 0
        Me.mbiFileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mbiFileNew.Text = "新建(&N)"
        Me.mbiFileNew.Visible = False
        '
        'mbiFileOpen
        '
        Me.mbiFileOpen.Index = 1
        Me.mbiFileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mbiFileOpen.Text = "打开(&O)..."
        Me.mbiFileOpen.Visible = False
        '
        'mbiFileClose
        '
        Me.mbiFileClose.Index = 2
        Me.mbiFileClose.Text = "关闭(&C)"
        Me.mbiFileClose.Visible = False
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        Me.MenuItem6.Visible = False
        '
        'mbiFileSave
        '
        Me.mbiFileSave.Index = 4
        Me.mbiFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mbiFileSave.Text = "保存(&S)"
        '
        'mbiFileSaveAs
        '
        Me.mbiFileSaveAs.Index = 5
        Me.mbiFileSaveAs.Text = "另存为(&A)..."
        '
        'mbiFileSheetSaveAS
        '
        Me.mbiFileSheetSaveAS.Index = 6
        Me.mbiFileSheetSaveAS.Text = "表页另存为(&H)..."
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 7
        Me.MenuItem10.Text = "-"
        '
        'mbiFileImport
        '
        Me.mbiFileImport.Index = 8
        Me.mbiFileImport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFileImpTXT, Me.mbiFileImpCSV, Me.mbiFileImpXLS, Me.mbiFileImpMXLS})
        Me.mbiFileImport.Text = "读入文件(&I)"
        '
        'mbiFileImpTXT
        '
        Me.mbiFileImpTXT.Index = 0
        Me.mbiFileImpTXT.Text = "文本文件"
        '
        'mbiFileImpCSV
        '
        Me.mbiFileImpCSV.Index = 1
        Me.mbiFileImpCSV.Text = "CSV文件"
        '
        'mbiFileImpXLS
        '
        Me.mbiFileImpXLS.Index = 2
        Me.mbiFileImpXLS.Text = "Excel文件"
        '
        'mbiFileImpMXLS
        '
        Me.mbiFileImpMXLS.Index = 3
        Me.mbiFileImpMXLS.Text = "批量转换Excel"
        '
        'mbiFileExport
        '
        Me.mbiFileExport.Index = 9
        Me.mbiFileExport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFileExpTXT, Me.mbiFileExpCSV, Me.mbiExpHTML, Me.mbiFileExpXLS, Me.mbiFileExpPDF})
        Me.mbiFileExport.Text = "输出文件(&E)"
        '
        'mbiFileExpTXT
        '
        Me.mbiFileExpTXT.Index = 0
        Me.mbiFileExpTXT.Text = "输出纯文本文件"
        '
        'mbiFileExpCSV
        '
        Me.mbiFileExpCSV.Index = 1
        Me.mbiFileExpCSV.Text = "CSV文件"
        '
        'mbiExpHTML
        '
        Me.mbiExpHTML.Index = 2
        Me.mbiExpHTML.Text = "输出HTML文件"
        '
        'mbiFileExpXLS
        '
        Me.mbiFileExpXLS.Index = 3
        Me.mbiFileExpXLS.Text = "输出Excel文件"
        '
        'mbiFileExpPDF
        '
        Me.mbiFileExpPDF.Index = 4
        Me.mbiFileExpPDF.Text = "PDF文件"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 10
        Me.MenuItem13.Text = "-"
        '
        'mbiFilePageSetup
        '
        Me.mbiFilePageSetup.Index = 11
        Me.mbiFilePageSetup.Text = "页面设置(&G)..."
        '
        'mbiFilePrintPreview
        '
        Me.mbiFilePrintPreview.Index = 12
        Me.mbiFilePrintPreview.Text = "打印预览(&V)..."
        '
        'mbiFilePrint
        '
        Me.mbiFilePrint.Index = 13
        Me.mbiFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mbiFilePrint.Text = "打印(&P)..."
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 14
        Me.MenuItem16.Text = "-"
        '
        'mbiFileQuit
        '
        Me.mbiFileQuit.Index = 15
        Me.mbiFileQuit.Text = "退出(&X)"
        '
        'mbiEdit
        '
        Me.mbiEdit.Index = 1
        Me.mbiEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiEditUnDo, Me.mbiEditRedo, Me.MenuItem73, Me.mbiEditCut, Me.mbiEditCopy, Me.mbiEditPaste, Me.mbiEditSelPaste, Me.MenuItem15, Me.mbiEditFind, Me.mbiEditReplace, Me.mbiEditGoto, Me.MenuItem74, Me.mbiEditClear, Me.mbiEditSelAll})
        Me.mbiEdit.Text = "编辑(&E)"
        '
        'mbiEditUnDo
        '
        Me.mbiEditUnDo.Enabled = False
        Me.mbiEditUnDo.Index = 0
        Me.mbiEditUnDo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mbiEditUnDo.Text = "撤消(&U)"
        '
        'mbiEditRedo
        '
        Me.mbiEditRedo.Enabled = False
        Me.mbiEditRedo.Index = 1
        Me.mbiEditRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.mbiEditRedo.Text = "重做(&R)"
        '
        'MenuItem73
        '
        Me.MenuItem73.Index = 2
        Me.MenuItem73.Text = "-"
        '
        'mbiEditCut
        '
        Me.mbiEditCut.Index = 3
        Me.mbiEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mbiEditCut.Text = "剪切(&T)"
        '
        'mbiEditCopy
        '
        Me.mbiEditCopy.Index = 4
        Me.mbiEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mbiEditCopy.Text = "复制(&C)"
        '
        'mbiEditPaste
        '
        Me.mbiEditPaste.Index = 5
        Me.mbiEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mbiEditPaste.Text = "粘贴(&V)"
        '
        'mbiEditSelPaste
        '
        Me.mbiEditSelPaste.Index = 6
        Me.mbiEditSelPaste.Text = "选择性粘贴(&S)"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 7
        Me.MenuItem15.Text = "-"
        '
        'mbiEditFind
        '
        Me.mbiEditFind.Index = 8
        Me.mbiEditFind.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mbiEditFind.Text = "查找(&F)..."
        '
        'mbiEditReplace
        '
        Me.mbiEditReplace.Index = 9
        Me.mbiEditReplace.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mbiEditReplace.Text = "替换(&H)..."
        '
        'mbiEditGoto
        '
        Me.mbiEditGoto.Index = 10
        Me.mbiEditGoto.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.mbiEditGoto.Text = "定位(&L)..."
        '
        'MenuItem74
        '
        Me.MenuItem74.Index = 11
        Me.MenuItem74.Text = "-"
        '
        'mbiEditClear
        '
        Me.mbiEditClear.Index = 12
        Me.mbiEditClear.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiEditClearFormula, Me.mbiEditClearContext, Me.mbiEditClearFormat, Me.mbiEditClearAll})
        Me.mbiEditClear.Text = "清除(&R)"
        '
        'mbiEditClearFormula
        '
        Me.mbiEditClearFormula.Index = 0
        Me.mbiEditClearFormula.Text = "清除公式(&L)"
        '
        'mbiEditClearContext
        '
        Me.mbiEditClearContext.Index = 1
        Me.mbiEditClearContext.Text = "清除文字(&C)"
        '
        'mbiEditClearFormat
        '
        Me.mbiEditClearFormat.Index = 2
        Me.mbiEditClearFormat.Text = "清除格式(&F)"
        '
        'mbiEditClearAll
        '
        Me.mbiEditClearAll.Index = 3
        Me.mbiEditClearAll.Text = "清除全部(&A)"
        '
        'mbiEditSelAll
        '
        Me.mbiEditSelAll.Index = 13
        Me.mbiEditSelAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mbiEditSelAll.Text = "全选(&A)"
        '
        'mbiFormat
        '
        Me.mbiFormat.Index = 2
        Me.mbiFormat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFormatCell, Me.mbiFormatSheetSize, Me.mbiFormatRow, Me.mbiFormatCol, Me.MenuItem46, Me.mbiFormatDrawLine, Me.mbiFormatInsPic, Me.mbiFormatDelPic, Me.mbiFormatMerge, Me.mbiFormatSeparator, Me.MenuItem52, Me.mbiFormatBestHeight, Me.mbiFormatBestWidth, Me.MenuItem55, Me.mbiFormatCellData})
        Me.mbiFormat.Text = "格式(&S)"
        '
        'mbiFormatCell
        '
        Me.mbiFormatCell.Index = 0
        Me.mbiFormatCell.Text = "单元格(&C)..."
        '
        'mbiFormatSheetSize
        '
        Me.mbiFormatSheetSize.Index = 1
        Me.mbiFormatSheetSize.Text = "表页尺寸(&F)..."
        '
        'mbiFormatRow
        '
        Me.mbiFormatRow.Index = 2
        Me.mbiFormatRow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFormatInsRow, Me.mbiFormatDelRow, Me.mbiFormatAppRow, Me.MenuItem36, Me.mbiFormatRowHeight, Me.mbiFormatRowHidden, Me.mbiFormatRowUnHidden})
        Me.mbiFormatRow.Text = "表行(&R)"
        '
        'mbiFormatInsRow
        '
        Me.mbiFormatInsRow.Index = 0
        Me.mbiFormatInsRow.Text = "插入表行(&I)"
        '
        'mbiFormatDelRow
        '
        Me.mbiFormatDelRow.Index = 1
        Me.mbiFormatDelRow.Text = "删除表行(&D)"
        '
        'mbiFormatAppRow
        '
        Me.mbiFormatAppRow.Index = 2
        Me.mbiFormatAppRow.Text = "追加表行(&A)"
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 3
        Me.MenuItem36.Text = "-"
        '
        'mbiFormatRowHeight
        '
        Me.mbiFormatRowHeight.Index = 4
        Me.mbiFormatRowHeight.Text = "行高(&R)..."
        '
        'mbiFormatRowHidden
        '
        Me.mbiFormatRowHidden.Index = 5
        Me.mbiFormatRowHidden.Text = "隐藏(&H)"
        '
        'mbiFormatRowUnHidden
        '
        Me.mbiFormatRowUnHidden.Index = 6
        Me.mbiFormatRowUnHidden.Text = "取消隐藏(&U)"
        '
        'mbiFormatCol
        '
        Me.mbiFormatCol.Index = 3
        Me.mbiFormatCol.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFormatInsCol, Me.mbiFormatDelCol, Me.mbiFormatAppCol, Me.MenuItem42, Me.mbiFormatColWidth, Me.mbiFormatColHidden, Me.mbiFormatColUnHidden})
        Me.mbiFormatCol.Text = "表列(&C)"
        '
        'mbiFormatInsCol
        '
        Me.mbiFormatInsCol.Index = 0
        Me.mbiFormatInsCol.Text = "插入表列(&I)"
        '
        'mbiFormatDelCol
        '
        Me.mbiFormatDelCol.Index = 1
        Me.mbiFormatDelCol.Text = "删除表列(&D)"
        '
        'mbiFormatAppCol
        '
        Me.mbiFormatAppCol.Index = 2
        Me.mbiFormatAppCol.Text = "追加表列(&A)"
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 3
        Me.MenuItem42.Text = "-"
        '
        'mbiFormatColWidth
        '
        Me.mbiFormatColWidth.Index = 4
        Me.mbiFormatColWidth.Text = "列宽(&C)..."
        '
        'mbiFormatColHidden
        '
        Me.mbiFormatColHidden.Index = 5
        Me.mbiFormatColHidden.Text = "隐藏(&H)"
        '
        'mbiFormatColUnHidden
        '
        Me.mbiFormatColUnHidden.Index = 6
        Me.mbiFormatColUnHidden.Text = "取消隐藏(&U)"
        '
        'MenuItem46
        '
        Me.MenuItem46.Index = 4
        Me.MenuItem46.Text = "-"
        '
        'mbiFormatDrawLine
        '
        Me.mbiFormatDrawLine.Index = 5
        Me.mbiFormatDrawLine.Text = "画线/抹线"
        '
        'mbiFormatInsPic
        '
        Me.mbiFormatInsPic.Index = 6
        Me.mbiFormatInsPic.Text = "插入图片(&P)"
        '
        'mbiFormatDelPic
        '
        Me.mbiFormatDelPic.Index = 7
        Me.mbiFormatDelPic.Text = "删除图片(&D)"
        '
        'mbiFormatMerge
        '
        Me.mbiFormatMerge.Index = 8
        Me.mbiFormatMerge.Text = "设置组合(&J)"
        '
        'mbiFormatSeparator
        '
        Me.mbiFormatSeparator.Index = 9
        Me.mbiFormatSeparator.Text = "取消组合(&U)"
        '
        'MenuItem52
        '
        Me.MenuItem52.Index = 10
        Me.MenuItem52.Text = "-"
        '
        'mbiFormatBestHeight
        '
        Me.mbiFormatBestHeight.Index = 11
        Me.mbiFormatBestHeight.Text = "最合适行高(&H)"
        '
        'mbiFormatBestWidth
        '
        Me.mbiFormatBestWidth.Index = 12
        Me.mbiFormatBestWidth.Text = "最合适列宽(&W)"
        '
        'MenuItem55
        '
        Me.MenuItem55.Index = 13
        Me.MenuItem55.Text = "-"
        '
        'mbiFormatCellData
        '
        Me.mbiFormatCellData.Index = 14
        Me.mbiFormatCellData.Shortcut = System.Windows.Forms.Shortcut.CtrlQ
        Me.mbiFormatCellData.Text = "单元格数据..."
        '
        'mbiFormula
        '
        Me.mbiFormula.Index = 3
        Me.mbiFormula.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiFormulaInput})
        Me.mbiFormula.Text = "公式(&M)"
        '
        'mbiFormulaInput
        '
        Me.mbiFormulaInput.Index = 0
        Me.mbiFormulaInput.Text = "输入公式(&L)"
        '
        'mbiSheet
        '
        Me.mbiSheet.Index = 4
        Me.mbiSheet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiSheetRename, Me.mbiSheetProtected, Me.MenuItem62, Me.mbiSheetIns, Me.mbiSheetDel, Me.mbiSheetAppend, Me.MenuItem66, Me.mbiSheetDataSource, Me.mbiSheetFillData, Me.mbiSheetClearData})
        Me.mbiSheet.Text = "表页(&P)"
        '
        'mbiSheetRename
        '
        Me.mbiSheetRename.Index = 0
        Me.mbiSheetRename.Text = "设置页签(&P)..."
        '
        'mbiSheetProtected
        '
        Me.mbiSheetProtected.Index = 1
        Me.mbiSheetProtected.Text = "表页保护(&L)..."
        Me.mbiSheetProtected.Visible = False
        '
        'MenuItem62
        '
        Me.MenuItem62.Index = 2
        Me.MenuItem62.Text = "-"
        '
        'mbiSheetIns
        '
        Me.mbiSheetIns.Index = 3
        Me.mbiSheetIns.Text = "插入表页(&I)..."
        '
        'mbiSheetDel
        '
        Me.mbiSheetDel.Index = 4
        Me.mbiSheetDel.Text = "删除表页(&D)..."
        '
        'mbiSheetAppend
        '
        Me.mbiSheetAppend.Index = 5
        Me.mbiSheetAppend.Text = "追加表页(&A)..."
        '
        'MenuItem66
        '
        Me.MenuItem66.Index = 6
        Me.MenuItem66.Text = "-"
        '
        'mbiSheetDataSource
        '
        Me.mbiSheetDataSource.Index = 7
        Me.mbiSheetDataSource.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mbiSheetDataSource.Text = "表页数据源..."
        '
        'mbiSheetFillData
        '
        Me.mbiSheetFillData.Index = 8
        Me.mbiSheetFillData.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mbiSheetFillData.Text = "填充数据"
        '
        'mbiSheetClearData
        '
        Me.mbiSheetClearData.Index = 9
        Me.mbiSheetClearData.Text = "清除填充数据"
        Me.mbiSheetClearData.Visible = False
        '
        'mbiHelp
        '
        Me.mbiHelp.Index = 5
        Me.mbiHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mbiHelpHelp, Me.MenuItem72, Me.mbiHelpAbout})
        Me.mbiHelp.Text = ""
        '
        'mbiHelpHelp
        '
        Me.mbiHelpHelp.Index = 0
        Me.mbiHelpHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mbiHelpHelp.Text = "帮助(&H)..."
        '
        'MenuItem72
        '
        Me.MenuItem72.Index = 1
        Me.MenuItem72.Text = "-"
        '
        'mbiHelpAbout
        '
        Me.mbiHelpAbout.Index = 2
        Me.mbiHelpAbout.Text = "关于(&A)..."
        '
        'FileImg
        '
        Me.FileImg.ImageStream = CType(resources.GetObject("FileImg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FileImg.TransparentColor = System.Drawing.Color.Silver
        Me.FileImg.Images.SetKeyName(0, "")
        Me.FileImg.Images.SetKeyName(1, "")
        Me.FileImg.Images.SetKeyName(2, "")
        Me.FileImg.Images.SetKeyName(3, "")
        Me.FileImg.Images.SetKeyName(4, "")
        Me.FileImg.Images.SetKeyName(5, "")
        Me.FileImg.Images.SetKeyName(6, "")
        Me.FileImg.Images.SetKeyName(7, "")
        Me.FileImg.Images.SetKeyName(8, "")
        Me.FileImg.Images.SetKeyName(9, "")
        Me.FileImg.Images.SetKeyName(10, "")
        Me.FileImg.Images.SetKeyName(11, "")
        Me.FileImg.Images.SetKeyName(12, "")
        Me.FileImg.Images.SetKeyName(13, "")
        Me.FileImg.Images.SetKeyName(14, "")
        Me.FileImg.Images.SetKeyName(15, "")
        Me.FileImg.Images.SetKeyName(16, "")
        Me.FileImg.Images.SetKeyName(17, "")
        Me.FileImg.Images.SetKeyName(18, "")
        Me.FileImg.Images.SetKeyName(19, "")
        Me.FileImg.Images.SetKeyName(20, "")
        Me.FileImg.Images.SetKeyName(21, "")
        Me.FileImg.Images.SetKeyName(22, "")
        Me.FileImg.Images.SetKeyName(23, "")
        Me.FileImg.Images.SetKeyName(24, "")
        Me.FileImg.Images.SetKeyName(25, "")
        Me.FileImg.Images.SetKeyName(26, "")
        Me.FileImg.Images.SetKeyName(27, "")
        Me.FileImg.Images.SetKeyName(28, "")
        Me.FileImg.Images.SetKeyName(29, "")
        Me.FileImg.Images.SetKeyName(30, "")
        Me.FileImg.Images.SetKeyName(31, "")
        '
        'ContextMenuUnit
        '
        Me.ContextMenuUnit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.CmbiCut, Me.CmbiCopy, Me.CmbiPlaster, Me.CmbiSelectP, Me.MenuItem3, Me.CmbiFormula, Me.MenuItem2, Me.CmbiDelC, Me.CmbiDelF, Me.CmbiDelAll, Me.MenuItem4, Me.CmbiFormatMerge, Me.CmbiFormatSeparator, Me.MenuItem14, Me.CmbiFormatCellData, Me.CmbiUnitF, Me.CmbiSuperL})
        '
        'CmbiCut
        '
        Me.CmbiCut.Index = 0
        Me.CmbiCut.Text = "剪切(&T)"
        '
        'CmbiCopy
        '
        Me.CmbiCopy.Index = 1
        Me.CmbiCopy.Text = "复制(&C)"
        '
        'CmbiPlaster
        '
        Me.CmbiPlaster.Index = 2
        Me.CmbiPlaster.Text = "粘贴(&P)"
        '
        'CmbiSelectP
        '
        Me.CmbiSelectP.Index = 3
        Me.CmbiSelectP.Text = "选择性粘贴(&S)..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 4
        Me.MenuItem3.Text = "-"
        '
        'CmbiFormula
        '
        Me.CmbiFormula.Index = 5
        Me.CmbiFormula.Text = "输入公式(&I)"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 6
        Me.MenuItem2.Text = "-"
        '
        'CmbiDelC
        '
        Me.CmbiDelC.Index = 7
        Me.CmbiDelC.Text = "清除内容(&C)    Del"
        '
        'CmbiDelF
        '
        Me.CmbiDelF.Index = 8
        Me.CmbiDelF.Text = "清除公式(&L)"
        '
        'CmbiDelAll
        '
        Me.CmbiDelAll.Index = 9
        Me.CmbiDelAll.Text = "清除全部(&A)"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 10
        Me.MenuItem4.Text = "-"
        '
        'CmbiFormatMerge
        '
        Me.CmbiFormatMerge.Index = 11
        Me.CmbiFormatMerge.Text = "设置组合(&J)"
        '
        'CmbiFormatSeparator
        '
        Me.CmbiFormatSeparator.Index = 12
        Me.CmbiFormatSeparator.Text = "取消组合(&U)"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 13
        Me.MenuItem14.Text = "-"
        '
        'CmbiFormatCellData
        '
        Me.CmbiFormatCellData.Index = 14
        Me.CmbiFormatCellData.Text = "单元格数据..."
        '
        'CmbiUnitF
        '
        Me.CmbiUnitF.Index = 15
        Me.CmbiUnitF.Text = "单元格格式(&C)..."
        '
        'CmbiSuperL
        '
        Me.CmbiSuperL.Index = 16
        Me.CmbiSuperL.Text = "超级链接(&H)..."
        Me.CmbiSuperL.Visible = False
        '
        'ContextMenuRow
        '
        Me.ContextMenuRow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RmbiCut, Me.RmbiCopy, Me.RmbiPaste, Me.RmbiSelPaste, Me.MenuItem5, Me.RmbiInsertSheet, Me.RmbiDelSheet, Me.RmbiAppSheet, Me.MenuItem7, Me.RmbiColWidth, Me.RmbiBestWidth, Me.RmbiHide, Me.RmbiUndoHide})
        '
        'RmbiCut
        '
        Me.RmbiCut.Index = 0
        Me.RmbiCut.Text = "剪切(&T)"
        '
        'RmbiCopy
        '
        Me.RmbiCopy.Index = 1
        Me.RmbiCopy.Text = "复制(&C)"
        '
        'RmbiPaste
        '
        Me.RmbiPaste.Index = 2
        Me.RmbiPaste.Text = "粘贴(&P)"
        '
        'RmbiSelPaste
        '
        Me.RmbiSelPaste.Index = 3
        Me.RmbiSelPaste.Text = "选择性粘贴(&S)..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'RmbiInsertSheet
        '
        Me.RmbiInsertSheet.Index = 5
        Me.RmbiInsertSheet.Text = "插入表行(&I)"
        '
        'RmbiDelSheet
        '
        Me.RmbiDelSheet.Index = 6
        Me.RmbiDelSheet.Text = "删除表行(&D)"
        '
        'RmbiAppSheet
        '
        Me.RmbiAppSheet.Index = 7
        Me.RmbiAppSheet.Text = "追加表行(&A)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 8
        Me.MenuItem7.Text = "-"
        '
        'RmbiColWidth
        '
        Me.RmbiColWidth.Index = 9
        Me.RmbiColWidth.Text = "行高(&H)"
        '
        'RmbiBestWidth
        '
        Me.RmbiBestWidth.Index = 10
        Me.RmbiBestWidth.Text = "最适合行高(&B)"
        '
        'RmbiHide
        '
        Me.RmbiHide.Index = 11
        Me.RmbiHide.Text = "隐藏(&N)"
        '
        'RmbiUndoHide
        '
        Me.RmbiUndoHide.Index = 12
        Me.RmbiUndoHide.Text = "取消隐藏(&U)"
        '
        'ContextMenuCol
        '
        Me.ContextMenuCol.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.OmbiCut, Me.OmbiCopy, Me.OmbiPaste, Me.OmbiSelPaste, Me.MenuItem8, Me.OmbiInsetCol, Me.OmbiDelCol, Me.OmbiAppCol, Me.MenuItem9, Me.OmbiColWidth, Me.OmbiBestWidth, Me.OmbiHide, Me.OmbiUndoHide})
        '
        'OmbiCut
        '
        Me.OmbiCut.Index = 0
        Me.OmbiCut.Text = "剪切(&T)"
        '
        'OmbiCopy
        '
        Me.OmbiCopy.Index = 1
        Me.OmbiCopy.Text = "复制(&C)"
        '
        'OmbiPaste
        '
        Me.OmbiPaste.Index = 2
        Me.OmbiPaste.Text = "粘贴(&P)"
        '
        'OmbiSelPaste
        '
        Me.OmbiSelPaste.Index = 3
        Me.OmbiSelPaste.Text = "选择性粘贴(&S)..."
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Text = "-"
        '
        'OmbiInsetCol
        '
        Me.OmbiInsetCol.Index = 5
        Me.OmbiInsetCol.Text = "插入表列(&I)"
        '
        'OmbiDelCol
        '
        Me.OmbiDelCol.Index = 6
        Me.OmbiDelCol.Text = "删除表列(&D)"
        '
        'OmbiAppCol
        '
        Me.OmbiAppCol.Index = 7
        Me.OmbiAppCol.Text = "追加表列(&A)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 8
        Me.MenuItem9.Text = "-"
        '
        'OmbiColWidth
        '
        Me.OmbiColWidth.Index = 9
        Me.OmbiColWidth.Text = "列宽(&W)"
        '
        'OmbiBestWidth
        '
        Me.OmbiBestWidth.Index = 10
        Me.OmbiBestWidth.Text = "最适合列宽(&W)"
        '
        'OmbiHide
        '
        Me.OmbiHide.Index = 11
        Me.OmbiHide.Text = "隐藏(&N)"
        '
        'OmbiUndoHide
        '
        Me.OmbiUndoHide.Index = 12
        Me.OmbiUndoHide.Text = "取消隐藏(&U)"
        '
        'ContextMenuSheet
        '
        Me.ContextMenuSheet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SmbiInsertSheet, Me.SmbiDelSheet, Me.SmbiAppSheet, Me.MenuItem11, Me.SmbiRename, Me.SmbiTaxis, Me.MenuItem12, Me.SmbiSheetSize, Me.SmbiSaveAs, Me.SmbiDataSourse, Me.SmbiFillSheet})
        '
        'SmbiInsertSheet
        '
        Me.SmbiInsertSheet.Index = 0
        Me.SmbiInsertSheet.Text = "插入表页(&I)..."
        '
        'SmbiDelSheet
        '
        Me.SmbiDelSheet.Index = 1
        Me.SmbiDelSheet.Text = "删除表页(&D)..."
        '
        'SmbiAppSheet
        '
        Me.SmbiAppSheet.Index = 2
        Me.SmbiAppSheet.Text = "追加表页(&A)..."
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 3
        Me.MenuItem11.Text = "-"
        '
        'SmbiRename
        '
        Me.SmbiRename.Index = 4
        Me.SmbiRename.Text = "重命名(&R)..."
        '
        'SmbiTaxis
        '
        Me.SmbiTaxis.Index = 5
        Me.SmbiTaxis.Text = "表页排序(&S)..."
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 6
        Me.MenuItem12.Text = "-"
        '
        'SmbiSheetSize
        '
        Me.SmbiSheetSize.Index = 7
        Me.SmbiSheetSize.Text = "表尺寸(&F)..."
        '
        'SmbiSaveAs
        '
        Me.SmbiSaveAs.Index = 8
        Me.SmbiSaveAs.Text = "表页另存为(&O)..."
        '
        'SmbiDataSourse
        '
        Me.SmbiDataSourse.Index = 9
        Me.SmbiDataSourse.Text = "表页数据源..."
        '
        'SmbiFillSheet
        '
        Me.SmbiFillSheet.Index = 10
        Me.SmbiFillSheet.Text = "填充当前表页..."
        '
        'StandardBar
        '
        Me.StandardBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.StandardBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton12, Me.ToolBSave, Me.ToolBPrint, Me.ToolBpriView, Me.ToolBarButton6, Me.ToolBCut, Me.ToolBCopy, Me.ToolBpaste, Me.ToolBUndo, Me.ToolBGoon, Me.ToolBarButton1, Me.ToolBFind, Me.ToolBarButton2, Me.ToolBarButton3, Me.ToolBarButton4, Me.ToolBarButton5, Me.ToolBarButton7, Me.ToolBarButton8, Me.ToolBarButton9, Me.ToolBarButton10, Me.ToolBarButton11, Me.ToolBnet, Me.ToolBarButton13, Me.ToolBApeak, Me.ToolBLevel, Me.ToolBHideLine, Me.ToolBarButton31, Me.ToolBStart})
        Me.StandardBar.DropDownArrows = True
        Me.StandardBar.ImageList = Me.FileImg
        Me.StandardBar.Location = New System.Drawing.Point(0, 0)
        Me.StandardBar.Name = "StandardBar"
        Me.StandardBar.ShowToolTips = True
        Me.StandardBar.Size = New System.Drawing.Size(760, 28)
        Me.StandardBar.TabIndex = 1
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBSave
        '
        Me.ToolBSave.ImageIndex = 2
        Me.ToolBSave.Name = "ToolBSave"
        Me.ToolBSave.ToolTipText = "保存"
        '
        'ToolBPrint
        '
        Me.ToolBPrint.ImageIndex = 3
        Me.ToolBPrint.Name = "ToolBPrint"
        Me.ToolBPrint.ToolTipText = "打印"
        '
        'ToolBpriView
        '
        Me.ToolBpriView.ImageIndex = 4
        Me.ToolBpriView.Name = "ToolBpriView"
        Me.ToolBpriView.ToolTipText = "打印预览"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBCut
        '
        Me.ToolBCut.ImageIndex = 5
        Me.ToolBCut.Name = "ToolBCut"
        Me.ToolBCut.ToolTipText = "剪切"
        '
        'ToolBCopy
        '
        Me.ToolBCopy.ImageIndex = 6
        Me.ToolBCopy.Name = "ToolBCopy"
        Me.ToolBCopy.ToolTipText = "复制"
        '
        'ToolBpaste
        '
        Me.ToolBpaste.ImageIndex = 7
        Me.ToolBpaste.Name = "ToolBpaste"
        Me.ToolBpaste.ToolTipText = "粘贴"
        '
        'ToolBUndo
        '
        Me.ToolBUndo.Enabled = False
        Me.ToolBUndo.ImageIndex = 27
        Me.ToolBUndo.Name = "ToolBUndo"
        Me.ToolBUndo.ToolTipText = "撤消"
        '
        'ToolBGoon
        '
        Me.ToolBGoon.Enabled = False
        Me.ToolBGoon.ImageIndex = 28
        Me.ToolBGoon.Name = "ToolBGoon"
        Me.ToolBGoon.ToolTipText = "重新执行"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBFind
        '
        Me.ToolBFind.ImageIndex = 8
        Me.ToolBFind.Name = "ToolBFind"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Enabled = False
        Me.ToolBarButton2.Name = "ToolBarButton2"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Name = "ToolBarButton3"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Name = "ToolBarButton4"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Name = "ToolBarButton5"
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.Name = "ToolBarButton7"
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.Name = "ToolBarButton8"
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Enabled = False
        Me.ToolBarButton9.Name = "ToolBarButton9"
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.Name = "ToolBarButton10"
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.Name = "ToolBarButton11"
        '
        'ToolBnet
        '
        Me.ToolBnet.ImageIndex = 9
        Me.ToolBnet.Name = "ToolBnet"
        Me.ToolBnet.Pushed = True
        Me.ToolBnet.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'ToolBarButton13
        '
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBApeak
        '
        Me.ToolBApeak.ImageIndex = 22
        Me.ToolBApeak.Name = "ToolBApeak"
        Me.ToolBApeak.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBApeak.ToolTipText = "垂直分页线"
        '
        'ToolBLevel
        '
        Me.ToolBLevel.ImageIndex = 23
        Me.ToolBLevel.Name = "ToolBLevel"
        Me.ToolBLevel.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBLevel.ToolTipText = "水平分页线"
        '
        'ToolBHideLine
        '
        Me.ToolBHideLine.ImageIndex = 24
        Me.ToolBHideLine.Name = "ToolBHideLine"
        Me.ToolBHideLine.Pushed = True
        Me.ToolBHideLine.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBHideLine.ToolTipText = "显示/隐藏分页线"
        '
        'ToolBarButton31
        '
        Me.ToolBarButton31.Name = "ToolBarButton31"
        Me.ToolBarButton31.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBStart
        '
        Me.ToolBStart.ImageIndex = 31
        Me.ToolBStart.Name = "ToolBStart"
        Me.ToolBStart.ToolTipText = "启动预览"
        '
        'ComBoxFind
        '
        Me.ComBoxFind.Location = New System.Drawing.Point(248, 4)
        Me.ComBoxFind.Name = "ComBoxFind"
        Me.ComBoxFind.Size = New System.Drawing.Size(94, 20)
        Me.ComBoxFind.TabIndex = 2
        '
        'ComBoxZone
        '
        Me.ComBoxZone.Items.AddRange(New Object() {"200%", "150%", "120%", "100%", "90%", "80%", "70%", "60%", "50%", "20%", "10%", "5%", "3%"})
        Me.ComBoxZone.Location = New System.Drawing.Point(352, 4)
        Me.ComBoxZone.Name = "ComBoxZone"
        Me.ComBoxZone.Size = New System.Drawing.Size(54, 20)
        Me.ComBoxZone.TabIndex = 3
        Me.ComBoxZone.Text = "100%"
        '
        'ToolBarFormat
        '
        Me.ToolBarFormat.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBarFormat.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton14, Me.ToolBarButton15, Me.ToolBarButton16, Me.ToolBarButton17, Me.ToolBarButton18, Me.ToolBarButton19, Me.ToolBarButton20, Me.ToolBarButton21, Me.ToolBarButton22, Me.ToolBarButton23, Me.ToolBBig, Me.ToolBInclined, Me.ToolBLine, Me.ToolBBackColor, Me.ToolBFontColor, Me.ToolBarButton24, Me.ToolBShow, Me.ToolBLeft, Me.ToolBCenter, Me.ToolBRight, Me.ToolBUp, Me.ToolBMid, Me.ToolBDown, Me.ToolBarButton25, Me.ToolBarButton26, Me.ToolBarButton27, Me.ToolBarButton28, Me.ToolBarButton29, Me.ToolBDrawLine, Me.ToolBUndoDraw, Me.ToolBarButton30})
        Me.ToolBarFormat.DropDownArrows = True
        Me.ToolBarFormat.ImageList = Me.FileImg
        Me.ToolBarFormat.Location = New System.Drawing.Point(0, 28)
        Me.ToolBarFormat.Name = "ToolBarFormat"
        Me.ToolBarFormat.ShowToolTips = True
        Me.ToolBarFormat.Size = New System.Drawing.Size(760, 28)
        Me.ToolBarFormat.TabIndex = 4
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton15
        '
        Me.ToolBarButton15.Enabled = False
        Me.ToolBarButton15.Name = "ToolBarButton15"
        '
        'ToolBarButton16
        '
        Me.ToolBarButton16.Name = "ToolBarButton16"
        '
        'ToolBarButton17
        '
        Me.ToolBarButton17.Name = "ToolBarButton17"
        '
        'ToolBarButton18
        '
        Me.ToolBarButton18.Name = "ToolBarButton18"
        '
        'ToolBarButton19
        '
        Me.ToolBarButton19.Name = "ToolBarButton19"
        '
        'ToolBarButton20
        '
        Me.ToolBarButton20.Name = "ToolBarButton20"
        '
        'ToolBarButton21
        '
        Me.ToolBarButton21.Name = "ToolBarButton21"
        '
        'ToolBarButton22
        '
        Me.ToolBarButton22.Enabled = False
        Me.ToolBarButton22.Name = "ToolBarButton22"
        '
        'ToolBarButton23
        '
        Me.ToolBarButton23.Name = "ToolBarButton23"
        Me.ToolBarButton23.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBBig
        '
        Me.ToolBBig.ImageIndex = 10
        Me.ToolBBig.Name = "ToolBBig"
        Me.ToolBBig.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBBig.ToolTipText = "粗体"
        '
        'ToolBInclined
        '
        Me.ToolBInclined.ImageIndex = 11
        Me.ToolBInclined.Name = "ToolBInclined"
        Me.ToolBInclined.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBInclined.ToolTipText = "斜体"
        '
        'ToolBLine
        '
        Me.ToolBLine.ImageIndex = 12
        Me.ToolBLine.Name = "ToolBLine"
        Me.ToolBLine.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBLine.ToolTipText = "下划线"
        '
        'ToolBBackColor
        '
        Me.ToolBBackColor.ImageIndex = 13
        Me.ToolBBackColor.Name = "ToolBBackColor"
        Me.ToolBBackColor.ToolTipText = "背景色"
        '
        'ToolBFontColor
        '
        Me.ToolBFontColor.ImageIndex = 14
        Me.ToolBFontColor.Name = "ToolBFontColor"
        Me.ToolBFontColor.ToolTipText = "字体色"
        '
        'ToolBarButton24
        '
        Me.ToolBarButton24.Name = "ToolBarButton24"
        Me.ToolBarButton24.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBShow
        '
        Me.ToolBShow.ImageIndex = 15
        Me.ToolBShow.Name = "ToolBShow"
        Me.ToolBShow.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBShow.ToolTipText = "折行显示"
        '
        'ToolBLeft
        '
        Me.ToolBLeft.ImageIndex = 16
        Me.ToolBLeft.Name = "ToolBLeft"
        Me.ToolBLeft.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBLeft.ToolTipText = "居左"
        '
        'ToolBCenter
        '
        Me.ToolBCenter.ImageIndex = 17
        Me.ToolBCenter.Name = "ToolBCenter"
        Me.ToolBCenter.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBCenter.ToolTipText = "水平居中"
        '
        'ToolBRight
        '
        Me.ToolBRight.ImageIndex = 18
        Me.ToolBRight.Name = "ToolBRight"
        Me.ToolBRight.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBRight.ToolTipText = "居右"
        '
        'ToolBUp
        '
        Me.ToolBUp.ImageIndex = 19
        Me.ToolBUp.Name = "ToolBUp"
        Me.ToolBUp.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBUp.ToolTipText = "居上"
        '
        'ToolBMid
        '
        Me.ToolBMid.ImageIndex = 20
        Me.ToolBMid.Name = "ToolBMid"
        Me.ToolBMid.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBMid.ToolTipText = "垂直居中"
        '
        'ToolBDown
        '
        Me.ToolBDown.ImageIndex = 21
        Me.ToolBDown.Name = "ToolBDown"
        Me.ToolBDown.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ToolBDown.ToolTipText = "居下"
        '
        'ToolBarButton25
        '
        Me.ToolBarButton25.Name = "ToolBarButton25"
        Me.ToolBarButton25.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton26
        '
        Me.ToolBarButton26.Name = "ToolBarButton26"
        '
        'ToolBarButton27
        '
        Me.ToolBarButton27.Name = "ToolBarButton27"
        '
        'ToolBarButton28
        '
        Me.ToolBarButton28.Name = "ToolBarButton28"
        '
        'ToolBarButton29
        '
        Me.ToolBarButton29.Name = "ToolBarButton29"
        '
        'ToolBDrawLine
        '
        Me.ToolBDrawLine.DropDownMenu = Me.ContextMenuDraw
        Me.ToolBDrawLine.ImageIndex = 25
        Me.ToolBDrawLine.Name = "ToolBDrawLine"
        Me.ToolBDrawLine.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ToolBDrawLine.ToolTipText = "网格线"
        '
        'ContextMenuDraw
        '
        Me.ContextMenuDraw.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.DmbiNet, Me.DmbiOut, Me.DmbiLeft, Me.DmbiRight, Me.DmbiUP, Me.DmbiDown, Me.DmbiInclined, Me.DmbiInclinedd})
        '
        'DmbiNet
        '
        Me.DmbiNet.Index = 0
        Me.DmbiNet.Text = "画网格线"
        '
        'DmbiOut
        '
        Me.DmbiOut.Index = 1
        Me.DmbiOut.Text = "画框线"
        '
        'DmbiLeft
        '
        Me.DmbiLeft.Index = 2
        Me.DmbiLeft.Text = "画单元格左线"
        '
        'DmbiRight
        '
        Me.DmbiRight.Index = 3
        Me.DmbiRight.Text = "画单元格右线"
        '
        'DmbiUP
        '
        Me.DmbiUP.Index = 4
        Me.DmbiUP.Text = "画单元格上线"
        '
        'DmbiDown
        '
        Me.DmbiDown.Index = 5
        Me.DmbiDown.Text = "画单元格下线"
        '
        'DmbiInclined
        '
        Me.DmbiInclined.Index = 6
        Me.DmbiInclined.Text = "画正斜线"
        '
        'DmbiInclinedd
        '
        Me.DmbiInclinedd.Index = 7
        Me.DmbiInclinedd.Text = "画反斜线"
        '
        'ToolBUndoDraw
        '
        Me.ToolBUndoDraw.DropDownMenu = Me.ContextMenuErasure
        Me.ToolBUndoDraw.ImageIndex = 26
        Me.ToolBUndoDraw.Name = "ToolBUndoDraw"
        Me.ToolBUndoDraw.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ToolBUndoDraw.ToolTipText = "抹网格线"
        '
        'ContextMenuErasure
        '
        Me.ContextMenuErasure.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EmbiNet, Me.EmbiOut, Me.EmbiLeft, Me.EmbiRight, Me.EmbiUP, Me.EmbiDown, Me.EmbiInclined, Me.EmbiInclinedd})
        '
        'EmbiNet
        '
        Me.EmbiNet.Index = 0
        Me.EmbiNet.Text = "抹网格线"
        '
        'EmbiOut
        '
        Me.EmbiOut.Index = 1
        Me.EmbiOut.Text = "抹框线"
        '
        'EmbiLeft
        '
        Me.EmbiLeft.Index = 2
        Me.EmbiLeft.Text = "抹单元格左线"
        '
        'EmbiRight
        '
        Me.EmbiRight.Index = 3
        Me.EmbiRight.Text = "抹单元格右线"
        '
        'EmbiUP
        '
        Me.EmbiUP.Index = 4
        Me.EmbiUP.Text = "抹单元格上线"
        '
        'EmbiDown
        '
        Me.EmbiDown.Index = 5
        Me.EmbiDown.Text = "抹单元格下线"
        '
        'EmbiInclined
        '
        Me.EmbiInclined.Index = 6
        Me.EmbiInclined.Text = "抹正斜线"
        '
        'EmbiInclinedd
        '
        Me.EmbiInclinedd.Index = 7
        Me.EmbiInclinedd.Text = "抹反斜线"
        '
        'ToolBarButton30
        '
        Me.ToolBarButton30.Name = "ToolBarButton30"
        Me.ToolBarButton30.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ComBoxFont
        '
        Me.ComBoxFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComBoxFont.Location = New System.Drawing.Point(7, 31)
        Me.ComBoxFont.Name = "ComBoxFont"
        Me.ComBoxFont.Size = New System.Drawing.Size(100, 20)
        Me.ComBoxFont.TabIndex = 5
        '
        'ComBoxSize
        '
        Me.ComBoxSize.Items.AddRange(New Object() {"5", "6", "7", "8", "9", "10", "11", "12", "14", "16", "18", "20", "22", "24", "26", "28", "30", "36", "42", "48", "72", "100", "150", "300", "500", "800", "1200", "2000"})
        Me.ComBoxSize.Location = New System.Drawing.Point(112, 31)
        Me.ComBoxSize.Name = "ComBoxSize"
        Me.ComBoxSize.Size = New System.Drawing.Size(53, 20)
        Me.ComBoxSize.TabIndex = 6
        '
        'ComboImage
        '
        Me.ComboImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboImage.imagelist = Nothing
        Me.ComboImage.Location = New System.Drawing.Point(504, 30)
        Me.ComboImage.Name = "ComboImage"
        Me.ComboImage.Size = New System.Drawing.Size(80, 22)
        Me.ComboImage.TabIndex = 7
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
        'TimerUndo
        '
        Me.TimerUndo.Interval = 200
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 441)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBarPalPlace, Me.SBarPal1, Me.SBarPal2, Me.SBarPal3})
        Me.StatusBar.ShowPanels = True
        Me.StatusBar.Size = New System.Drawing.Size(760, 20)
        Me.StatusBar.TabIndex = 8
        '
        'SBarPalPlace
        '
        Me.SBarPalPlace.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBarPalPlace.BorderStyle = System.Windows.Forms.StatusBarPanelBorderStyle.None
        Me.SBarPalPlace.Name = "SBarPalPlace"
        Me.SBarPalPlace.Width = 483
        '
        'SBarPal1
        '
        Me.SBarPal1.Name = "SBarPal1"
        Me.SBarPal1.Width = 70
        '
        'SBarPal2
        '
        Me.SBarPal2.Name = "SBarPal2"
        Me.SBarPal2.Width = 70
        '
        'SBarPal3
        '
        Me.SBarPal3.Name = "SBarPal3"
        Me.SBarPal3.Width = 120
        '
        'ContextMenuStats
        '
        Me.ContextMenuStats.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.TmbiPels, Me.TmbiMm})
        '
        'TmbiPels
        '
        Me.TmbiPels.Index = 0
        Me.TmbiPels.Text = "象素"
        '
        'TmbiMm
        '
        Me.TmbiMm.Index = 1
        Me.TmbiMm.Text = "毫米"
        '
        'comTJLB
        '
        Me.comTJLB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comTJLB.Location = New System.Drawing.Point(73, 59)
        Me.comTJLB.Name = "comTJLB"
        Me.comTJLB.Size = New System.Drawing.Size(120, 20)
        Me.comTJLB.TabIndex = 33
        '
        'lst统计表
        '
        Me.lst统计表.ItemHeight = 12
        Me.lst统计表.Location = New System.Drawing.Point(7, 168)
        Me.lst统计表.Name = "lst统计表"
        Me.lst统计表.Size = New System.Drawing.Size(193, 208)
        Me.lst统计表.TabIndex = 32
        '
        'btnDel
        '
        Me.btnDel.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnDel.Location = New System.Drawing.Point(132, 134)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(60, 23)
        Me.btnDel.TabIndex = 31
        Me.btnDel.Text = "删除(&D)"
        '
        'txtAdd
        '
        Me.txtAdd.Location = New System.Drawing.Point(73, 111)
        Me.txtAdd.Name = "txtAdd"
        Me.txtAdd.ReadOnly = True
        Me.txtAdd.Size = New System.Drawing.Size(120, 21)
        Me.txtAdd.TabIndex = 29
        '
        'btnAdd
        '
        Me.btnAdd.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnAdd.Location = New System.Drawing.Point(12, 134)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(60, 23)
        Me.btnAdd.TabIndex = 27
        Me.btnAdd.Text = "增加(&A)"
        '
        'btnModify
        '
        Me.btnModify.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnModify.Location = New System.Drawing.Point(72, 134)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(60, 23)
        Me.btnModify.TabIndex = 26
        Me.btnModify.Text = "修改(&M)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "统计表单"
        '
        'btnADD_LB
        '
        Me.btnADD_LB.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnADD_LB.Location = New System.Drawing.Point(72, 82)
        Me.btnADD_LB.Name = "btnADD_LB"
        Me.btnADD_LB.Size = New System.Drawing.Size(60, 23)
        Me.btnADD_LB.TabIndex = 28
        Me.btnADD_LB.Text = "增加(&A)"
        '
        'btn_DEL_LB
        '
        Me.btn_DEL_LB.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_DEL_LB.Location = New System.Drawing.Point(133, 82)
        Me.btn_DEL_LB.Name = "btn_DEL_LB"
        Me.btn_DEL_LB.Size = New System.Drawing.Size(60, 23)
        Me.btn_DEL_LB.TabIndex = 30
        Me.btn_DEL_LB.Text = "删除(&D)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "统计类别"
        '
        'MyCell
        '
        Me.MyCell.Enabled = True
        Me.MyCell.Location = New System.Drawing.Point(200, 59)
        Me.MyCell.Name = "MyCell"
        Me.MyCell.OcxState = CType(resources.GetObject("MyCell.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MyCell.Size = New System.Drawing.Size(248, 200)
        Me.MyCell.TabIndex = 0
        '
        'SolvaBexI
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(760, 461)
        Me.Controls.Add(Me.comTJLB)
        Me.Controls.Add(Me.lst统计表)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.txtAdd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnModify)
        Me.Controls.Add(Me.btnADD_LB)
        Me.Controls.Add(Me.btn_DEL_LB)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.ComboImage)
        Me.Controls.Add(Me.ComBoxSize)
        Me.Controls.Add(Me.ComBoxFont)
        Me.Controls.Add(Me.ToolBarFormat)
        Me.Controls.Add(Me.ComBoxZone)
        Me.Controls.Add(Me.ComBoxFind)
        Me.Controls.Add(Me.StandardBar)
        Me.Controls.Add(Me.MyCell)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu
        Me.Name = "SolvaBexI"
        Me.Text = "SolvaBexI"
        CType(Me.SBarPalPlace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBarPal1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBarPal2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBarPal3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MyCell, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
