' Shows and edits a multi-page TIFF in an ImagXpress control by working on a copy. OpenFile copies
' the chosen file to a temp TIFF and loads that copy. Scanning, inserting, deleting, rotating and
' cropping each rewrite the temp file page by page and then reload it. SaveCurFile copies the temp
' file back to the current or a chosen file. Printing reads its settings from Print.ini through
' SetPrinter and draws every page with SetCurPicture, and the mouse handlers act on the
' CurMouseMoveMode chosen by CutPIC, PickUpColor, CleanPIC or DragPic.
Imports PegasusImaging.WinForms.ImagXpress7
Imports PegasusImaging.WinForms.TwainPro4
Imports PegasusImaging.WinForms.PrintPro3
Imports PegasusImaging.WinForms.NotateXpress7
Imports DalteTia
Imports UICommon

Partial Public Class SouthImageView2
    Inherits PegasusImaging.WinForms.ImagXpress7.PICImagXpress

#Region "私有成员变量定义......."

    ' Imaging pro组件
    Private WithEvents m_picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro
    ''' <summary>
    ''' Printer component used for printing and preview. The constructor creates one if none is
    ''' assigned, and SetPrinter applies the Print.ini settings to it before each job.
    ''' </summary>
    Private m_picPrinter As PegasusImaging.WinForms.PrintPro3.PICPrintPro
    ''' <summary>
    ''' Annotation component attached to this control's window in the constructor. OpenFile creates
    ''' one layer on it and reuses that layer id on later opens.
    ''' </summary>
    Private m_pNotateXPress As PegasusImaging.WinForms.NotateXpress7.PICNotateXpress

    '当前编辑层
    Private m_iCurLayer As Integer

    '当前文件名
    Private m_strCurFileName As String

    '临时文件名
    Private m_strTempFileName As String
    '插图文件名
    Private m_strInsFileName As String
    '裁切文件名
    Private m_strClipFileName As String

    Private m_strScanSetFile As String
    '记录阐明
    Private m_iRecHanlder As Integer
    '序列号
    Private m_strSN As String
#End Region

    ''' <summary>
    ''' Shared, so it can be called without an instance. It unlocks the imaging, TWAIN and print
    ''' components used by this class.
    ''' </summary>
    Public Shared Sub Login()
        UnlockPICImagXpress.PS_Unlock(0, 0, 0, 0)
        UnlockPICTwainPro.PS_Unlock(0, 0, 0, 0)
        UnlockPICPrintPro.PS_Unlock(0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' The field is declared WithEvents, so assigning a new component here also moves event
    ''' handling to it.
    ''' </summary>
    Public WriteOnly Property PicScanner() As PegasusImaging.WinForms.TwainPro4.PICTwainPro
        Set(ByVal Value As PegasusImaging.WinForms.TwainPro4.PICTwainPro)
            m_picScanner = Value
        End Set
    End Property
    Public WriteOnly Property PicPrinter() As PegasusImaging.WinForms.PrintPro3.PICPrintPro
        Set(ByVal Value As PegasusImaging.WinForms.PrintPro3.PICPrintPro)
            m_picPrinter = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting a non-empty name loads that file through OpenFile, and its Boolean result is
    ''' dropped, so a failed open shows only in LastError. Setting an empty name clears the name but
    ''' leaves the displayed image as it is.
    ''' </summary>
    Public Property CurFileName() As String
        Get
            Return m_strCurFileName
        End Get
        Set(ByVal Value As String)
            m_strCurFileName = Value

            If Value <> String.Empty Then
                OpenFile(Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Writes straight to the scanner component, so m_picScanner must already exist.
    ''' </summary>
    Public WriteOnly Property ScanHandle() As Int32
        Set(ByVal Value As Int32)
            m_picScanner.hParentWnd = Value
        End Set
    End Property
    ''' <summary>
    ''' Fixes the working-file paths, creates the scanner and printer components, turns on both
    ''' scroll bars and undo, hides the component's own menu and attaches the annotation component.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_iCurLayer = 0

        ' These paths are fixed under the startup folder, so every view in the same application
        ' reads and writes the same temp, insert, clip and settings files.
        m_strTempFileName = Application.StartupPath & "\ScanTmp\current.tif"
        m_strInsFileName = Application.StartupPath & "\InsImp\ins.tif"
        m_strClipFileName = Application.StartupPath & "\ClipTmp\clip.tif"
        m_strScanSetFile = Application.StartupPath & "\AppSet\Scan.ini"
        m_iRecHanlder = 0
        m_strSN = "m_picScanner"


        If m_picScanner Is Nothing Then
            Try
                m_picScanner = New PegasusImaging.WinForms.TwainPro4.PICTwainPro
            Catch eScanner As Exception
                ' If the scanner component can't be created, an error box is shown and the
                ' constructor returns here, so the printer setup, scroll bars, annotation
                ' component and MouseDown handler below are not set up.
                MessageShow.ShowMsg("初始化扫描仪出现异常！", MessageShow.MsgStyle.Msg_IconError)
                Exit Sub
            End Try
        End If
        If m_picPrinter Is Nothing Then
            m_picPrinter = New PegasusImaging.WinForms.PrintPro3.PICPrintPro
        End If
        With m_picPrinter
            ' Printer units are millimetres, so the margin values SetPrinter reads from Print.ini
            ' are taken as mm. UseDefaultPrinter is False because SetPrinter selects the printer
            ' by index.
            .ScaleMode = PegasusImaging.WinForms.PrintPro3.peScaleMode.ScaleInMillimeters
            .UseDefaultPrinter = False
        End With

        ScrollBars = PegasusImaging.WinForms.ImagXpress7.enumScrollBars.Both

        UndoEnabled = True

        ' Switches off the component's built-in menu for all of its tools.
        MenuSetEnabled(PegasusImaging.WinForms.ImagXpress7.enumMenu.ImagXpress, _
            PegasusImaging.WinForms.ImagXpress7.enumIXTool.All, False)

        m_pNotateXPress = New PicNotateXPress
        ' Annotations are drawn on this control's own window handle.
        m_pNotateXPress.SetClientWindow(Me.hWnd)
        ' MouseDown is wired with AddHandler here, while MouseMove and MouseUp use Handles
        ' clauses.
        AddHandler MyBase.MouseDowndotNet, AddressOf SouthImageView_MouseDowndotNet
    End Sub

    ''' <summary>
    ''' Selects the stored default TWAIN source. The index is in range when it is from 0 up to one
    ''' less than the source count; then it is selected unless already current. Otherwise source 0
    ''' is used, and with no sources at all LastError is set and False returned. For example, a
    ''' stored "2" with two sources falls back to source 0. OpenDSM must run first because the
    ''' source list and count come from the data source manager.
    ''' </summary>
    Private Function SetDefScanner(ByRef picScanner As PegasusImaging.WinForms.TwainPro4.PICTwainPro) As Boolean
        Dim strScanner As String = ScanProParam.GetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪)
        Dim iIndex As Int32 = DalteTia.CommonFun.Obj2Number(strScanner)
        picScanner.OpenDSM()
        ' When nothing is stored yet, the index and the source name at that index are written back
        ' so later calls and GetScannerName find them.
        If strScanner = "" Then
            ScanProParam.SetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪, iIndex)
            ScanProParam.SetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪名, picScanner.DataSourceList_Get(iIndex))
        End If
        Dim iCount As Int32 = picScanner.DataSourceCount
        If iIndex >= 0 And iIndex < iCount Then
            If iIndex <> picScanner.CurrentDataSource Then
                picScanner.SetDataSource(iIndex)
            End If
        Else
            If iCount > 0 Then
                picScanner.SetDataSource(0)
            Else
                m_strLastError = "没有发现扫描仪!"
                Return False
            End If
        End If
        Return True
    End Function

