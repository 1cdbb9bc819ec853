Namespace SouthCameraScan
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SouthCameraScan_LPS
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SouthCameraScan_LPS))
    Me.spcPic = New System.Windows.Forms.SplitContainer
    Me.pnlNavigate = New ZALRETO.FCPictureNavigation
    Me.tbcMain = New System.Windows.Forms.TabControl
    Me.tpBrow = New System.Windows.Forms.TabPage
    Me.spcBrow = New System.Windows.Forms.SplitContainer
    Me.spcBrowTop = New System.Windows.Forms.SplitContainer
    Me.MyViewer = New ElneFen.SouthImageView
    Me.tlpScan = New System.Windows.Forms.ToolStrip
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
    Me.trbZoom = New System.Windows.Forms.TrackBar
    Me.labPicName = New System.Windows.Forms.Label
    Me.tpPhoto = New System.Windows.Forms.TabPage
    Me.spcPhoto = New System.Windows.Forms.SplitContainer
    Me.myCannon = New SouthCannon.SouthCannon
    Me.lblStatus = New System.Windows.Forms.Label
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.lblNext = New System.Windows.Forms.Label
    Me.lblPre = New System.Windows.Forms.Label
    Me.tsbScan = New System.Windows.Forms.ToolStripButton
    Me.tsbScanOneList = New System.Windows.Forms.ToolStripButton
    Me.tspScanAll = New System.Windows.Forms.ToolStripButton
    Me.tsbAddScan = New System.Windows.Forms.ToolStripButton
    Me.tsbReplaceScan = New System.Windows.Forms.ToolStripButton
    Me.tsbInsertScan = New System.Windows.Forms.ToolStripButton
    Me.tsbDel = New System.Windows.Forms.ToolStripButton
    Me.tsbSelScanner = New System.Windows.Forms.ToolStripButton
    Me.tsbScannerSet = New System.Windows.Forms.ToolStripButton
    Me.tsbShowUI = New System.Windows.Forms.ToolStripButton
    Me.btnDrag = New System.Windows.Forms.Button
    Me.btnClearDirty = New System.Windows.Forms.Button
    Me.btnCorrect = New System.Windows.Forms.Button
    Me.btnPickUp = New System.Windows.Forms.Button
    Me.btnFitView = New System.Windows.Forms.Button
    Me.btnCancelCut = New System.Windows.Forms.Button
    Me.btnOri = New System.Windows.Forms.Button
    Me.btnCut = New System.Windows.Forms.Button
    Me.btnRotate = New System.Windows.Forms.Button
    Me.btnSavePic = New System.Windows.Forms.Button
    Me.btnDelPic = New System.Windows.Forms.Button
    Me.btnPhotoSet = New System.Windows.Forms.Button
    Me.btnInsert = New System.Windows.Forms.Button
    Me.btnDelPhoto = New System.Windows.Forms.Button
    Me.btnReplace = New System.Windows.Forms.Button
    Me.btnAppend = New System.Windows.Forms.Button
    Me.btnPhoto = New System.Windows.Forms.Button
    Me.spcPic.Panel1.SuspendLayout()
    Me.spcPic.Panel2.SuspendLayout()
    Me.spcPic.SuspendLayout()
    Me.tbcMain.SuspendLayout()
    Me.tpBrow.SuspendLayout()
    Me.spcBrow.Panel1.SuspendLayout()
    Me.spcBrow.Panel2.SuspendLayout()
    Me.spcBrow.SuspendLayout()
    Me.spcBrowTop.Panel1.SuspendLayout()
    Me.spcBrowTop.Panel2.SuspendLayout()
    Me.spcBrowTop.SuspendLayout()
    Me.tlpScan.SuspendLayout()
    CType(Me.trbZoom, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.tpPhoto.SuspendLayout()
    Me.spcPhoto.Panel1.SuspendLayout()
    Me.spcPhoto.Panel2.SuspendLayout()
    Me.spcPhoto.SuspendLayout()
    CType(Me.myCannon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'spcPic
    '
    Me.spcPic.Dock = System.Windows.Forms.DockStyle.Fill
    Me.spcPic.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
    Me.spcPic.IsSplitterFixed = True
    Me.spcPic.Location = New System.Drawing.Point(0, 0)
    Me.spcPic.Name = "spcPic"
    Me.spcPic.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'spcPic.Panel1
    '
    Me.spcPic.Panel1.Controls.Add(Me.pnlNavigate)
    Me.spcPic.Panel1.Controls.Add(Me.lblNext)
    Me.spcPic.Panel1.Controls.Add(Me.lblPre)
    '
    'spcPic.Panel2
    '
    Me.spcPic.Panel2.Controls.Add(Me.tbcMain)
    Me.spcPic.Size = New System.Drawing.Size(698, 601)
    Me.spcPic.SplitterDistance = 111
    Me.spcPic.SplitterWidth = 1
    Me.spcPic.TabIndex = 1
    '
    'pnlNavigate
    '
    Me.pnlNavigate.AllowDrag = False
    Me.pnlNavigate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pnlNavigate.CellHeight = 20
    Me.pnlNavigate.CellSep = 5
    Me.pnlNavigate.CellVSep = 5
    Me.pnlNavigate.CellWidth = 30
    Me.pnlNavigate.CtrlKey = False
    Me.pnlNavigate.FixHeight = False
    Me.pnlNavigate.FixPerPageCount = True
    Me.pnlNavigate.FixWidth = False
    Me.pnlNavigate.Location = New System.Drawing.Point(64, 7)
    Me.pnlNavigate.MultiSelect = True
    Me.pnlNavigate.Name = "pnlNavigate"
    Me.pnlNavigate.PageShow = True
    Me.pnlNavigate.PerPageCount = 5
    Me.pnlNavigate.SelectedIndex = -1
    Me.pnlNavigate.SelectedIndexs = New Integer(-1) {}
    Me.pnlNavigate.SelectedItem = Nothing
    Me.pnlNavigate.SelectedItems = CType(resources.GetObject("pnlNavigate.SelectedItems"), System.Collections.ArrayList)
    Me.pnlNavigate.ShiftKey = False
    Me.pnlNavigate.Size = New System.Drawing.Size(571, 97)
    Me.pnlNavigate.TabIndex = 4
    '
    'tbcMain
    '
    Me.tbcMain.Controls.Add(Me.tpBrow)
    Me.tbcMain.Controls.Add(Me.tpPhoto)
    Me.tbcMain.Dock = System.Windows.Forms.DockStyle.Fill
    Me.tbcMain.Location = New System.Drawing.Point(0, 0)
    Me.tbcMain.Name = "tbcMain"
    Me.tbcMain.SelectedIndex = 0
    Me.tbcMain.Size = New System.Drawing.Size(698, 489)
    Me.tbcMain.TabIndex = 0
    '
    'tpBrow
    '
    Me.tpBrow.BackColor = System.Drawing.SystemColors.Control
    Me.tpBrow.Controls.Add(Me.spcBrow)
    Me.tpBrow.Location = New System.Drawing.Point(4, 21)
    Me.tpBrow.Name = "tpBrow"
    Me.tpBrow.Padding = New System.Windows.Forms.Padding(3)
    Me.tpBrow.Size = New System.Drawing.Size(690, 464)
    Me.tpBrow.TabIndex = 0
    Me.tpBrow.Text = "浏览视图"
    '
    'spcBrow
    '
    Me.spcBrow.Dock = System.Windows.Forms.DockStyle.Fill
    Me.spcBrow.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
    Me.spcBrow.Location = New System.Drawing.Point(3, 3)
    Me.spcBrow.Name = "spcBrow"
    Me.spcBrow.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'spcBrow.Panel1
    '
    Me.spcBrow.Panel1.Controls.Add(Me.spcBrowTop)
    '
    'spcBrow.Panel2
    '
    Me.spcBrow.Panel2.Controls.Add(Me.labPicName)
    Me.spcBrow.Panel2.Controls.Add(Me.btnDelPic)
    Me.spcBrow.Size = New System.Drawing.Size(684, 458)
    Me.spcBrow.SplitterDistance = 432
    Me.spcBrow.SplitterWidth = 1
    Me.spcBrow.TabIndex = 0
    '
    'spcBrowTop
    '
    Me.spcBrowTop.Dock = System.Windows.Forms.DockStyle.Fill
    Me.spcBrowTop.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
    Me.spcBrowTop.IsSplitterFixed = True
    Me.spcBrowTop.Location = New System.Drawing.Point(0, 0)
    Me.spcBrowTop.Name = "spcBrowTop"
    Me.spcBrowTop.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'spcBrowTop.Panel1
    '
    Me.spcBrowTop.Panel1.Controls.Add(Me.MyViewer)
    Me.spcBrowTop.Panel1.Controls.Add(Me.tlpScan)
    '
    'spcBrowTop.Panel2
    '
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnDrag)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnClearDirty)
    Me.spcBrowTop.Panel2.Controls.Add(Me.trbZoom)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnCorrect)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnPickUp)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnFitView)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnCancelCut)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnOri)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnCut)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnRotate)
    Me.spcBrowTop.Panel2.Controls.Add(Me.btnSavePic)
    Me.spcBrowTop.Size = New System.Drawing.Size(684, 432)
    Me.spcBrowTop.SplitterDistance = 388
    Me.spcBrowTop.TabIndex = 0
    '
    'MyViewer
    '
    Me.MyViewer.AddOnBehavior = CType(1, PegasusImaging.WinForms.ImagXpress7.enumAddOnBehavior)
    Me.MyViewer.AlignH = CType(1, PegasusImaging.WinForms.ImagXpress7.enumAlignH)
    Me.MyViewer.AlignV = CType(1, PegasusImaging.WinForms.ImagXpress7.enumAlignV)
    Me.MyViewer.AllowDrag = True
    Me.MyViewer.AllowEdit = False
    Me.MyViewer.AspectX = 1
    Me.MyViewer.AspectY = 1
    Me.MyViewer.Async = False
    Me.MyViewer.AsyncCancelOnClose = False
    Me.MyViewer.AsyncMaxThreads = 4
    Me.MyViewer.AsyncPriority = CType(0, PegasusImaging.WinForms.ImagXpress7.enumAsyncPriority)
    Me.MyViewer.AutoClose = True
    Me.MyViewer.AutoInvalidate = True
    Me.MyViewer.AutoSize = CType(5, PegasusImaging.WinForms.ImagXpress7.enumAutoSize)
    Me.MyViewer.BackColor = System.Drawing.Color.Silver
    Me.MyViewer.BorderType = CType(3, PegasusImaging.WinForms.ImagXpress7.enumBorderType)
    Me.MyViewer.CancelLoad = False
    Me.MyViewer.CancelMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumCancelMode)
    Me.MyViewer.CancelRemove = False
    Me.MyViewer.CompressInMemory = CType(0, PegasusImaging.WinForms.ImagXpress7.enumCompressInMemory)
    Me.MyViewer.CropX = 0
    Me.MyViewer.CropY = 0
    Me.MyViewer.CurFileName = Nothing
    Me.MyViewer.CurMouseMoveMode = CType(0, ElneFen.SouthImageView.MouseMoveMode)
    Me.MyViewer.CutAutoSave = False
    Me.MyViewer.DIBXPos = -1
    Me.MyViewer.DIBYPos = -1
    Me.MyViewer.DisplayError = False
    Me.MyViewer.DisplayMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumPicDisplayMode)
    Me.MyViewer.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MyViewer.DrawFillColor = System.Drawing.Color.Black
    Me.MyViewer.DrawFillStyle = CType(1, PegasusImaging.WinForms.ImagXpress7.enumFillStyle)
    Me.MyViewer.DrawMode = CType(13, PegasusImaging.WinForms.ImagXpress7.enumDrawMode)
    Me.MyViewer.DrawStyle = CType(1, PegasusImaging.WinForms.ImagXpress7.enumBorderStyle)
    Me.MyViewer.DrawWidth = 1
    Me.MyViewer.Edition = CType(3, PegasusImaging.WinForms.ImagXpress7.enumEdition)
    Me.MyViewer.EvalMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumEvaluationMode)
    Me.MyViewer.FileName = ""
    Me.MyViewer.FileOffsetUse = CType(0, PegasusImaging.WinForms.ImagXpress7.enumFileOffsetUse)
    Me.MyViewer.FileTimeout = 10000
    Me.MyViewer.FilterExtend = "*.tif"
    Me.MyViewer.FTPMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumFTPMode)
    Me.MyViewer.FTPPassword = ""
    Me.MyViewer.FTPUserName = ""
    Me.MyViewer.IResUnits = CType(2, PegasusImaging.WinForms.ImagXpress7.enumIRes)
    Me.MyViewer.IResX = 0.0R
    Me.MyViewer.IResY = 0.0R
    Me.MyViewer.JPEGCosited = False
    Me.MyViewer.JPEGEnhDecomp = True
    Me.MyViewer.KeepCurLayer = True
    Me.MyViewer.LoadCropEnabled = False
    Me.MyViewer.LoadCropHeight = 0
    Me.MyViewer.LoadCropWidth = 0
    Me.MyViewer.LoadCropX = 0
    Me.MyViewer.LoadCropY = 0
    Me.MyViewer.LoadResizeEnabled = False
    Me.MyViewer.LoadResizeHeight = 0
    Me.MyViewer.LoadResizeMaintainAspectRatio = True
    Me.MyViewer.LoadResizeWidth = 0
    Me.MyViewer.LoadRotated = CType(0, PegasusImaging.WinForms.ImagXpress7.enumLoadRotated)
    Me.MyViewer.LoadThumbnail = CType(0, PegasusImaging.WinForms.ImagXpress7.enumLoadThumbnail)
    Me.MyViewer.Location = New System.Drawing.Point(0, 25)
    Me.MyViewer.LZWPassword = ""
    Me.MyViewer.ManagePalette = True
    Me.MyViewer.MaxHeight = 0
    Me.MyViewer.MaxWidth = 0
    Me.MyViewer.MinHeight = 1
    Me.MyViewer.MinWidth = 1
    Me.MyViewer.MousePointer = CType(0, PegasusImaging.WinForms.ImagXpress7.enumMousePointer)
    Me.MyViewer.Multitask = False
    Me.MyViewer.Name = "MyViewer"
    Me.MyViewer.Notify = False
    Me.MyViewer.NotifyDelay = 0
    Me.MyViewer.OLEDropMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumOLEDropMode)
    Me.MyViewer.OwnDIB = True
    Me.MyViewer.PageNbr = 0
    Me.MyViewer.Pages = 0
    Me.MyViewer.Palette = CType(0, PegasusImaging.WinForms.ImagXpress7.enumPalette)
    Me.MyViewer.PDFSwapBlackandWhite = False
    Me.MyViewer.Persistence = True
    Me.MyViewer.PFileName = ""
    Me.MyViewer.PICPassword = ""
    Me.MyViewer.Picture = Nothing
    Me.MyViewer.PictureEnabled = True
    Me.MyViewer.PrinterBanding = False
    Me.MyViewer.ProgressEnabled = False
    Me.MyViewer.ProgressPct = 10
    Me.MyViewer.ProxyServer = ""
    Me.MyViewer.RaiseExceptions = False
    Me.MyViewer.SaveAfterRotate = False
    Me.MyViewer.SaveCompressSize = 0
    Me.MyViewer.SaveEXIFThumbnailSize = CType(0, Short)
    Me.MyViewer.SaveFileName = ""
    Me.MyViewer.SaveFileType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumSaveFileType)
    Me.MyViewer.SaveGIFInterlaced = False
    Me.MyViewer.SaveGIFType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumGIFType)
    Me.MyViewer.SaveJLSInterLeave = 0
    Me.MyViewer.SaveJLSMaxValue = 0
    Me.MyViewer.SaveJLSNear = 0
    Me.MyViewer.SaveJLSPoint = 0
    Me.MyViewer.SaveJP2Order = CType(0, PegasusImaging.WinForms.ImagXpress7.enumProgressionOrder)
    Me.MyViewer.SaveJP2Type = CType(0, PegasusImaging.WinForms.ImagXpress7.enumJP2Type)
    Me.MyViewer.SaveJPEGChromFactor = CType(10, Short)
    Me.MyViewer.SaveJPEGCosited = False
    Me.MyViewer.SaveJPEGGrayscale = False
    Me.MyViewer.SaveJPEGLumFactor = CType(10, Short)
    Me.MyViewer.SaveJPEGProgressive = False
    Me.MyViewer.SaveJPEGSubSampling = CType(2, PegasusImaging.WinForms.ImagXpress7.enumSaveJPEGSubSampling)
    Me.MyViewer.SaveLJPCompMethod = CType(0, PegasusImaging.WinForms.ImagXpress7.enumSaveLJPCompMethod)
    Me.MyViewer.SaveLJPCompType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumSaveLJPCompType)
    Me.MyViewer.SaveLJPPrediction = CType(1, Short)
    Me.MyViewer.SaveMultiPage = False
    Me.MyViewer.SavePBMType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumPortableType)
    Me.MyViewer.SavePDFCompression = CType(8, PegasusImaging.WinForms.ImagXpress7.enumSavePDFCompression)
    Me.MyViewer.SavePDFSwapBlackandWhite = False
    Me.MyViewer.SavePGMType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumPortableType)
    Me.MyViewer.SavePNGInterlaced = False
    Me.MyViewer.SavePPMType = CType(0, PegasusImaging.WinForms.ImagXpress7.enumPortableType)
    Me.MyViewer.SaveTIFFByteOrder = CType(0, PegasusImaging.WinForms.ImagXpress7.enumSaveTIFFByteOrder)
    Me.MyViewer.SaveTIFFCompression = CType(0, PegasusImaging.WinForms.ImagXpress7.enumSaveTIFFCompression)
    Me.MyViewer.SaveTIFFRowsPerStrip = 0
    Me.MyViewer.SaveTileHeight = 0
    Me.MyViewer.SaveTileWidth = 0
    Me.MyViewer.SaveToBuffer = False
    Me.MyViewer.SaveTransparencyColor = System.Drawing.Color.Black
    Me.MyViewer.SaveTransparent = CType(0, PegasusImaging.WinForms.ImagXpress7.enumTransparencyMatch)
    Me.MyViewer.SaveWSQBlack = CType(0, Short)
    Me.MyViewer.SaveWSQQuant = 1.0R
    Me.MyViewer.SaveWSQWhite = CType(255, Short)
    Me.MyViewer.ScaleResizeToGray = False
    Me.MyViewer.ScrollBarLargeChangeH = 10
    Me.MyViewer.ScrollBarLargeChangeV = 10
    Me.MyViewer.ScrollBars = CType(0, PegasusImaging.WinForms.ImagXpress7.enumScrollBars)
    Me.MyViewer.ScrollBarSmallChangeH = 1
    Me.MyViewer.ScrollBarSmallChangeV = 1
    Me.MyViewer.ShowHourglass = False
    Me.MyViewer.Size = New System.Drawing.Size(684, 363)
    Me.MyViewer.SN = "YOUR-IMAGXPRESS-SERIAL"
    Me.MyViewer.SpecialTIFFHandling = False
    Me.MyViewer.TabIndex = 2
    Me.MyViewer.Text = "PicImagXpress1"
    Me.MyViewer.TIFFIFDOffset = 0
    Me.MyViewer.Timer = 0
    Me.MyViewer.TWAINManufacturer = ""
    Me.MyViewer.TWAINProductFamily = ""
    Me.MyViewer.TWAINProductName = ""
    Me.MyViewer.TWAINVersionInfo = ""
    Me.MyViewer.UndoEnabled = False
    Me.MyViewer.ViewAntialias = True
    Me.MyViewer.ViewBrightness = CType(0, Short)
    Me.MyViewer.ViewContrast = CType(0, Short)
    Me.MyViewer.ViewDithered = True
    Me.MyViewer.ViewGrayMode = CType(0, PegasusImaging.WinForms.ImagXpress7.enumGrayMode)
    Me.MyViewer.ViewProgressive = False
    Me.MyViewer.ViewSmoothing = True
    Me.MyViewer.ViewUpdate = True
    Me.MyViewer.WMFConvert = False
    '
    'tlpScan
    '
    Me.tlpScan.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.tlpScan.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbScan, Me.tsbScanOneList, Me.tspScanAll, Me.tsbAddScan, Me.tsbReplaceScan, Me.tsbInsertScan, Me.ToolStripSeparator1, Me.tsbDel, Me.ToolStripSeparator2, Me.tsbSelScanner, Me.tsbScannerSet, Me.ToolStripSeparator3, Me.tsbShowUI})
    Me.tlpScan.Location = New System.Drawing.Point(0, 0)
    Me.tlpScan.Name = "tlpScan"
    Me.tlpScan.Size = New System.Drawing.Size(684, 25)
    Me.tlpScan.TabIndex = 0
    Me.tlpScan.Text = "ToolStrip1"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
    '
    'trbZoom
    '
    Me.trbZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.trbZoom.AutoSize = False
    Me.trbZoom.Location = New System.Drawing.Point(478, 10)
    Me.trbZoom.Name = "trbZoom"
    Me.trbZoom.Size = New System.Drawing.Size(104, 23)
    Me.trbZoom.TabIndex = 3
    Me.trbZoom.TickStyle = System.Windows.Forms.TickStyle.None
    '
    'labPicName
    '
    Me.labPicName.AutoSize = True
    Me.labPicName.Location = New System.Drawing.Point(7, 7)
    Me.labPicName.Name = "labPicName"
    Me.labPicName.Size = New System.Drawing.Size(137, 12)
    Me.labPicName.TabIndex = 1
    Me.labPicName.Text = "房产买卖审批表--第一页"
    '
    'tpPhoto
    '
    Me.tpPhoto.BackColor = System.Drawing.SystemColors.Control
    Me.tpPhoto.Controls.Add(Me.spcPhoto)
    Me.tpPhoto.Location = New System.Drawing.Point(4, 21)
    Me.tpPhoto.Name = "tpPhoto"
    Me.tpPhoto.Padding = New System.Windows.Forms.Padding(3)
    Me.tpPhoto.Size = New System.Drawing.Size(690, 464)
    Me.tpPhoto.TabIndex = 1
    Me.tpPhoto.Text = "拍照视图"
    '
    'spcPhoto
    '
    Me.spcPhoto.Dock = System.Windows.Forms.DockStyle.Fill
    Me.spcPhoto.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
    Me.spcPhoto.IsSplitterFixed = True
    Me.spcPhoto.Location = New System.Drawing.Point(3, 3)
    Me.spcPhoto.Name = "spcPhoto"
    Me.spcPhoto.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'spcPhoto.Panel1
    '
    Me.spcPhoto.Panel1.Controls.Add(Me.myCannon)
    '
    'spcPhoto.Panel2
    '
    Me.spcPhoto.Panel2.Controls.Add(Me.lblStatus)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnPhotoSet)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnInsert)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnDelPhoto)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnReplace)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnAppend)
    Me.spcPhoto.Panel2.Controls.Add(Me.btnPhoto)
    Me.spcPhoto.Size = New System.Drawing.Size(684, 458)
    Me.spcPhoto.SplitterDistance = 422
    Me.spcPhoto.SplitterWidth = 1
    Me.spcPhoto.TabIndex = 0
    '
    'myCannon
    '
    Me.myCannon.Dock = System.Windows.Forms.DockStyle.Fill
    Me.myCannon.Enabled = True
    Me.myCannon.Location = New System.Drawing.Point(0, 0)
    Me.myCannon.Name = "myCannon"
    Me.myCannon.OcxState = CType(resources.GetObject("myCannon.OcxState"), System.Windows.Forms.AxHost.State)
    Me.myCannon.Size = New System.Drawing.Size(684, 422)
    Me.myCannon.TabIndex = 0
    '
    'lblStatus
    '
    Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblStatus.AutoSize = True
    Me.lblStatus.Location = New System.Drawing.Point(551, 10)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(41, 12)
    Me.lblStatus.TabIndex = 1
    Me.lblStatus.Text = "      "
    '
    'lblNext
    '
    Me.lblNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblNext.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblNext.Image = CType(resources.GetObject("lblNext.Image"), System.Drawing.Image)
    Me.lblNext.Location = New System.Drawing.Point(643, 32)
    Me.lblNext.Name = "lblNext"
    Me.lblNext.Size = New System.Drawing.Size(40, 42)
    Me.lblNext.TabIndex = 3
    Me.lblNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblPre
    '
    Me.lblPre.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblPre.Image = CType(resources.GetObject("lblPre.Image"), System.Drawing.Image)
    Me.lblPre.Location = New System.Drawing.Point(16, 34)
    Me.lblPre.Name = "lblPre"
    Me.lblPre.Size = New System.Drawing.Size(40, 42)
    Me.lblPre.TabIndex = 2
    Me.lblPre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'tsbScan
    '
    Me.tsbScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbScan.Image = CType(resources.GetObject("tsbScan.Image"), System.Drawing.Image)
    Me.tsbScan.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbScan.Name = "tsbScan"
    Me.tsbScan.Size = New System.Drawing.Size(81, 22)
    Me.tsbScan.Text = "单张扫描(&F2)"
    '
    'tsbScanOneList
    '
    Me.tsbScanOneList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbScanOneList.Image = CType(resources.GetObject("tsbScanOneList.Image"), System.Drawing.Image)
    Me.tsbScanOneList.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbScanOneList.Name = "tsbScanOneList"
    Me.tsbScanOneList.Size = New System.Drawing.Size(81, 22)
    Me.tsbScanOneList.Text = "单份扫描(&F5)"
    '
    'tspScanAll
    '
    Me.tspScanAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tspScanAll.Image = CType(resources.GetObject("tspScanAll.Image"), System.Drawing.Image)
    Me.tspScanAll.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tspScanAll.Name = "tspScanAll"
    Me.tspScanAll.Size = New System.Drawing.Size(81, 22)
    Me.tspScanAll.Text = "全部扫描(&F6)"
    '
    'tsbAddScan
    '
    Me.tsbAddScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbAddScan.Image = CType(resources.GetObject("tsbAddScan.Image"), System.Drawing.Image)
    Me.tsbAddScan.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbAddScan.Name = "tsbAddScan"
    Me.tsbAddScan.Size = New System.Drawing.Size(81, 22)
    Me.tsbAddScan.Text = "追加扫描(&F3)"
    '
    'tsbReplaceScan
    '
    Me.tsbReplaceScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbReplaceScan.Image = CType(resources.GetObject("tsbReplaceScan.Image"), System.Drawing.Image)
    Me.tsbReplaceScan.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbReplaceScan.Name = "tsbReplaceScan"
    Me.tsbReplaceScan.Size = New System.Drawing.Size(81, 22)
    Me.tsbReplaceScan.Text = "替换扫描(&F4)"
    '
    'tsbInsertScan
    '
    Me.tsbInsertScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbInsertScan.Image = CType(resources.GetObject("tsbInsertScan.Image"), System.Drawing.Image)
    Me.tsbInsertScan.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbInsertScan.Name = "tsbInsertScan"
    Me.tsbInsertScan.Size = New System.Drawing.Size(33, 22)
    Me.tsbInsertScan.Text = "插入"
    '
    'tsbDel
    '
    Me.tsbDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbDel.Image = CType(resources.GetObject("tsbDel.Image"), System.Drawing.Image)
    Me.tsbDel.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbDel.Name = "tsbDel"
    Me.tsbDel.Size = New System.Drawing.Size(63, 22)
    Me.tsbDel.Text = "删除(&F11)"
    '
    'tsbSelScanner
    '
    Me.tsbSelScanner.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbSelScanner.Image = CType(resources.GetObject("tsbSelScanner.Image"), System.Drawing.Image)
    Me.tsbSelScanner.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbSelScanner.Name = "tsbSelScanner"
    Me.tsbSelScanner.Size = New System.Drawing.Size(69, 22)
    Me.tsbSelScanner.Text = "选择扫描仪"
    '
    'tsbScannerSet
    '
    Me.tsbScannerSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbScannerSet.Image = CType(resources.GetObject("tsbScannerSet.Image"), System.Drawing.Image)
    Me.tsbScannerSet.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbScannerSet.Name = "tsbScannerSet"
    Me.tsbScannerSet.Size = New System.Drawing.Size(69, 22)
    Me.tsbScannerSet.Text = "扫描仪配置"
    '
    'tsbShowUI
    '
    Me.tsbShowUI.CheckOnClick = True
    Me.tsbShowUI.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
    Me.tsbShowUI.Image = CType(resources.GetObject("tsbShowUI.Image"), System.Drawing.Image)
    Me.tsbShowUI.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbShowUI.Name = "tsbShowUI"
    Me.tsbShowUI.Size = New System.Drawing.Size(81, 16)
    Me.tsbShowUI.Text = "显示扫描向导"
    '
    'btnDrag
    '
    Me.btnDrag.Image = My.Resources.拖拽
    Me.btnDrag.Location = New System.Drawing.Point(214, 8)
    Me.btnDrag.Name = "btnDrag"
    Me.btnDrag.Size = New System.Drawing.Size(35, 25)
    Me.btnDrag.TabIndex = 8
    Me.btnDrag.Tag = "拖拽"
    Me.ToolTip1.SetToolTip(Me.btnDrag, "拖拽")
    Me.btnDrag.UseVisualStyleBackColor = True
    '
    'btnClearDirty
    '
    Me.btnClearDirty.Image = My.Resources.橡皮
    Me.btnClearDirty.Location = New System.Drawing.Point(132, 8)
    Me.btnClearDirty.Name = "btnClearDirty"
    Me.btnClearDirty.Size = New System.Drawing.Size(35, 25)
    Me.btnClearDirty.TabIndex = 7
    Me.btnClearDirty.Tag = "擦除"
    Me.ToolTip1.SetToolTip(Me.btnClearDirty, "擦除")
    Me.btnClearDirty.UseVisualStyleBackColor = True
    '
    'btnCorrect
    '
    Me.btnCorrect.Image = My.Resources.纠偏
    Me.btnCorrect.Location = New System.Drawing.Point(255, 8)
    Me.btnCorrect.Name = "btnCorrect"
    Me.btnCorrect.Size = New System.Drawing.Size(35, 25)
    Me.btnCorrect.TabIndex = 6
    Me.btnCorrect.Tag = "拾色"
    Me.ToolTip1.SetToolTip(Me.btnCorrect, "纠偏")
    Me.btnCorrect.UseVisualStyleBackColor = True
    '
    'btnPickUp
    '
    Me.btnPickUp.Image = My.Resources.拾取
    Me.btnPickUp.Location = New System.Drawing.Point(91, 8)
    Me.btnPickUp.Name = "btnPickUp"
    Me.btnPickUp.Size = New System.Drawing.Size(35, 25)
    Me.btnPickUp.TabIndex = 6
    Me.btnPickUp.Tag = "拾色"
    Me.ToolTip1.SetToolTip(Me.btnPickUp, "拾色")
    Me.btnPickUp.UseVisualStyleBackColor = True
    '
    'btnFitView
    '
    Me.btnFitView.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnFitView.Image = My.Resources.全图
    Me.btnFitView.Location = New System.Drawing.Point(600, 8)
    Me.btnFitView.Name = "btnFitView"
    Me.btnFitView.Size = New System.Drawing.Size(35, 25)
    Me.btnFitView.TabIndex = 2
    Me.btnFitView.Tag = "最佳大小"
    Me.ToolTip1.SetToolTip(Me.btnFitView, "最佳大小")
    Me.btnFitView.UseVisualStyleBackColor = True
    '
    'btnCancelCut
    '
    Me.btnCancelCut.Image = My.Resources.取消编辑
    Me.btnCancelCut.Location = New System.Drawing.Point(9, 8)
    Me.btnCancelCut.Name = "btnCancelCut"
    Me.btnCancelCut.Size = New System.Drawing.Size(35, 25)
    Me.btnCancelCut.TabIndex = 5
    Me.btnCancelCut.Tag = "取消"
    Me.ToolTip1.SetToolTip(Me.btnCancelCut, "取消")
    Me.btnCancelCut.UseVisualStyleBackColor = True
    '
    'btnOri
    '
    Me.btnOri.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOri.Image = My.Resources.实际大小
    Me.btnOri.Location = New System.Drawing.Point(641, 8)
    Me.btnOri.Name = "btnOri"
    Me.btnOri.Size = New System.Drawing.Size(35, 25)
    Me.btnOri.TabIndex = 2
    Me.btnOri.Tag = "实际大小"
    Me.ToolTip1.SetToolTip(Me.btnOri, "实际大小")
    Me.btnOri.UseVisualStyleBackColor = True
    '
    'btnCut
    '
    Me.btnCut.Image = My.Resources.裁剪
    Me.btnCut.Location = New System.Drawing.Point(50, 8)
    Me.btnCut.Name = "btnCut"
    Me.btnCut.Size = New System.Drawing.Size(35, 25)
    Me.btnCut.TabIndex = 1
    Me.btnCut.Tag = "裁剪"
    Me.ToolTip1.SetToolTip(Me.btnCut, "裁剪")
    Me.btnCut.UseVisualStyleBackColor = True
    '
    'btnRotate
    '
    Me.btnRotate.Image = My.Resources.旋转
    Me.btnRotate.Location = New System.Drawing.Point(173, 8)
    Me.btnRotate.Name = "btnRotate"
    Me.btnRotate.Size = New System.Drawing.Size(35, 25)
    Me.btnRotate.TabIndex = 1
    Me.btnRotate.Tag = "旋转"
    Me.ToolTip1.SetToolTip(Me.btnRotate, "旋转")
    Me.btnRotate.UseVisualStyleBackColor = True
    '
    'btnSavePic
    '
    Me.btnSavePic.Image = My.Resources.保存
    Me.btnSavePic.Location = New System.Drawing.Point(296, 8)
    Me.btnSavePic.Name = "btnSavePic"
    Me.btnSavePic.Size = New System.Drawing.Size(35, 25)
    Me.btnSavePic.TabIndex = 1
    Me.btnSavePic.Tag = "保存"
    Me.ToolTip1.SetToolTip(Me.btnSavePic, "保存")
    Me.btnSavePic.UseVisualStyleBackColor = True
    '
    'btnDelPic
    '
    Me.btnDelPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnDelPic.Image = My.Resources.删除
    Me.btnDelPic.Location = New System.Drawing.Point(641, 2)
    Me.btnDelPic.Name = "btnDelPic"
    Me.btnDelPic.Size = New System.Drawing.Size(35, 22)
    Me.btnDelPic.TabIndex = 0
    Me.btnDelPic.Tag = "删除"
    Me.ToolTip1.SetToolTip(Me.btnDelPic, "删除")
    Me.btnDelPic.UseVisualStyleBackColor = True
    '
    'btnPhotoSet
    '
    Me.btnPhotoSet.Image = My.Resources.相机设置
    Me.btnPhotoSet.Location = New System.Drawing.Point(216, 7)
    Me.btnPhotoSet.Name = "btnPhotoSet"
    Me.btnPhotoSet.Size = New System.Drawing.Size(35, 25)
    Me.btnPhotoSet.TabIndex = 0
    Me.btnPhotoSet.Tag = "相机设置"
    Me.ToolTip1.SetToolTip(Me.btnPhotoSet, "相机设置")
    Me.btnPhotoSet.UseVisualStyleBackColor = True
    '
    'btnInsert
    '
    Me.btnInsert.Image = My.Resources.插入_16
    Me.btnInsert.Location = New System.Drawing.Point(134, 7)
    Me.btnInsert.Name = "btnInsert"
    Me.btnInsert.Size = New System.Drawing.Size(35, 25)
    Me.btnInsert.TabIndex = 0
    Me.btnInsert.Tag = "插入"
    Me.ToolTip1.SetToolTip(Me.btnInsert, "插入")
    Me.btnInsert.UseVisualStyleBackColor = True
    '
    'btnDelPhoto
    '
    Me.btnDelPhoto.Image = My.Resources.删除
    Me.btnDelPhoto.Location = New System.Drawing.Point(175, 7)
    Me.btnDelPhoto.Name = "btnDelPhoto"
    Me.btnDelPhoto.Size = New System.Drawing.Size(35, 25)
    Me.btnDelPhoto.TabIndex = 0
    Me.btnDelPhoto.Tag = "删除"
    Me.ToolTip1.SetToolTip(Me.btnDelPhoto, "删除")
    Me.btnDelPhoto.UseVisualStyleBackColor = True
    '
    'btnReplace
    '
    Me.btnReplace.Image = My.Resources.替换
    Me.btnReplace.Location = New System.Drawing.Point(93, 7)
    Me.btnReplace.Name = "btnReplace"
    Me.btnReplace.Size = New System.Drawing.Size(35, 25)
    Me.btnReplace.TabIndex = 0
    Me.btnReplace.Tag = "替换"
    Me.ToolTip1.SetToolTip(Me.btnReplace, "替换")
    Me.btnReplace.UseVisualStyleBackColor = True
    '
    'btnAppend
    '
    Me.btnAppend.Image = My.Resources.追加
    Me.btnAppend.Location = New System.Drawing.Point(52, 7)
    Me.btnAppend.Name = "btnAppend"
    Me.btnAppend.Size = New System.Drawing.Size(35, 25)
    Me.btnAppend.TabIndex = 0
    Me.btnAppend.Tag = "追加"
    Me.ToolTip1.SetToolTip(Me.btnAppend, "追加")
    Me.btnAppend.UseVisualStyleBackColor = True
    '
    'btnPhoto
    '
    Me.btnPhoto.Image = My.Resources.拍照
    Me.btnPhoto.Location = New System.Drawing.Point(11, 7)
    Me.btnPhoto.Name = "btnPhoto"
    Me.btnPhoto.Size = New System.Drawing.Size(35, 25)
    Me.btnPhoto.TabIndex = 0
    Me.btnPhoto.Tag = "拍照"
    Me.ToolTip1.SetToolTip(Me.btnPhoto, "拍照")
    Me.btnPhoto.UseVisualStyleBackColor = True
    '
    'SouthCameraScan_LPS
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.spcPic)
    Me.Name = "SouthCameraScan_LPS"
    Me.Size = New System.Drawing.Size(698, 601)
    Me.spcPic.Panel1.ResumeLayout(False)
    Me.spcPic.Panel2.ResumeLayout(False)
    Me.spcPic.ResumeLayout(False)
    Me.tbcMain.ResumeLayout(False)
    Me.tpBrow.ResumeLayout(False)
    Me.spcBrow.Panel1.ResumeLayout(False)
    Me.spcBrow.Panel2.ResumeLayout(False)
    Me.spcBrow.Panel2.PerformLayout()
    Me.spcBrow.ResumeLayout(False)
    Me.spcBrowTop.Panel1.ResumeLayout(False)
    Me.spcBrowTop.Panel1.PerformLayout()
    Me.spcBrowTop.Panel2.ResumeLayout(False)
    Me.spcBrowTop.ResumeLayout(False)
    Me.tlpScan.ResumeLayout(False)
    Me.tlpScan.PerformLayout()
    CType(Me.trbZoom, System.ComponentModel.ISupportInitialize).EndInit()
    Me.tpPhoto.ResumeLayout(False)
    Me.spcPhoto.Panel1.ResumeLayout(False)
    Me.spcPhoto.Panel2.ResumeLayout(False)
    Me.spcPhoto.Panel2.PerformLayout()
    Me.spcPhoto.ResumeLayout(False)
    CType(Me.myCannon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents spcPic As System.Windows.Forms.SplitContainer
  Friend WithEvents pnlNavigate As ZALRETO.FCPictureNavigation
  Friend WithEvents lblNext As System.Windows.Forms.Label
  Friend WithEvents lblPre As System.Windows.Forms.Label
  Friend WithEvents tbcMain As System.Windows.Forms.TabControl
  Friend WithEvents tpBrow As System.Windows.Forms.TabPage
  Friend WithEvents spcBrow As System.Windows.Forms.SplitContainer
  Friend WithEvents spcBrowTop As System.Windows.Forms.SplitContainer
  Friend WithEvents btnDrag As System.Windows.Forms.Button
  Friend WithEvents btnClearDirty As System.Windows.Forms.Button
  Friend WithEvents trbZoom As System.Windows.Forms.TrackBar
  Friend WithEvents btnPickUp As System.Windows.Forms.Button
  Friend WithEvents btnFitView As System.Windows.Forms.Button
  Friend WithEvents btnCancelCut As System.Windows.Forms.Button
  Friend WithEvents btnOri As System.Windows.Forms.Button
  Friend WithEvents btnCut As System.Windows.Forms.Button
  Friend WithEvents btnRotate As System.Windows.Forms.Button
  Friend WithEvents btnSavePic As System.Windows.Forms.Button
  Friend WithEvents labPicName As System.Windows.Forms.Label
  Friend WithEvents btnDelPic As System.Windows.Forms.Button
  Friend WithEvents tpPhoto As System.Windows.Forms.TabPage
  Friend WithEvents spcPhoto As System.Windows.Forms.SplitContainer
  Friend WithEvents myCannon As SouthCannon.SouthCannon
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents btnPhotoSet As System.Windows.Forms.Button
  Friend WithEvents btnDelPhoto As System.Windows.Forms.Button
  Friend WithEvents btnReplace As System.Windows.Forms.Button
  Friend WithEvents btnAppend As System.Windows.Forms.Button
  Friend WithEvents btnPhoto As System.Windows.Forms.Button
  Friend WithEvents MyViewer As ElneFen.SouthImageView
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Friend WithEvents btnCorrect As System.Windows.Forms.Button
  Friend WithEvents tlpScan As System.Windows.Forms.ToolStrip
  Friend WithEvents tsbScan As System.Windows.Forms.ToolStripButton
  Friend WithEvents tsbAddScan As System.Windows.Forms.ToolStripButton
  Friend WithEvents tsbReplaceScan As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents tsbDel As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents tsbSelScanner As System.Windows.Forms.ToolStripButton
  Friend WithEvents tsbScannerSet As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents tsbShowUI As System.Windows.Forms.ToolStripButton
  Friend WithEvents tspScanAll As System.Windows.Forms.ToolStripButton
  Friend WithEvents tsbScanOneList As System.Windows.Forms.ToolStripButton
  Friend WithEvents tsbInsertScan As System.Windows.Forms.ToolStripButton
  Friend WithEvents btnInsert As System.Windows.Forms.Button

End Class
End Namespace
