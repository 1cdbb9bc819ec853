Namespace SouthCameraScan
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SouthCameraScanV_WPF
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SouthCameraScanV_WPF))
        Me.spcPic = New System.Windows.Forms.SplitContainer()
        Me.pnlNavigate = New ZALRETO.FCPictureNavigationWPFV()
        Me.lblNext = New System.Windows.Forms.Label()
        Me.lblPre = New System.Windows.Forms.Label()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.tpBrow = New System.Windows.Forms.TabPage()
        Me.spcBrow = New System.Windows.Forms.SplitContainer()
        Me.spcBrowTop = New System.Windows.Forms.SplitContainer()
        Me.MyViewer = New ElneFen.SouthImageView()
        Me.tlpScan = New System.Windows.Forms.ToolStrip()
        Me.tsbScan = New System.Windows.Forms.ToolStripButton()
        Me.tspScanOneKey = New System.Windows.Forms.ToolStripButton()
        Me.tspScanAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbAddScan = New System.Windows.Forms.ToolStripButton()
        Me.tsbReplaceScan = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbDel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSelScanner = New System.Windows.Forms.ToolStripButton()
        Me.tsbScannerSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbShowUI = New System.Windows.Forms.ToolStripButton()
        Me.btnDrag = New System.Windows.Forms.Button()
        Me.btnClearDirty = New System.Windows.Forms.Button()
        Me.trbZoom = New System.Windows.Forms.TrackBar()
        Me.btnCorrect = New System.Windows.Forms.Button()
        Me.btnPickUp = New System.Windows.Forms.Button()
        Me.btnFitView = New System.Windows.Forms.Button()
        Me.btnCancelCut = New System.Windows.Forms.Button()
        Me.btnOri = New System.Windows.Forms.Button()
        Me.btnCut = New System.Windows.Forms.Button()
        Me.btnRotate = New System.Windows.Forms.Button()
        Me.btnSavePic = New System.Windows.Forms.Button()
        Me.labPicName = New System.Windows.Forms.Label()
        Me.btnDelPic = New System.Windows.Forms.Button()
        Me.tpPhoto = New System.Windows.Forms.TabPage()
        Me.spcPhoto = New System.Windows.Forms.SplitContainer()
        Me.myCannon = New SouthCannon.SouthCannon()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnPhotoSet = New System.Windows.Forms.Button()
        Me.btnDelPhoto = New System.Windows.Forms.Button()
        Me.btnReplace = New System.Windows.Forms.Button()
        Me.btnAppend = New System.Windows.Forms.Button()
        Me.btnPhoto = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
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
        Me.spcPic.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spcPic.Location = New System.Drawing.Point(0, 0)
        Me.spcPic.Name = "spcPic"
        '
        'spcPic.Panel1
        '
        Me.spcPic.Panel1.Controls.Add(Me.tbcMain)
        '
        'spcPic.Panel2
        '
        Me.spcPic.Panel2.Controls.Add(Me.pnlNavigate)
        Me.spcPic.Panel2.Controls.Add(Me.lblNext)
        Me.spcPic.Panel2.Controls.Add(Me.lblPre)
        Me.spcPic.Size = New System.Drawing.Size(755, 549)
        Me.spcPic.SplitterDistance = 632
        Me.spcPic.SplitterWidth = 1
        Me.spcPic.TabIndex = 1
        '
        'pnlNavigate
        '
        Me.pnlNavigate.AllowDrag = False
        Me.pnlNavigate.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNavigate.CellHeight = 20
        Me.pnlNavigate.CellSep = 5
        Me.pnlNavigate.CellVSep = 5
        Me.pnlNavigate.CellWidth = 30
        Me.pnlNavigate.CtrlKey = False
        Me.pnlNavigate.FixHeight = False
        Me.pnlNavigate.FixPerPageCount = True
        Me.pnlNavigate.FixWidth = False
        Me.pnlNavigate.Location = New System.Drawing.Point(2, 42)
        Me.pnlNavigate.MultiSelect = True
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.PageShow = True
        Me.pnlNavigate.PerPageCount = 5
        Me.pnlNavigate.SelectedIndex = -1
        Me.pnlNavigate.SelectedIndexs = New Integer(-1) {}
        Me.pnlNavigate.SelectedItem = Nothing
        Me.pnlNavigate.SelectedItems = CType(resources.GetObject("pnlNavigate.SelectedItems"), System.Collections.ArrayList)
        Me.pnlNavigate.ShiftKey = False
        Me.pnlNavigate.Size = New System.Drawing.Size(117, 467)
        Me.pnlNavigate.TabIndex = 4
        '
        'lblNext
        '
        Me.lblNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblNext.Image = CType(resources.GetObject("lblNext.Image"), System.Drawing.Image)
        Me.lblNext.Location = New System.Drawing.Point(42, 512)
        Me.lblNext.Name = "lblNext"
        Me.lblNext.Size = New System.Drawing.Size(40, 33)
        Me.lblNext.TabIndex = 3
        Me.lblNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPre
        '
        Me.lblPre.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPre.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPre.Image = CType(resources.GetObject("lblPre.Image"), System.Drawing.Image)
        Me.lblPre.Location = New System.Drawing.Point(42, 5)
        Me.lblPre.Name = "lblPre"
        Me.lblPre.Size = New System.Drawing.Size(40, 34)
        Me.lblPre.TabIndex = 2
        Me.lblPre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tbcMain
        '
        Me.tbcMain.Controls.Add(Me.tpBrow)
        Me.tbcMain.Controls.Add(Me.tpPhoto)
        Me.tbcMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcMain.Location = New System.Drawing.Point(0, 0)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(632, 549)
        Me.tbcMain.TabIndex = 0
        '
        'tpBrow
        '
        Me.tpBrow.BackColor = System.Drawing.SystemColors.Control
        Me.tpBrow.Controls.Add(Me.spcBrow)
        Me.tpBrow.Location = New System.Drawing.Point(4, 22)
        Me.tpBrow.Name = "tpBrow"
        Me.tpBrow.Padding = New System.Windows.Forms.Padding(3)
        Me.tpBrow.Size = New System.Drawing.Size(624, 523)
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
        Me.spcBrow.Size = New System.Drawing.Size(618, 517)
        Me.spcBrow.SplitterDistance = 491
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
        Me.spcBrowTop.Size = New System.Drawing.Size(618, 491)
        Me.spcBrowTop.SplitterDistance = 447
        Me.spcBrowTop.TabIndex = 0
        '
        'MyViewer
        '
        Me.MyViewer.AddOnBehavior = PegasusImaging.WinForms.ImagXpress7.enumAddOnBehavior.IPA_ADDONVERTICAL
        Me.MyViewer.AlignH = PegasusImaging.WinForms.ImagXpress7.enumAlignH.AH_CENTER
        Me.MyViewer.AlignV = PegasusImaging.WinForms.ImagXpress7.enumAlignV.AV_BOTTOM
        Me.MyViewer.AllowDrag = True
        Me.MyViewer.AllowEdit = False
        Me.MyViewer.AspectX = 1
        Me.MyViewer.AspectY = 1
        Me.MyViewer.Async = False
        Me.MyViewer.AsyncCancelOnClose = False
        Me.MyViewer.AsyncMaxThreads = 4
        Me.MyViewer.AsyncPriority = PegasusImaging.WinForms.ImagXpress7.enumAsyncPriority.IP_PRIORITY_NORMAL
        Me.MyViewer.AutoClose = True
        Me.MyViewer.AutoInvalidate = True
        Me.MyViewer.AutoSize = PegasusImaging.WinForms.ImagXpress7.enumAutoSize.IP_AUTOSIZE_NONE
        Me.MyViewer.BackColor = System.Drawing.Color.Silver
        Me.MyViewer.BorderType = PegasusImaging.WinForms.ImagXpress7.enumBorderType.BDR_BAND_2
        Me.MyViewer.CancelLoad = False
        Me.MyViewer.CancelMode = PegasusImaging.WinForms.ImagXpress7.enumCancelMode.IP_CANCELMODE_ALL
        Me.MyViewer.CancelRemove = False
        Me.MyViewer.CompressInMemory = PegasusImaging.WinForms.ImagXpress7.enumCompressInMemory.IP_COMPMEM_NONE
        Me.MyViewer.CropX = 0
        Me.MyViewer.CropY = 0
        Me.MyViewer.CurFileName = Nothing
        Me.MyViewer.CurMouseMoveMode = ElneFen.SouthImageView.MouseMoveMode.Normal
        Me.MyViewer.CutAutoSave = False
        Me.MyViewer.DIBXPos = -1
        Me.MyViewer.DIBYPos = -1
        Me.MyViewer.DisplayError = False
        Me.MyViewer.DisplayMode = PegasusImaging.WinForms.ImagXpress7.enumPicDisplayMode.DM_HIQUALITY
        Me.MyViewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyViewer.DrawFillColor = System.Drawing.Color.Black
        Me.MyViewer.DrawFillStyle = PegasusImaging.WinForms.ImagXpress7.enumFillStyle.IP_FILL_TRANSPARENT
        Me.MyViewer.DrawMode = PegasusImaging.WinForms.ImagXpress7.enumDrawMode.IP_DM_XORPEN
        Me.MyViewer.DrawStyle = PegasusImaging.WinForms.ImagXpress7.enumBorderStyle.IP_BS_INSIDEFRAME
        Me.MyViewer.DrawWidth = 1
        Me.MyViewer.Edition = PegasusImaging.WinForms.ImagXpress7.enumEdition.ID_PROEDITION
        Me.MyViewer.EvalMode = PegasusImaging.WinForms.ImagXpress7.enumEvaluationMode.IP_EVAL_EXPIREMSG
        Me.MyViewer.FileName = ""
        Me.MyViewer.FileOffsetUse = PegasusImaging.WinForms.ImagXpress7.enumFileOffsetUse.IP_FILE_OFFSET
        Me.MyViewer.FileTimeout = 10000
        Me.MyViewer.FilterExtend = "*.tif"
        Me.MyViewer.FTPMode = PegasusImaging.WinForms.ImagXpress7.enumFTPMode.IP_FTP_NORMAL
        Me.MyViewer.FTPPassword = ""
        Me.MyViewer.FTPUserName = ""
        Me.MyViewer.IResUnits = PegasusImaging.WinForms.ImagXpress7.enumIRes.IR_NCOLSPERINCH
        Me.MyViewer.IResX = 0
        Me.MyViewer.IResY = 0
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
        Me.MyViewer.LoadRotated = PegasusImaging.WinForms.ImagXpress7.enumLoadRotated.IP_LOAD_ROTATED_NONE
        Me.MyViewer.LoadThumbnail = PegasusImaging.WinForms.ImagXpress7.enumLoadThumbnail.IP_LTU_NONE
        Me.MyViewer.Location = New System.Drawing.Point(0, 25)
        Me.MyViewer.LZWPassword = ""
        Me.MyViewer.ManagePalette = True
        Me.MyViewer.MaxHeight = 0
        Me.MyViewer.MaxWidth = 0
        Me.MyViewer.MinHeight = 1
        Me.MyViewer.MinWidth = 1
        Me.MyViewer.MousePointer = PegasusImaging.WinForms.ImagXpress7.enumMousePointer.IP_MP_NORMAL
        Me.MyViewer.Multitask = False
        Me.MyViewer.Name = "MyViewer"
        Me.MyViewer.Notify = False
        Me.MyViewer.NotifyDelay = 0
        Me.MyViewer.OLEDropMode = PegasusImaging.WinForms.ImagXpress7.enumOLEDropMode.IP_ODM_NONE
        Me.MyViewer.OwnDIB = True
        Me.MyViewer.PageNbr = 0
        Me.MyViewer.Pages = 0
        Me.MyViewer.Palette = PegasusImaging.WinForms.ImagXpress7.enumPalette.IP_PAL_NOCHANGE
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
        Me.MyViewer.SaveFileType = PegasusImaging.WinForms.ImagXpress7.enumSaveFileType.RASTER_TIFF
        Me.MyViewer.SaveGIFInterlaced = False
        Me.MyViewer.SaveGIFType = PegasusImaging.WinForms.ImagXpress7.enumGIFType.GIF_87A
        Me.MyViewer.SaveJLSInterLeave = 0
        Me.MyViewer.SaveJLSMaxValue = 0
        Me.MyViewer.SaveJLSNear = 0
        Me.MyViewer.SaveJLSPoint = 0
        Me.MyViewer.SaveJP2Order = PegasusImaging.WinForms.ImagXpress7.enumProgressionOrder.JP2_LRCP
        Me.MyViewer.SaveJP2Type = PegasusImaging.WinForms.ImagXpress7.enumJP2Type.JP2_JP2
        Me.MyViewer.SaveJPEGChromFactor = CType(10, Short)
        Me.MyViewer.SaveJPEGCosited = False
        Me.MyViewer.SaveJPEGGrayscale = False
        Me.MyViewer.SaveJPEGLumFactor = CType(10, Short)
        Me.MyViewer.SaveJPEGProgressive = False
        Me.MyViewer.SaveJPEGSubSampling = PegasusImaging.WinForms.ImagXpress7.enumSaveJPEGSubSampling.JPEG_SSAMP_1x1
        Me.MyViewer.SaveLJPCompMethod = PegasusImaging.WinForms.ImagXpress7.enumSaveLJPCompMethod.LJP_METHOD_1
        Me.MyViewer.SaveLJPCompType = PegasusImaging.WinForms.ImagXpress7.enumSaveLJPCompType.LJP_TYPE_LOSSLESS
        Me.MyViewer.SaveLJPPrediction = CType(1, Short)
        Me.MyViewer.SaveMultiPage = False
        Me.MyViewer.SavePBMType = PegasusImaging.WinForms.ImagXpress7.enumPortableType.PBM_RAW
        Me.MyViewer.SavePDFCompression = PegasusImaging.WinForms.ImagXpress7.enumSavePDFCompression.PDF_COMP_AUTO
        Me.MyViewer.SavePDFSwapBlackandWhite = False
        Me.MyViewer.SavePGMType = PegasusImaging.WinForms.ImagXpress7.enumPortableType.PGM_RAW
        Me.MyViewer.SavePNGInterlaced = False
        Me.MyViewer.SavePPMType = PegasusImaging.WinForms.ImagXpress7.enumPortableType.PPM_RAW
        Me.MyViewer.SaveTIFFByteOrder = PegasusImaging.WinForms.ImagXpress7.enumSaveTIFFByteOrder.IP_BO_LITTLEENDIAN
        Me.MyViewer.SaveTIFFCompression = PegasusImaging.WinForms.ImagXpress7.enumSaveTIFFCompression.COMP_LZW
        Me.MyViewer.SaveTIFFRowsPerStrip = 0
        Me.MyViewer.SaveTileHeight = 0
        Me.MyViewer.SaveTileWidth = 0
        Me.MyViewer.SaveToBuffer = False
        Me.MyViewer.SaveTransparencyColor = System.Drawing.Color.Black
        Me.MyViewer.SaveTransparent = PegasusImaging.WinForms.ImagXpress7.enumTransparencyMatch.IP_TRANSPARENT_NOMATCH
        Me.MyViewer.SaveWSQBlack = CType(0, Short)
        Me.MyViewer.SaveWSQQuant = 1.0R
        Me.MyViewer.SaveWSQWhite = CType(255, Short)
        Me.MyViewer.ScaleResizeToGray = False
        Me.MyViewer.ScrollBarLargeChangeH = 10
        Me.MyViewer.ScrollBarLargeChangeV = 10
        Me.MyViewer.ScrollBars = PegasusImaging.WinForms.ImagXpress7.enumScrollBars.SB_WINDOWS
        Me.MyViewer.ScrollBarSmallChangeH = 1
        Me.MyViewer.ScrollBarSmallChangeV = 1
        Me.MyViewer.ShowHourglass = False
        Me.MyViewer.Size = New System.Drawing.Size(618, 422)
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
        Me.MyViewer.ViewGrayMode = PegasusImaging.WinForms.ImagXpress7.enumGrayMode.IP_GM_REGULAR
        Me.MyViewer.ViewProgressive = False
        Me.MyViewer.ViewSmoothing = True
        Me.MyViewer.ViewUpdate = True
        Me.MyViewer.WMFConvert = False
        '
        'tlpScan
        '
        Me.tlpScan.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlpScan.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbScan, Me.tspScanOneKey, Me.tspScanAll, Me.tsbAddScan, Me.tsbReplaceScan, Me.ToolStripSeparator1, Me.tsbDel, Me.ToolStripSeparator2, Me.tsbSelScanner, Me.tsbScannerSet, Me.ToolStripSeparator3, Me.tsbShowUI})
        Me.tlpScan.Location = New System.Drawing.Point(0, 0)
        Me.tlpScan.Name = "tlpScan"
        Me.tlpScan.Size = New System.Drawing.Size(618, 25)
        Me.tlpScan.TabIndex = 0
        Me.tlpScan.Text = "ToolStrip1"
        '
        'tsbScan
        '
        Me.tsbScan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbScan.Image = CType(resources.GetObject("tsbScan.Image"), System.Drawing.Image)
        Me.tsbScan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbScan.Name = "tsbScan"
        Me.tsbScan.Size = New System.Drawing.Size(57, 22)
        Me.tsbScan.Text = "扫描(&F2)"
        '
        'tspScanOneKey
        '
        Me.tspScanOneKey.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.tspScanOneKey.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tspScanOneKey.Image = CType(resources.GetObject("tspScanOneKey.Image"), System.Drawing.Image)
        Me.tspScanOneKey.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tspScanOneKey.Name = "tspScanOneKey"
        Me.tspScanOneKey.Size = New System.Drawing.Size(60, 22)
        Me.tspScanOneKey.Text = "一键扫描"
        Me.tspScanOneKey.Visible = False
        '
        'tspScanAll
        '
        Me.tspScanAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tspScanAll.Image = CType(resources.GetObject("tspScanAll.Image"), System.Drawing.Image)
        Me.tspScanAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tspScanAll.Name = "tspScanAll"
        Me.tspScanAll.Size = New System.Drawing.Size(60, 22)
        Me.tspScanAll.Text = "全部扫描"
        Me.tspScanAll.Visible = False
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbDel
        '
        Me.tsbDel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDel.Image = CType(resources.GetObject("tsbDel.Image"), System.Drawing.Image)
        Me.tsbDel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDel.Name = "tsbDel"
        Me.tsbDel.Size = New System.Drawing.Size(64, 22)
        Me.tsbDel.Text = "删除(&F11)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSelScanner
        '
        Me.tsbSelScanner.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSelScanner.Image = CType(resources.GetObject("tsbSelScanner.Image"), System.Drawing.Image)
        Me.tsbSelScanner.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelScanner.Name = "tsbSelScanner"
        Me.tsbSelScanner.Size = New System.Drawing.Size(72, 22)
        Me.tsbSelScanner.Text = "选择扫描仪"
        '
        'tsbScannerSet
        '
        Me.tsbScannerSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbScannerSet.Image = CType(resources.GetObject("tsbScannerSet.Image"), System.Drawing.Image)
        Me.tsbScannerSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbScannerSet.Name = "tsbScannerSet"
        Me.tsbScannerSet.Size = New System.Drawing.Size(72, 22)
        Me.tsbScannerSet.Text = "扫描仪配置"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbShowUI
        '
        Me.tsbShowUI.CheckOnClick = True
        Me.tsbShowUI.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbShowUI.Image = CType(resources.GetObject("tsbShowUI.Image"), System.Drawing.Image)
        Me.tsbShowUI.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbShowUI.Name = "tsbShowUI"
        Me.tsbShowUI.Size = New System.Drawing.Size(84, 21)
        Me.tsbShowUI.Text = "显示扫描向导"
        '
        'btnDrag
        '
        Me.btnDrag.Image = Global.My.Resources.Resources.拖拽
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
        Me.btnClearDirty.Image = Global.My.Resources.Resources.橡皮
        Me.btnClearDirty.Location = New System.Drawing.Point(132, 8)
        Me.btnClearDirty.Name = "btnClearDirty"
        Me.btnClearDirty.Size = New System.Drawing.Size(35, 25)
        Me.btnClearDirty.TabIndex = 7
        Me.btnClearDirty.Tag = "擦除"
        Me.ToolTip1.SetToolTip(Me.btnClearDirty, "擦除")
        Me.btnClearDirty.UseVisualStyleBackColor = True
        '
        'trbZoom
        '
        Me.trbZoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trbZoom.AutoSize = False
        Me.trbZoom.Location = New System.Drawing.Point(412, 10)
        Me.trbZoom.Name = "trbZoom"
        Me.trbZoom.Size = New System.Drawing.Size(104, 23)
        Me.trbZoom.TabIndex = 3
        Me.trbZoom.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'btnCorrect
        '
        Me.btnCorrect.Image = Global.My.Resources.Resources.纠偏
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
        Me.btnPickUp.Image = Global.My.Resources.Resources.拾取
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
        Me.btnFitView.Image = Global.My.Resources.Resources.全图
        Me.btnFitView.Location = New System.Drawing.Point(534, 8)
        Me.btnFitView.Name = "btnFitView"
        Me.btnFitView.Size = New System.Drawing.Size(35, 25)
        Me.btnFitView.TabIndex = 2
        Me.btnFitView.Tag = "最佳大小"
        Me.ToolTip1.SetToolTip(Me.btnFitView, "最佳大小")
        Me.btnFitView.UseVisualStyleBackColor = True
        '
        'btnCancelCut
        '
        Me.btnCancelCut.Image = Global.My.Resources.Resources.取消编辑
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
        Me.btnOri.Image = Global.My.Resources.Resources.实际大小
        Me.btnOri.Location = New System.Drawing.Point(575, 8)
        Me.btnOri.Name = "btnOri"
        Me.btnOri.Size = New System.Drawing.Size(35, 25)
        Me.btnOri.TabIndex = 2
        Me.btnOri.Tag = "实际大小"
        Me.ToolTip1.SetToolTip(Me.btnOri, "实际大小")
        Me.btnOri.UseVisualStyleBackColor = True
        '
        'btnCut
        '
        Me.btnCut.Image = Global.My.Resources.Resources.裁剪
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
        Me.btnRotate.Image = Global.My.Resources.Resources.旋转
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
        Me.btnSavePic.Image = Global.My.Resources.Resources.保存
        Me.btnSavePic.Location = New System.Drawing.Point(296, 8)
        Me.btnSavePic.Name = "btnSavePic"
        Me.btnSavePic.Size = New System.Drawing.Size(35, 25)
        Me.btnSavePic.TabIndex = 1
        Me.btnSavePic.Tag = "保存"
        Me.ToolTip1.SetToolTip(Me.btnSavePic, "保存")
        Me.btnSavePic.UseVisualStyleBackColor = True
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
        'btnDelPic
        '
        Me.btnDelPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelPic.Image = Global.My.Resources.Resources.删除
        Me.btnDelPic.Location = New System.Drawing.Point(575, 2)
        Me.btnDelPic.Name = "btnDelPic"
        Me.btnDelPic.Size = New System.Drawing.Size(35, 22)
        Me.btnDelPic.TabIndex = 0
        Me.btnDelPic.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.btnDelPic, "删除")
        Me.btnDelPic.UseVisualStyleBackColor = True
        '
        'tpPhoto
        '
        Me.tpPhoto.BackColor = System.Drawing.SystemColors.Control
        Me.tpPhoto.Controls.Add(Me.spcPhoto)
        Me.tpPhoto.Location = New System.Drawing.Point(4, 22)
        Me.tpPhoto.Name = "tpPhoto"
        Me.tpPhoto.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPhoto.Size = New System.Drawing.Size(623, 411)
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
        Me.spcPhoto.Panel2.Controls.Add(Me.btnDelPhoto)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnReplace)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnAppend)
        Me.spcPhoto.Panel2.Controls.Add(Me.btnPhoto)
        Me.spcPhoto.Size = New System.Drawing.Size(617, 405)
        Me.spcPhoto.SplitterDistance = 379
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
        Me.myCannon.Size = New System.Drawing.Size(617, 379)
        Me.myCannon.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(484, 10)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(41, 12)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "      "
        '
        'btnPhotoSet
        '
        Me.btnPhotoSet.Image = Global.My.Resources.Resources.相机设置
        Me.btnPhotoSet.Location = New System.Drawing.Point(175, 2)
        Me.btnPhotoSet.Name = "btnPhotoSet"
        Me.btnPhotoSet.Size = New System.Drawing.Size(35, 22)
        Me.btnPhotoSet.TabIndex = 0
        Me.btnPhotoSet.Tag = "相机设置"
        Me.ToolTip1.SetToolTip(Me.btnPhotoSet, "相机设置")
        Me.btnPhotoSet.UseVisualStyleBackColor = True
        '
        'btnDelPhoto
        '
        Me.btnDelPhoto.Image = Global.My.Resources.Resources.删除
        Me.btnDelPhoto.Location = New System.Drawing.Point(134, 2)
        Me.btnDelPhoto.Name = "btnDelPhoto"
        Me.btnDelPhoto.Size = New System.Drawing.Size(35, 22)
        Me.btnDelPhoto.TabIndex = 0
        Me.btnDelPhoto.Tag = "删除"
        Me.ToolTip1.SetToolTip(Me.btnDelPhoto, "删除")
        Me.btnDelPhoto.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.Image = Global.My.Resources.Resources.替换
        Me.btnReplace.Location = New System.Drawing.Point(93, 2)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(35, 22)
        Me.btnReplace.TabIndex = 0
        Me.btnReplace.Tag = "替换"
        Me.ToolTip1.SetToolTip(Me.btnReplace, "替换")
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'btnAppend
        '
        Me.btnAppend.Image = Global.My.Resources.Resources.追加
        Me.btnAppend.Location = New System.Drawing.Point(52, 2)
        Me.btnAppend.Name = "btnAppend"
        Me.btnAppend.Size = New System.Drawing.Size(35, 22)
        Me.btnAppend.TabIndex = 0
        Me.btnAppend.Tag = "追加"
        Me.ToolTip1.SetToolTip(Me.btnAppend, "追加")
        Me.btnAppend.UseVisualStyleBackColor = True
        '
        'btnPhoto
        '
        Me.btnPhoto.Image = Global.My.Resources.Resources.拍照
        Me.btnPhoto.Location = New System.Drawing.Point(11, 2)
        Me.btnPhoto.Name = "btnPhoto"
        Me.btnPhoto.Size = New System.Drawing.Size(35, 22)
        Me.btnPhoto.TabIndex = 0
        Me.btnPhoto.Tag = "拍照"
        Me.ToolTip1.SetToolTip(Me.btnPhoto, "拍照")
        Me.btnPhoto.UseVisualStyleBackColor = True
        '
        'SouthCameraScanH_WPF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spcPic)
        Me.Name = "SouthCameraScanH_WPF"
        Me.Size = New System.Drawing.Size(755, 549)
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
    Friend WithEvents pnlNavigate As ZALRETO.FCPictureNavigationWPFV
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
    Friend WithEvents tspScanOneKey As System.Windows.Forms.ToolStripButton

End Class
End Namespace