#Region "基本操作......."

#Region "打开关闭图片......."
    ''' <summary>
    ''' Methods write this only on failure, or set it to empty on a cancelled dialog, so a
    ''' successful call leaves an older message in place; read it only after a False result.
    ''' </summary>
    Private m_strLastError As String
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Private m_strFileTitle As String = "扫描图片文件"
    Private m_strFileFilter As String = "*.tif"
    ''' <summary>
    ''' Normalises the filter to "*.ext". "tif", "*.tif" and "*.TIF" give "*.tif", "*.TIF" keeping
    ''' its case. Every "*." is removed first, so "*.a;*.b" becomes "*.a;b".
    ''' </summary>
    Public Sub SetFileFilter(ByVal strFileFilter As String)
        m_strFileFilter = strFileFilter.Replace("*.", String.Empty)
        m_strFileFilter = "*." & m_strFileFilter
    End Sub
    ''' <summary>
    ''' With an empty name a file picker is shown, and cancelling it returns True with nothing
    ''' changed. The chosen file is copied to the temp TIFF and the view loads the copy, so the
    ''' original is untouched until SaveCurFile copies back.
    ''' </summary>
    Public Function OpenFile(ByVal strFileName As String) As Boolean
        If strFileName = String.Empty Then
            strFileName = UICommon.LocalSel.SelectFile(m_strFileTitle, m_strFileFilter, strFileName)
            If strFileName = String.Empty Then Return True
        End If
        ' The name is recorded before the existence check, so a missing file still becomes
        ' CurFileName even though False is returned.
        m_strCurFileName = strFileName
        If Not FileLib.IsFileExists(strFileName, FileLib.路径判断条件.文件) Then
            m_strLastError = "指定文件不存在!"
            Return False
        End If

        ' Overwrites the temp file, which drops any unsaved edits of the file that was open
        ' before.
        FileLib.CopyFile(strFileName, m_strTempFileName, True)

        FileName = m_strTempFileName


        ' GetPageCount returns -1 when nothing loaded, so page 1 is only requested when the file
        ' has pages.
        If GetPageCount() > 0 Then
            GotoPage(1)
        End If
        FitView()
        ' The first open creates the annotation layer, and later opens make that same layer
        ' current again.
        If m_iCurLayer = 0 Then
            m_iCurLayer = m_pNotateXPress.CreateLayer()
        Else
            m_pNotateXPress.SetCurrentLayer(m_iCurLayer)
        End If
        Return True
    End Function
#End Region

#Region "打印操作......."
    ' Pegasus组件- 允许创建, 操作, 打印文档
    Private m_strPrintSetFile As String = Application.StartupPath & "\AppSet\Print.ini"

    ''' <summary>
    ''' Section and key names for Print.ini; SetPrinter reads each setting from the PrintSet
    ''' section.
    ''' </summary>
    Private Const PRINTPARAM As String = "PrintParam"
    Private Const PRINTER As String = "Printer"
    Private Const PAGESIZE As String = "PageSize"
    Private Const COLOR As String = "Color"
    Private Const QUALITY As String = "Quality"
    Private Const PRINTSCALE As String = "PrintScale"
    Private Const ORIENTATION As String = "Orientation"
    Private Const AUTOMAGIN As String = "AutoMargin"
    Private Const LEFTMARGIN As String = "LeftMargin"
    Private Const RIGHTMARGIN As String = "RightMargin"
    Private Const UPMARGIN As String = "UpMargin"
    Private Const DOWNMARGIN As String = "DownMargin"
    Private Const PRINTSET As String = "PrintSet"
    ''' <summary>
    ''' Passes the shared printer component to the print settings dialog, shows it modally and
    ''' disposes it once closed.
    ''' </summary>
    Public Function SetCurPrinter() As Boolean
        Dim frmPrint As New frm打印设置()
        frmPrint.PicPrinter = m_picPrinter
        frmPrint.ShowDialog()
        frmPrint.Dispose()
    End Function
    ''' <summary>
    ''' Needs a loaded picture. It applies the Print.ini settings, checks PrintError, then wraps
    ''' SetCurPicture in StartPrintDoc/EndPrintDoc so every page goes out as one job. PrintError is
    ''' checked again afterwards, and any error code is placed in LastError.
    ''' </summary>
    Public Function PrintCurFile() As Boolean
        If Picture Is Nothing Then
            m_strLastError = "当前视图内图片为空!"
            Return False
        End If
        Try

            ' SetPrinter writes its own message to LastError, so it is not overwritten here.
            If Not SetPrinter() Then
                Return False
            End If

            ' Read after SetPrinter so that a setting the printer rejected stops the job before
            ' anything is drawn.
            Dim nError As Integer = m_picPrinter.PrintError
            If nError = PegasusImaging.WinForms.PrintPro3.pePrintError.PRN_NO_ERR Then
                ' 打印属性选定, 开始一个新的打印作业
                ' StartPrintDoc 指定打印图片到打印机. (不是预览)
                m_picPrinter.PrintPreviewOnly = False
                m_picPrinter.StartPrintDoc()
                ' 设定边界的图画小一点.
                SetCurPicture()

                ' 停止打印作业, 并且将所有的东西打印到打印机.
                m_picPrinter.EndPrintDoc()
                ' 没有 ImagXpress (ImagXpress7.PICImagXpress)打印状态所以不用报警.
                nError = m_picPrinter.PrintError
                If nError = PegasusImaging.WinForms.PrintPro3.pePrintError.PRN_NO_ERR Then
                    Return True
                Else
                    m_strLastError = "打印出错，错误代码为：" & nError
                    Return False
                End If

            Else
                m_strLastError = "打印设置出错，错误代码为：" & nError
                Return False
            End If

        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Draws every page of the loaded file onto the open print or preview document. Setting PageNbr
    ''' makes Picture hold that page, which is then handed to the printer.
    ''' </summary>
    Private Sub SetCurPicture()
        Dim nTop As Single    ' 打印 y 坐标.     ' 显示图表 x 坐标.     ' 测量图片的宽度和标度.
        Dim nWidth As Single  ' 图片宽度. 
        Dim nHeight As Single ' 图片高度.


        ' Each page starts at the left and top margins and is sized from them. For example,
        ' ScaleWidth 210 and Lmargin 10 give a width of 200 mm, and ScaleHeight 297 with TMargin
        ' 10 and BMargin 15 give 272 mm.
        Dim nLeft As Single
        nLeft = m_picPrinter.Lmargin
        nTop = m_picPrinter.TMargin
        ' With nothing loaded the count is -1 and the loop body never runs. When the loop
        ' finishes, PageNbr is left on the last page.
        Dim iPageCount As Int32 = GetPageCount()
        For i As Int32 = 1 To iPageCount
            PageNbr = i
            m_picPrinter.Picture = Picture
            nWidth = m_picPrinter.ScaleWidth - m_picPrinter.Lmargin
            nHeight = m_picPrinter.ScaleHeight - m_picPrinter.TMargin - m_picPrinter.BMargin
            ' 现在，告诉打印机画图片.
            m_picPrinter.PrintPicture(nLeft, nTop, nWidth, nHeight, 0, 0, 0, 0, True)
            ' A new page is started only between pages, so no blank sheet follows the last one.
            If i < iPageCount Then
                m_picPrinter.NewPage()
            End If
        Next
    End Sub


    ''' <summary>
    ''' Runs the same settings and drawing as PrintCurFile but in preview mode, and shows the result
    ''' in a temporary maximised window.
    ''' </summary>
    Public Function PrintPreview() As Boolean
        If Picture Is Nothing Then
            m_strLastError = "当前视图内图片为空!"
            Return False
        End If
        Try

            If Not SetPrinter() Then
                Return False
            End If

            Dim nError As Integer = m_picPrinter.PrintError
            ' 打印属性设置, 进入打印预览.
            If nError = PegasusImaging.WinForms.PrintPro3.pePrintError.PRN_NO_ERR Then
                ' StartPrintPreview 指定打印图片到预览
                ' 屏幕或打印机.
                m_picPrinter.PrintPreviewOnly = True
                m_picPrinter.StartPrintPreview()
                ' 新位置.  
                SetCurPicture()
                ' 将预览文件传值 (写图片文件)
                m_picPrinter.GetPrintPreview(PageNbr)
                m_picPrinter.EndPrintPreview()

                If nError = PegasusImaging.WinForms.PrintPro3.pePrintError.PRN_NO_ERR Then
                    ' Builds the preview window on the fly: a fresh ImagXpress control filling the
                    ' form and zoomed to fit. The form is shown modally and disposed once closed.
                    Dim frmPrintTip As New Form
                    Dim picvPreview As New PegasusImaging.WinForms.ImagXpress7.PICImagXpress

                    With frmPrintTip
                        .Text = "打印预览窗口"
                        .WindowState = FormWindowState.Maximized
                        .Controls.Add(picvPreview)
                    End With

                    With picvPreview
                        .Dock = DockStyle.Fill
                        .Picture = m_picPrinter.PrintPreviewPicture
                        .ZoomToFit(PegasusImaging.WinForms.ImagXpress7.enumZoomFit.ZoomFitScreen)
                    End With
                    frmPrintTip.ShowDialog()
                    frmPrintTip.Dispose()
                    Return True
                Else
                    m_strLastError = "打印预览出错，错误代码为：" & nError
                    Return False
                End If
            Else
                m_strLastError = "打印预览设置出错，错误代码为：" & nError
                Return False
            End If
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function

#End Region

#Region "关闭文件......."

    ''' <summary>
    ''' A new unique image id is made the process and view image before the old id is closed, so the
    ''' control is not left viewing a closed image. Afterwards it returns to page 1 and clears the
    ''' current file name. The temp file on disk is kept.
    ''' </summary>
    Public Function CloseCurFile() As Boolean
        Try
            If Picture IsNot Nothing Then
                Dim uniqueImageID As Integer

                uniqueImageID = ProcessImageID
                ProcessImageID = GetUniqueImageID()

                ViewImageID = ProcessImageID

                CloseImage(uniqueImageID)
                PageNbr = 1
                Me.Refresh()
                m_strCurFileName = String.Empty
            End If
        Catch exp As Exception
        End Try
    End Function
#End Region

#Region "设置打印属性......."

    ''' <summary>
    ''' Applies the PrintSet section of Print.ini to the printer. When AutoMargin is "1" the stored
    ''' margins are skipped; otherwise numeric left, bottom and top margins are set in mm. A missing
    ''' or out-of-range printer index is the only setting that returns False with its own message;
    ''' other empty keys are skipped.
    ''' </summary>
    Private Function SetPrinter() As Boolean
        Dim strValue As String
        Try
            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, AUTOMAGIN)
            If strValue = "1" Then
                m_picPrinter.AutoMargin = True
            Else
                m_picPrinter.AutoMargin = False
                strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, LEFTMARGIN)
                If strValue <> String.Empty AndAlso IsNumeric(strValue) Then
                    m_picPrinter.Lmargin = CDbl(strValue)
                End If

                strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, DOWNMARGIN)
                If strValue <> String.Empty AndAlso IsNumeric(strValue) Then
                    m_picPrinter.BMargin = CDbl(strValue)
                End If

                strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, UPMARGIN)
                If strValue <> String.Empty AndAlso IsNumeric(strValue) Then
                    m_picPrinter.TMargin = CDbl(strValue)
                End If

            End If

            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTER)
            ' The stored printer index counts from 0, while SelectPrinter counts from 1. For
            ' example, "0" with two printers selects printer 1, and "2" with two printers asks the
            ' user to choose a printer.
            If strValue <> String.Empty AndAlso IsNumeric(strValue) AndAlso CDbl(strValue) < m_picPrinter.NumPrinters Then
                m_picPrinter.SelectPrinter(CInt(strValue) + 1)
            Else
                m_strLastError = "请先选择打印机!"
                Return False
            End If

            ' Paper size, colour mode and quality go through CInt without an IsNumeric check, so a
            ' non-numeric value throws and ends up in LastError through the Catch.
            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PAGESIZE)
            If strValue <> String.Empty Then
                m_picPrinter.PaperSize = CInt(strValue)
            End If

            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, COLOR)
            If strValue <> String.Empty Then
                m_picPrinter.ColorMode = CInt(strValue)
            End If

            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, QUALITY)
            If strValue <> String.Empty Then
                m_picPrinter.PrintQuality = CInt(strValue)
            End If

            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTSCALE)
            ' The scale is stored as a factor and the zoom is in percent. "1.5" gives Zoom 150,
            ' and values above 10 are ignored.
            If strValue <> String.Empty AndAlso IsNumeric(strValue) AndAlso CDbl(strValue) <= 10 Then
                m_picPrinter.Zoom = 100 * CDbl(strValue)
            End If

            strValue = FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, ORIENTATION)
            If strValue <> String.Empty AndAlso IsNumeric(strValue) Then
                m_picPrinter.Orientation = CInt(strValue)
            End If

            Return True
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function

#End Region

#Region "放大缩小图片......."

    '缩放系数
    Private m_sgnFitSize As Single
    ''' <summary>
    ''' Unlike m_sgnFitSize, this zoom rate field is not read anywhere in the code shown.
    ''' </summary>
    Private m_strCurImgRate As Double = 1

    ''' <summary>
    ''' Besides fitting the page to the window, it records the resulting zoom factor, which the
    ''' mouse wheel uses as the floor for zooming out.
    ''' </summary>
    Public Function FitView()
        If Picture IsNot Nothing Then
            ZoomToFit(enumZoomFit.ZoomFitScreen)
            m_sgnFitSize = IPZoomF
        End If
    End Function
    Public Function FitHeightView()
        If Picture IsNot Nothing Then
            ZoomToFit(enumZoomFit.ZoomFitHeight)
        End If
    End Function
    Public Function FitWidthView()
        If Picture IsNot Nothing Then
            ZoomToFit(enumZoomFit.ZoomFitWidth)
        End If
    End Function
    ''' <summary>
    ''' ZoomIn and ZoomOut use 1.25 and 0.8, which undo each other: 1.0 goes to 1.25, and zooming
    ''' out then returns to 1.0.
    ''' </summary>
    Public Function ZoomIn()
        Zoom(1.25 * IPZoomF)
    End Function
    Public Function ZoomOut()
        Zoom(0.8 * IPZoomF)
    End Function
    ''' <summary>
    ''' A zoom of 1 shows the image at actual size.
    ''' </summary>
    Public Function OrgZoom()
        Zoom(1)
    End Function
#End Region

#Region "扫描图片......."
    ''' <summary>
    ''' Closes any open session and opens the data source manager before handing the shared scanner
    ''' component to the selection dialog.
    ''' </summary>
    Public Function SelectScanner() As Boolean
        Try
            m_picScanner.CloseSession()

            m_picScanner.OpenDSM()
            Dim frmScanner As New frm选择扫描仪

            With frmScanner
                .picScanner = m_picScanner
                .ShowDialog()
                .Dispose()
            End With
            Return True
        Catch ex As Exception
            m_strLastError = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Starts a session with the scanner's own TWAIN dialog shown, and puts any exception's message
    ''' in LastError.
    ''' </summary>
    Public Function SetScanner() As Boolean
        Try
            'show the Twain UI
            m_picScanner.ShowUI = True
            m_picScanner.StartSession()
            Return True
        Catch exp As Exception

            m_strLastError = exp.Message
            Return False
        End Try

    End Function
#Region "扫描图片参数......."


    ''' <summary>
    ''' iScanMode: 0 starts a new image, 1 appends, 2 inserts after the current page and 3 replaces
    ''' the current page. Modes 1 to 3 need a loaded file. With bAutoSave the result is saved
    ''' through SaveCurFile, which in mode 0 opens Save As because the current name was cleared.
    ''' </summary>
    Public Function Scan(ByVal bShowUI As Boolean, ByVal iScanMode As Integer, ByVal bAutoSave As Boolean) As Boolean
        Try
            Select Case iScanMode
                Case 1, 2, 3
                    If FileName = String.Empty Then
                        m_strLastError = "当前视图里没有图片!"
                        Return False
                    End If
            End Select

            ' Picks the stored default source. OpenDSM is then called again before opening the
            ' session.
            If Not SetDefScanner(m_picScanner) Then Return False

            m_picScanner.OpenDSM()
            m_picScanner.OpenSession()

            m_picScanner.ShowUI = bShowUI
            ' Without the TWAIN dialog, the capabilities stored for the default scanner's name are
            ' applied before scanning.
            If Not bShowUI Then
                Dim strScannerName As String = GetScannerName()

                If Not SetScannerMode(strScannerName) Then Return False
            Else
                ' With the dialog shown, the cursor is reset to the default before the session
                ' starts.
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If

            ' The session is closed before SaveFile, and the scanned pages are then written out.
            ' Mode 0 overwrites the temp file and leaves no current file name, so an earlier opened
            ' file is not saved over; mode 1 appends to the temp file with SaveMultiPage.
            m_picScanner.StartSession()
            m_picScanner.CloseSession()
            Select Case iScanMode
                Case 0 '新图像
                    m_picScanner.SaveMultiPage = False
                    m_picScanner.SaveFile(m_strTempFileName)
                    FileName = m_strTempFileName
                    m_strCurFileName = String.Empty
                    GotoPage(1)
                Case 1 '追加
                    m_picScanner.SaveMultiPage = True
                    m_picScanner.SaveFile(m_strTempFileName)

                    ' GotoPage reloads the file from disk, so the newly appended last page is
                    ' shown.
                    GotoPage(GetPageCount)
                Case 2 '插入
                    ' The scan is saved as a single page and inserted after the current page. For
                    ' example, with page 3 showing, the scan becomes page 4 and is displayed.
                    Dim iPage As Integer = PageNbr
                    m_picScanner.SaveMultiPage = False
                    m_picScanner.SaveFile(m_strInsFileName)
                    Me.InsertPage(m_strInsFileName, m_strTempFileName, iPage + 1)

                    GotoPage(iPage + 1)
                Case 3 '替换
                    m_picScanner.SaveMultiPage = False
                    m_picScanner.SaveFile(m_strInsFileName)
                    ReplaceCurPageFile(m_strInsFileName, m_strTempFileName)
            End Select

            Me.FitView()

            Refresh()

            If bAutoSave Then
                Return SaveCurFile()
            End If
            Return True
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try

    End Function

#End Region

#End Region

#End Region

#Region "页控制......."
    ''' <summary>
    ''' NumPages reads the count from the file on disk, so it reflects what has been written to the
    ''' temp file. Returns -1 and sets LastError when no file or picture is loaded.
    ''' </summary>
    Public Function GetPageCount() As Integer
        If FileName = String.Empty OrElse Picture Is Nothing Then
            m_strLastError = "图片为空!"
            Return -1
        End If
        Return NumPages(Me.FileName)
    End Function
    ''' <summary>
    ''' Pages are numbered from 1. With 3 pages, GotoPage(4) and GotoPage(0) both return False.
    ''' Assigning FileName to itself makes the component reload the file, so the new page and any
    ''' rewrite of the file show up.
    ''' </summary>
    Public Function GotoPage(ByVal iPage As Integer) As Boolean
        Dim iPageCount As Integer = Me.GetPageCount()
        If iPageCount = -1 Then Return False
        If iPage <= 0 OrElse iPage > iPageCount Then
            m_strLastError = "文件页码超过文件总页数!"
            Return False
        End If
        PageNbr = iPage
        '重新获取一下文件名
        FileName = FileName
        Return True
    End Function
    ''' <summary>
    ''' Both neighbours go through GotoPage, so moving past either end returns False with the
    ''' page-range message.
    ''' </summary>
    Public Function GotoNextPage() As Boolean
        Dim iPage As Integer = PageNbr + 1
        Return GotoPage(iPage)
    End Function
    Public Function GotoPrePage() As Boolean
        Dim iPage As Integer = PageNbr - 1
        Return GotoPage(iPage)
    End Function
    ''' <summary>
    ''' Deletes the current page from the loaded file, compacts it into the compact file and copies
    ''' that back over the loaded file. The page count is taken before the deletion.
    ''' </summary>
    Public Function DeleteCurPage() As Boolean
        Dim iPage As Integer
        Dim iPageCount As Integer
        Try
            iPage = Me.PageNbr
            iPageCount = Me.GetPageCount()
            DeletePage(FileName, iPage)
            CompactFile(FileName, m_strCompactFileName)
            FileLib.CopyFile(m_strCompactFileName, FileName, True)



            ' Chooses the page to show next. A sole page leaves the view empty, and the last page
            ' moves to its predecessor. Otherwise the same number is kept, which now holds the
            ' following page: with 5 pages on page 3, the old page 4 is shown as page 3.
            If iPage = 1 Then
                If iPageCount = 1 Then
                    FileName = String.Empty
                Else
                    GotoPage(1)
                End If
            ElseIf iPage = iPageCount Then
                GotoPage(iPage - 1)
            Else
                GotoPage(iPage)
            End If

            Return True
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Inserts a file after the current page of the loaded file and shows it. With an empty name a
    ''' picker is shown, and cancelling returns False with LastError set to empty.
    ''' </summary>
    Public Function InsertInCurPage(ByVal strFileName As String) As Boolean
        Try
            If strFileName = String.Empty Then
                strFileName = UICommon.LocalSel.SelectFile(m_strFileTitle, m_strFileFilter, "")

            End If

            If strFileName = String.Empty Then
                m_strLastError = ""
                Return False
            End If
            Dim iPage As Integer = PageNbr
            InsertPage(strFileName, FileName, iPage + 1)
            GotoPage(iPage + 1)
            Return True
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Always opens the file picker.
    ''' </summary>
    Public Function InsertInCurPage() As Boolean
        Return InsertInCurPage(String.Empty)
    End Function

#End Region

#Region "文件保存......."

    ''' <summary>
    ''' The caller's path is only the copy target; CurFileName is not changed here.
    ''' </summary>
    Public Function SaveCurFile(ByVal strFileName As String) As Boolean
        Try
            ' The view is saved alone and put in place of the current page of the temp file, which
            ' is then copied to the target. A failed copy leaves the target as it was and puts
            ' FileLib's error in LastError.
            SaveFileName = m_strInsFileName

            SaveFile()
            ReplaceCurPageFile(m_strInsFileName, m_strTempFileName)


            If Not FileLib.CopyFile(m_strTempFileName, strFileName, True) Then
                m_strLastError = FileLib.LastError
                Return False
            Else
                Return True
            End If
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try

    End Function
    ''' <summary>
    ''' With no current name, as after a mode-0 scan or CloseCurFile, it falls through to Save As.
    ''' Return 0 becomes False.
    ''' </summary>
    Public Function SaveCurFile() As Boolean
        Try
            If m_strCurFileName = String.Empty Then
                Return SaveCurFileAs()
            End If
            Return SaveCurFile(m_strCurFileName)
        Catch ex As Exception
            m_strLastError = ex.Message
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Cancelling returns False with an empty LastError. The chosen name is not stored as
    ''' CurFileName, so a later SaveCurFile() still targets the old name or asks again.
    ''' </summary>
    Public Function SaveCurFileAs() As Boolean
        Dim strFileName As String = UICommon.LocalSel.SaveFile(m_strFileTitle, m_strFileFilter)

        If strFileName = String.Empty Then
            m_strLastError = ""
            Return False
        End If
        Try
            Return SaveCurFile(strFileName)
        Catch ex As Exception
            m_strLastError = ex.Message
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Puts the single-page file strSrc in place of the current page of strDes. With one page the
    ''' whole file is overwritten; otherwise the page is removed through DeleteCurPage and strSrc is
    ''' inserted at the old index. For example, page 2 of 4 is deleted, leaving 3, and then the new
    ''' page goes in at 2.
    ''' </summary>
    Private Sub ReplaceCurPageFile(ByVal strSrc As String, ByVal strDes As String)
        Dim iPage As Integer = PageNbr

        If GetPageCount() = 1 Then
            FileLib.CopyFile(strSrc, strDes, True)
            GotoPage(1)
        Else
            ' DeleteCurPage works on the loaded FileName, so strDes must be the file currently
            ' displayed, as with the temp file every caller passes.
            DeleteCurPage()
            InsertPage(strSrc, strDes, iPage)
            GotoPage(iPage)
        End If

        ' Reassigning FileName reloads the rewritten file so the replaced page is displayed.
        FileName = strDes

        Refresh()
    End Sub

#End Region

#Region "角度旋转......."

    ''' <summary>
    ''' Only the current page is rotated. The view is saved alone to the insert file and then
    ''' written back into the temp file at the same page.
    ''' </summary>
    Public Function RotatePIC(ByVal angle As Double) As Boolean
        Rotate(angle)

        SaveMultiPage = False
        SaveFileName = m_strInsFileName

        SaveFile()

        ReplaceCurPageFile(m_strInsFileName, m_strTempFileName)
    End Function
#End Region

#Region "设置扫描参数......."

    ''' <summary>
    ''' Returns empty on any exception, and SetScannerMode then looks up its settings under that
    ''' empty name.
    ''' </summary>
    Private Function GetScannerName() As String
        Try
            Return ScanProParam.GetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪名)
        Catch exp As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Selects the default source before the parameter dialog gets the scanner component, and
    ''' closes the session once the dialog is done.
    ''' </summary>
    Public Function SetScanParam() As Boolean
        Try
            If Not SetDefScanner(m_picScanner) Then Return False

            Dim frmSetScanner As New frm扫描参数2
            With frmSetScanner
                .picScanner = m_picScanner
                .ShowDialog()
                .Dispose()
            End With
            m_picScanner.CloseSession()
            Return True
        Catch exp As Exception
            m_strLastError = exp.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each capability is set only if the source supports it and a value is stored. Each group has
    ''' its own empty Catch, so a rejected capability skips its group while scanning still goes
    ''' ahead. Bit order, X resolution and Y resolution share one group, so a failure on bit order
    ''' also skips both resolutions.
    ''' </summary>
    Private Function SetScannerMode(ByVal strScannerName As String) As Boolean
        Try
            With m_picScanner
                Dim strValue As String
                Try
                    .Capability = tagenumCapability.ICAP_PIXELTYPE
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.图像颜色)

                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.图像颜色))
                        .SetCapOut()

                    End If
                Catch
                End Try


                Try
                    .Capability = tagenumCapability.ICAP_BITORDER
                    If .CapSupported Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        ' Bit order gets this fixed value whenever it is supported; it is not read
                        ' from the stored settings.
                        .CapValueOut = 5
                        .SetCapOut()
                    End If

                    .Capability = tagenumCapability.ICAP_XRESOLUTION
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.水平分辨率)
                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.水平分辨率))
                        .SetCapOut()
                    End If

                    .Capability = tagenumCapability.ICAP_YRESOLUTION
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.垂直分辨率)
                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.垂直分辨率))
                        .SetCapOut()
                    End If
                Catch
                End Try

                Try
                    .Capability = tagenumCapability.ICAP_SUPPORTEDSIZES
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.页面大小)
                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.页面大小))
                        .SetCapOut()
                    End If
                Catch
                End Try

                Try
                    .Capability = tagenumCapability.ICAP_BRIGHTNESS
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.亮度)
                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.亮度))
                        .SetCapOut()
                    End If
                Catch
                End Try

                Try
                    .Capability = tagenumCapability.ICAP_CONTRAST
                    strValue = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.对比度)
                    If .CapSupported AndAlso strValue <> "" Then

                        .CapTypeOut = tagenumCapType.TWCAP_ONEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.对比度))
                        .SetCapOut()
                    End If
                Catch
                End Try
            End With

            Return True
        Catch exp As Exception
            m_strLastError = exp.Message & String.Format("[ERRORSTRING:{0}]", m_picScanner.ErrorString)
            Return False
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Deletes all four working files when the view is disposed. Because the paths are shared, this
    ''' removes them for every view in the application.
    ''' </summary>
    Private Sub SouthImageView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        FileLib.DeleteFile(m_strTempFileName)
        FileLib.DeleteFile(m_strInsFileName)
        FileLib.DeleteFile(m_strClipFileName)
        FileLib.DeleteFile(m_strCompactFileName)
        MyBase.Dispose(True)
    End Sub

#Region "鼠标操作......."
    ''' <summary>
    ''' Selected by CutPIC, PickUpColor, CleanPIC, DragPic and CancelEdit, and read by the mouse
    ''' handlers. CropSelectOK is set on left button release over a finished selection, and ReCrop
    ''' after CutSave.
    ''' </summary>
    Public Enum MouseMoveMode
        None
        Pan
        Drag
        Crop
        ReCrop
        CropSelectOK
        CropReadySave
        PickUpColor
        CleanPIC
    End Enum
    Private m_MouseMoveMode As MouseMoveMode
    Public Property CurMouseMoveMode() As MouseMoveMode
        Get
            Return m_MouseMoveMode
        End Get
        Set(ByVal Value As MouseMoveMode)
            m_MouseMoveMode = Value
        End Set
    End Property

    Private Sub SouthImageView2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    End Sub

#Region "取色......."

    ''' <summary>
    ''' Turns a pixel value into a Color by bit depth. At 1, 4 or 8 bits the value goes through
    ''' DIBGetPalIndex first, and at 16 or 24 bits it is converted directly. Depth 0 and any other
    ''' depth give Nothing.
    ''' </summary>
    Private Function GetColor(ByVal lClr As Long) As System.Drawing.Color
        Select Case IBPP
            Case 0 '未知类型
                Return Nothing

            Case 1, 4, 8
                Return CommonFun.GetColorFromRGB(DIBGetPalIndex(lClr))
            Case 16, 24
                Return CommonFun.GetColorFromRGB(lClr)

            Case Else
                Return Nothing

        End Select
    End Function

#End Region

#Region "拖动......."
    ''' <summary>
    ''' Last pointer position: screen coordinates for panning, or the opposite crop corner in
    ''' picture pixels.
    ''' </summary>
    Private m_iOldX, m_iOldY As Integer
    Public Sub ClearClipPolygon()
    End Sub
    Public Sub DrawClipPolygon(ByVal x As Integer, ByVal y As Integer)

    End Sub
#End Region

#Region "裁切......."
    Private m_bCutAutoSave As Boolean = False
    Public Property CutAutoSave() As Boolean
        Get
            Return m_bCutAutoSave
        End Get
        Set(ByVal Value As Boolean)
            m_bCutAutoSave = Value
        End Set
    End Property
#End Region

#Region "消除与自动清边......."

#Region "消除......."
    ''' <summary>
    ''' Paints a 6 by 6 pixel square starting at the pointer's picture position with the picked-up
    ''' colour. The bounds are inclusive, so from x = 100 the loop covers 100 to 105. DIBUpdate runs
    ''' once after all pixels are set.
    ''' </summary>
    Private Sub CleanDirty()
        Dim iOrgX As Integer
        Dim iOrgY As Integer
        Dim iMoveX As Integer
        Dim iMoveY As Integer
        iOrgX = DIBXPos
        iOrgY = DIBYPos
        iMoveX = iOrgX + 5
        iMoveY = iOrgY + 5
        For iXAxis As Integer = iOrgX To iMoveX
            For iYAxis As Integer = iOrgY To iMoveY
                DIBSetPixel(iXAxis, iYAxis, m_clrPickUp)
            Next
        Next
        DIBUpdate()
    End Sub

#End Region

#Region "自动清边......."

#End Region

#End Region

#Region "裁切......."
#Region "裁切区域随鼠标移动,鼠标在直线上时，改变鼠标形状......."
    ''' <summary>
    ''' Puts a 10 by 10 box with its right edge at the label's horizontal centre and its bottom at
    ''' the label's top. For a label at (100,50) and 40 wide, the box starts at (110,40). The first
    ''' label whose box holds the cursor gets a split cursor and is returned; otherwise Nothing is
    ''' returned.
    ''' </summary>
    Private Function GetMouseInLine() As Label
        Dim m_cursorPos As Point = MousePosition
        Dim m_offsetPos As Point = Point.Empty
        Dim m_offsetRect As Rectangle = Rectangle.Empty
        Dim m_offsetSize As Size = New Size(10, 10)

        For Each oLabel As Label In m_lblCrops
            m_offsetPos = New Point((oLabel.Location.X + (oLabel.Width / 2) - m_offsetSize.Width), oLabel.Location.Y - m_offsetSize.Height)
            m_offsetRect = New Rectangle(m_offsetPos, m_offsetSize)

            If m_offsetRect.Contains(oLabel.PointToClient(m_cursorPos)) Then
                Select Case oLabel.Name
                    Case m_lblCropTop.Name, m_lblCropBottom.Name
                        oLabel.Cursor = Cursors.VSplit
                    Case m_lblCropLeft.Name, m_lblCropRight.Name
                        oLabel.Cursor = Cursors.HSplit
                End Select

                Return oLabel
            End If
        Next oLabel

        Return Nothing
    End Function
    Dim m_lblCropTop As New Label
    Dim m_lblCropLeft As New Label
    Dim m_lblCropRight As New Label
    Dim m_lblCropBottom As New Label
    ''' <summary>
    ''' Holds the four crop label fields in the order top, left, right, bottom.
    ''' </summary>
    Dim m_lblCrops As Label() = New Label() {m_lblCropTop, m_lblCropLeft, m_lblCropRight, m_lblCropBottom}
#End Region

#End Region


#Region "拷贝......"


#End Region

#Region "鼠标事件......"
    ''' <summary>
    ''' m_iOrgX and m_iOrgY are the crop start corner in picture pixels.
    ''' </summary>
    Dim m_iOrgX, m_iOrgY, m_iMoveX, m_iMoveY As Integer
    ''' <summary>
    ''' Records where a press starts: the pan reference, the first crop corner in picture pixels,
    ''' and in pick-up mode the colour under the pointer for CleanPIC.
    ''' </summary>
    Private Sub SouthImageView_MouseDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer)
        ' Stored for every button, so a middle-button pan starts from the press point.
        m_iOldX = x
        m_iOldY = y
        If Button <> 1 Then Exit Sub
        Select Case CurMouseMoveMode
            Case MouseMoveMode.Crop
                ' In crop mode both the origin and the last point are taken in picture pixels
                ' instead of the screen x and y.
                m_iOrgX = DIBXPos
                m_iOrgY = DIBYPos
                m_iOldX = m_iOrgX
                m_iOldY = m_iOrgY
            Case MouseMoveMode.PickUpColor
                m_clrPickUp = GetColor(DIBGetPixel(DIBXPos, DIBYPos))
        End Select
    End Sub
    ''' <summary>
    ''' Does nothing with no current file name. Left button: pans, starts a drag, tracks the crop
    ''' corner or paints, depending on the mode. Middle button: pans in any mode. No button: in
    ''' CropSelectOK only, updates the pointer shape.
    ''' </summary>
    Private Sub SouthImageView_MouseMovedotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer) Handles MyBase.MouseMovedotNet
        Dim iDirOrg, iDirOld As Integer
        If String.IsNullOrEmpty(CurFileName) Then Exit Sub

        Select Case Button

            Case 1 '左键
                Select Case CurMouseMoveMode

                    Case MouseMoveMode.Pan
                        With Me
                            ' Scrolls by the distance moved since the last event. Moving from x =
                            ' 200 to 190 adds 10 to ScrollX, and the new point becomes the
                            ' reference.
                            .ScrollX += (m_iOldX - x)
                            .ScrollY += (m_iOldY - y)
                        End With

                        m_iOldX = x
                        m_iOldY = y

                    Case MouseMoveMode.Drag
                        If m_bAllowDrag Then
                            ' The working-area origin is kept for OnQueryContinueDrag's bounds
                            ' test. The file name string is the dragged data.
                            m_pScreenOffset = SystemInformation.WorkingArea.Location
                            Dim d As DragDropEffects = DoDragDrop(CurFileName, DragDropEffects.All)
                        End If


                    Case MouseMoveMode.Crop
                        x = DIBXPos
                        y = DIBYPos

                        ClearClipPolygon()
                        DrawClipPolygon(x, y)

                        m_iOldX = x
                        m_iOldY = y

                    Case MouseMoveMode.CropSelectOK
                    Case MouseMoveMode.CleanPIC
                        CleanDirty()
                    Case Else

                End Select


            Case 2 '右键
            Case 4 '中键
                With Me
                    .ScrollX += (m_iOldX - x)
                    .ScrollY += (m_iOldY - y)
                End With

                m_iOldX = x
                m_iOldY = y

            Case Else
                Select Case CurMouseMoveMode

                    Case MouseMoveMode.CropSelectOK
                        x = DIBXPos
                        y = DIBYPos

                        ' Each flag is 1 when the pointer is at or past that corner horizontally.
                        ' With origin 10, last corner 100 and x = 50 they are 1 and 0, so Xor
                        ' gives 1: the pointer lies between them.
                        If (x - m_iOrgX >= 0) Then
                            iDirOrg = 1
                        Else
                            iDirOrg = 0
                        End If

                        If (x - m_iOldX >= 0) Then
                            iDirOld = 1
                        Else
                            iDirOld = 0
                        End If



                        If (iDirOrg Xor iDirOld) = 1 Then '如果direction的第0位发生了变化
                            ' The same test is repeated vertically. Only a pointer inside the
                            ' selection on both axes gets the resize cursor; anywhere else gets
                            ' the arrow.
                            If (y - m_iOrgY >= 0) Then
                                iDirOrg = 1
                            Else
                                iDirOrg = 0
                            End If

                            If (y - m_iOldY >= 0) Then
                                iDirOld = 1
                            Else
                                iDirOld = 0
                            End If

                            If (iDirOrg Xor iDirOld) = 1 Then '如果direction的第0位发生了变化
                                MousePointer = enumMousePointer.SizeNESW
                                Exit Sub
                            End If
                        End If


                        MousePointer = enumMousePointer.PicMPArrow

                End Select
        End Select
    End Sub


    ''' <summary>
    ''' Releasing the left button over a visible selection with the resize cursor marks the
    ''' selection as done. Releasing the right button while a selection is done calls CutPIC, which
    ''' sets crop mode again.
    ''' </summary>
    Private Sub SouthImageView_MouseUpdotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer) Handles MyBase.MouseUpdotNet
        Select Case Button
            Case 1 '左键
                'shift 1-shift   2-ctrl    4-alt
                If Me.MousePointer = enumMousePointer.SizeNESW AndAlso m_lblCropTop.Visible Then
                    Me.CurMouseMoveMode = MouseMoveMode.CropSelectOK
                End If
            Case 2 '右键
                If CurMouseMoveMode = MouseMoveMode.CropSelectOK Then
                    CutPIC()
                End If
            Case 4 '中键

        End Select

    End Sub



#End Region


#Region "按键控制......."
    ''' <summary>
    ''' Wheel up zooms in without limit. Wheel down zooms out only while the zoom is above the fit
    ''' size from FitView: with a fit of 0.5, 0.6 goes to 0.48, and further turns do nothing.
    ''' </summary>
    Private Sub SouthImageView_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If String.IsNullOrEmpty(CurFileName) Then Exit Sub

        If e.Delta > 0 Then
            ZoomIn()
        Else
            If Me.IPZoomF > Me.m_sgnFitSize Then
                ZoomOut()
            End If
        End If

    End Sub
#End Region


#Region "裁切......."
    ''' <summary>
    ''' Sets crop mode with the resize cursor and selects the clip tool on the current annotation
    ''' layer.
    ''' </summary>
    Public Sub CutPIC()
        Me.CurMouseMoveMode = MouseMoveMode.Crop
        MyBase.MousePointer = enumMousePointer.SizeNESW
        m_pNotateXPress.ToolbarSetTool(m_pNotateXPress.CurrentLayer, PegasusImaging.WinForms.NotateXpress7.annotationTOOL.TOOL_CLIP)
    End Sub
    ''' <summary>
    ''' Acts only once a selection is done. The corners are swapped into top-left and bottom-right
    ''' order: origin (300,200) with corner (100,50) becomes a 200 by 150 crop at (100,50).
    ''' </summary>
    Public Sub CutSave()
        If String.IsNullOrEmpty(CurFileName) Then Exit Sub

        If Me.CurMouseMoveMode = MouseMoveMode.CropSelectOK Then
            Dim iDirTemp As Integer
            If m_iOldX < m_iOrgX Then
                iDirTemp = m_iOrgX
                m_iOrgX = m_iOldX
                m_iOldX = iDirTemp
            End If

            If m_iOldY < m_iOrgY Then
                iDirTemp = m_iOrgY
                m_iOrgY = m_iOldY
                m_iOldY = iDirTemp
            End If

            With Me
                .LoadCropEnabled = True
                .LoadCropX = m_iOrgX
                .LoadCropY = m_iOrgY
                .LoadCropWidth = m_iOldX - m_iOrgX
                .LoadCropHeight = m_iOldY - m_iOrgY

                ' Reassigning FileName reloads the page with load cropping on, so the view holds
                ' only the selected region. That region is saved alone to the clip file, and
                ' cropping is turned off again for later loads.
                .FileName = .FileName
                With Me
                    .SaveMultiPage = False

                    .SaveFileName = m_strClipFileName

                    .SaveFile()
                    .LoadCropEnabled = False
                End With

                ' The clip replaces the current page of the temp file, and the mode then moves to
                ' ReCrop.
                ReplaceCurPageFile(m_strClipFileName, m_strTempFileName)

                ClearClipPolygon()

                If m_bCutAutoSave Then
                    Me.SaveCurFile()
                End If
            End With

            Me.CurMouseMoveMode = MouseMoveMode.ReCrop
        End If
    End Sub

#End Region

#Region "吸附色......."
    ''' <summary>
    ''' Set by MouseDown in pick-up mode. CleanPIC refuses to start while it still equals Nothing.
    ''' </summary>
    Private m_clrPickUp As System.Drawing.Color = Nothing
    Public Sub PickUpColor()
        Me.CurMouseMoveMode = MouseMoveMode.PickUpColor
        MyBase.MousePointer = enumMousePointer.PicMPCross
    End Sub
#End Region

#Region "去污......."
    Public Sub CleanPIC()
        If m_clrPickUp = Nothing Then
            MessageShow.ShowMsg("请先拾取颜色!", MessageShow.MsgStyle.Msg_IconInfo)
            Exit Sub
        End If
        Me.CurMouseMoveMode = MouseMoveMode.CleanPIC
        MyBase.MousePointer = enumMousePointer.PicMPOpenHand
    End Sub

#End Region

#Region "图片拖动......."
    ''' <summary>
    ''' When False, the drag overrides below pass straight to the base class.
    ''' </summary>
    Private m_bAllowDrag As Boolean = True
    Private m_pDragBoxFromMouseDown As Rectangle
    Public Property AllowDrag() As Boolean
        Get
            Return m_bAllowDrag
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDrag = Value
        End Set
    End Property

    Public Sub DragPic()
        Me.CurMouseMoveMode = MouseMoveMode.Drag
        MyBase.MousePointer = enumMousePointer.PicMPHand
    End Sub

    ''' <summary>
    ''' While dragging is allowed, the default drag cursors are replaced. A Move effect tries to
    ''' load 3dwarro.cur, a relative path resolved against the current directory, and falls back to
    ''' SizeAll if loading fails. Every other effect shows the No cursor.
    ''' </summary>
    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)

        If m_bAllowDrag Then
            gfbevent.UseDefaultCursors = False

            Dim c As Cursor = Cursors.No

            If (gfbevent.Effect = DragDropEffects.Move) Then

                Try
                    c = New Cursor("3dwarro.cur")
                Catch fe As Exception
                    c = Cursors.SizeAll
                End Try
            End If
            System.Windows.Forms.Cursor.Current = c

        Else
            MyBase.OnGiveFeedback(gfbevent)
        End If
    End Sub

    Private m_pScreenOffset As Point
    ''' <summary>
    ''' Cancels the drag once the pointer, shifted by the working-area origin recorded when the drag
    ''' began, leaves the parent form's DesktopBounds.
    ''' </summary>
    Protected Overrides Sub OnQueryContinueDrag(ByVal qcdevent As System.Windows.Forms.QueryContinueDragEventArgs)
        If m_bAllowDrag Then
            Dim parentForm As Form = Me.FindForm()

            If MousePosition.X - m_pScreenOffset.X < _
                parentForm.DesktopBounds.Left OrElse MousePosition.X - _
                m_pScreenOffset.X > parentForm.DesktopBounds.Right OrElse _
                MousePosition.Y - m_pScreenOffset.Y < parentForm.DesktopBounds.Top _
                OrElse MousePosition.Y - m_pScreenOffset.Y > parentForm.DesktopBounds.Bottom Then
                qcdevent.Action = DragAction.Cancel
            End If
        Else
            MyBase.OnQueryContinueDrag(qcdevent)
        End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Clears any selection outline and returns to no mode with the default pointer.
    ''' </summary>
    Public Sub CancelEdit()
        ClearClipPolygon()
        CurMouseMoveMode = MouseMoveMode.None
        MyBase.MousePointer = enumMousePointer.PicMPDefault
    End Sub


    ''' <summary>
    ''' 时间:2009-07-20 11:31
    ''' </summary>
    ''' 快捷键: 
    ''' |上一张  ↑ ← PageUp
    ''' |下一张  ↓ → PageDown Enter
    ''' |放大   +
    ''' |缩小   -
    ''' <param name="KeyCode"></param>
    ''' <remarks></remarks>
    Public Sub BrowShortCut(ByVal KeyCode As Short)
        ' KeyCode is compared with the Keys values. Add and Subtract are the numeric keypad plus
        ' and minus keys, and paging past either end just returns False from GotoPage.
        Select Case KeyCode
            Case Keys.Up, Keys.Left, Keys.PageUp
                GotoPrePage()
            Case Keys.Down, Keys.Right, Keys.PageDown, Keys.Enter
                GotoNextPage()
            Case Keys.Add
                ZoomIn()
            Case Keys.Subtract
                ZoomOut()
            Case Else
        End Select
    End Sub

#Region "LIS打印......."

    ''' <summary>
    ''' Holds the compacted file that DeleteCurPage writes and then copies back. It is also deleted
    ''' on dispose.
    ''' </summary>
    Dim m_strCompactFileName As String = Application.StartupPath & "\compactfile"

#End Region

#Region "现化1.1......."


    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            Return Me.PageNbr = 1
        End Get
    End Property

    ''' <summary>
    ''' With nothing loaded GetPageCount returns -1, so this is False and LastError is set as a side
    ''' effect.
    ''' </summary>
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            Return PageNbr = GetPageCount()
        End Get
    End Property

#End Region

End Class
