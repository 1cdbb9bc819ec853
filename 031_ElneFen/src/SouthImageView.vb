' A Windows Forms viewer control built on the imaging control that adds page navigation, printing,
' TWAIN scanning, and cropping and deskewing driven by annotation shapes. Each opened or scanned
' image is copied into a working TIFF in the application folder. Saves, crops, page deletes,
' inserts and scans all edit that working file, and a save copies it back to the target. The
' NotateXpress layer holds the user's rectangle or line, and its event handler records the chosen
' item's sequence number for CutSave and CorrectSave to read. The tool methods set
' m_MouseMoveMode, which decides what the mouse handlers do; OpenFiles switches paging to step
' through a list of separate files.
Option Strict Off
Option Explicit On

Imports PegasusImaging.WinForms.ImagXpress7
Imports PegasusImaging.WinForms.TwainPro4
Imports PegasusImaging.WinForms.PrintPro3
Imports PegasusImaging.WinForms.NotateXpress7

Partial Public Class SouthImageView
    Inherits PICImagXpress

    ''' <summary>
    ''' Decides what a left-button move does in the move handler and what a right-button release
    ''' does in the up handler; the tool methods set it through CurMouseMoveMode.
    ''' </summary>
    Public Enum MouseMoveMode
        None = 0
        Pan = 1
        Drag = 2
        Crop = 3
        ReCrop = 4
        CropSelectOK = 5
        CropReadySave = 6
        PickUpColor = 7
        CleanPIC = 8
        CorrectPIC = 9
        ' Names 028's designers give the starting mode.
        Normal = None
        操作 = None
    End Enum
    ''' <summary>
    ''' Starts as None, the enum's zero value, so a fresh control runs no tool until a tool method
    ''' is called.
    ''' </summary>
    Private m_MouseMoveMode As MouseMoveMode

    ''' <summary>
    ''' Declared WithEvents so the PostScan handler at the end of the class receives each scanned
    ''' page. Assigning PicScanner after construction replaces the instance the constructor made,
    ''' and the handler then follows the new instance.
    ''' </summary>
    Private WithEvents m_picScanner As PICTwainPro
    Public WriteOnly Property PicScanner() As PICTwainPro
        Set(ByVal Value As PICTwainPro)
            m_picScanner = Value
        End Set
    End Property
    ''' <summary>
    ''' SetPrinter loads the INI settings into this component before each print or preview, and
    ''' SetCurPrinter hands it to the settings dialog.
    ''' </summary>
    Private m_picPrinter As PICPrintPro
    Public WriteOnly Property PicPrinter() As PICPrintPro
        Set(ByVal Value As PICPrintPro)
            m_picPrinter = Value
        End Set
    End Property
    Public Property CurMouseMoveMode() As MouseMoveMode
        Get
            Return m_MouseMoveMode
        End Get
        Set(ByVal Value As MouseMoveMode)
            m_MouseMoveMode = Value
        End Set
    End Property

    ''' <summary>
    ''' The annotation component is attached to this control's window. Its single layer holds the
    ''' crop rectangle or the deskew line.
    ''' </summary>
    Private WithEvents MyNotate As PICNotateXpress
    ''' <summary>
    ''' Layer id returned by CreateLayer. Zero means no layer exists yet, which is how OpenFile
    ''' chooses between creating a layer and reusing this one.
    ''' </summary>
    Private m_iCurLayer As Integer
    ''' <summary>
    ''' Sequence number of the annotation item last released on, or 0 when the release hit no item;
    ''' CutSave and CorrectSave read the shape through it.
    ''' </summary>
    Private m_iSeqNum As Integer
    ''' <summary>
    ''' When True, a press on an annotation item makes it selectable and switches to the select
    ''' tool; when False, the press clears m_iSeqNum.
    ''' </summary>
    Private m_bAutoSelect As Boolean = True
    Private m_bUpdateMoved As Boolean = True
    Private m_selectedTool As annotationTOOL

    ''' <summary>
    ''' Methods that fail return False and leave their message here. A cancelled file dialog leaves
    ''' it empty, so callers can tell a cancel from an error.
    ''' </summary>
    Private m_strLastError As String
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    ''' <summary>
    ''' When False, CutSave calls CutPIC again, which clears the layer and re-arms the rectangle
    ''' tool for the next crop. The constructor sets it True.
    ''' </summary>
    Private m_bKeepCurLayer As Boolean
    Public Property KeepCurLayer() As Boolean
        Get
            Return m_bKeepCurLayer
        End Get
        Set(ByVal Value As Boolean)
            m_bKeepCurLayer = Value
        End Set
    End Property
    ''' <summary>
    ''' Read only by SaveRotate, which saves after a rotation only when this is set.
    ''' </summary>
    Private m_bSaveAfterRotate As Boolean
    Public Property SaveAfterRotate() As Boolean
        Get
            Return m_bSaveAfterRotate
        End Get
        Set(ByVal Value As Boolean)
            m_bSaveAfterRotate = Value
        End Set
    End Property

    ''' <summary>
    ''' Working copy of the open image, which every edit changes; the original file changes only
    ''' when a save copies this file over it.
    ''' </summary>
    Private m_strTempFileName As String = Application.StartupPath & "\ScanTmp.tif"
    ''' <summary>
    ''' Single-page scratch file used for a page that is being inserted or replaced.
    ''' </summary>
    Private m_strInsFileName As String = Application.StartupPath & "\InsImp.tif"
    ''' <summary>
    ''' Receives the cropped page before it is put in place of the current page.
    ''' </summary>
    Private m_strClipFileName As String = Application.StartupPath & "\ClipTmp.tif"
    ''' <summary>
    ''' INI file in the user's documents folder that SetPrinter reads.
    ''' </summary>
    Private m_strPrintSetFile As String = System.String.Format("{0}\RaldaRel\DalteTia\SysParamSet.ini", My.Computer.FileSystem.SpecialDirectories.MyDocuments)

    ''' <summary>
    ''' Builds the scanner and printer components, puts the printer in millimetres, and attaches the
    ''' annotation component to this window. The mouse-down handler is added here with AddHandler
    ''' rather than through a Handles clause.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Neither field has an initializer, so both tests are true during construction and the
        ' constructor always creates both components.
        If m_picScanner Is Nothing Then
            m_picScanner = New PICTwainPro
        End If
        With Me
            .ScrollBars = enumScrollBars.Both
            .UndoEnabled = True
            .MenuSetEnabled(enumMenu.Edit, enumIXTool.Undo, False)
        End With

        If m_picPrinter Is Nothing Then
            m_picPrinter = New PICPrintPro
        End If
        With m_picPrinter
            ' Millimetres make the INI margins and the ScaleWidth and ScaleHeight that
            ' SetCurPicture reads all use the same unit.
            .ScaleMode = PegasusImaging.WinForms.PrintPro3.peScaleMode.peMillimeter
            .UseDefaultPrinter = False
        End With

        MyNotate = New PICNotateXpress
        With MyNotate
            ' Binding the annotation component to this control's window handle makes its shapes
            ' draw over the image and receive its mouse input.
            .SetClientWindow(Me.hWnd)
            .DefaultHighlightFill = True
            .DefaultFillColor = System.Drawing.Color.Transparent
        End With
        m_bKeepCurLayer = True

        AddHandler Me.MouseDowndotNet, AddressOf SouthImageViewer_MouseDowndotNet
    End Sub

    ''' <summary>
    ''' Sets the parent window that the TWAIN component's dialogs open over.
    ''' </summary>
    Public WriteOnly Property ScanHandle() As Integer
        Set(ByVal Value As Integer)
            m_picScanner.hParentWnd = Value
        End Set
    End Property

    ''' <summary>
    ''' Key names in the print settings INI. SetPrinter reads the ones it uses from the PrintSet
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
    ''' Copies the saved print settings from the INI into the printer component. It returns False
    ''' with LastError set when no valid printer index is stored or when a read or assignment
    ''' throws. With Option Strict Off, string values are converted implicitly to each property's
    ''' type.
    ''' </summary>
    Private Function SetPrinter() As Boolean
        Try
            Dim strTemp As String

            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, AUTOMAGIN)
            ' AutoMargin "1" lets the component choose margins. Any other value, including a
            ' missing key, turns it off and applies whichever left, bottom and top values are
            ' numeric.
            If strTemp = "1" Then
                m_picPrinter.AutoMargin = True
            Else
                m_picPrinter.AutoMargin = False

                strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, LEFTMARGIN)
                ' A blank or non-numeric margin leaves the component's current value in place.
                If strTemp <> String.Empty AndAlso IsNumeric(strTemp) Then
                    m_picPrinter.Lmargin = strTemp
                End If
                strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, DOWNMARGIN)
                If strTemp <> String.Empty AndAlso IsNumeric(strTemp) Then
                    m_picPrinter.BMargin = strTemp
                End If
                strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, UPMARGIN)
                If strTemp <> String.Empty AndAlso IsNumeric(strTemp) Then
                    m_picPrinter.TMargin = strTemp
                End If
            End If
            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTER)
            ' The stored index counts from zero and SelectPrinter counts from one. With three
            ' printers, "2" passes the test and selects printer 3, while "3" fails and reports
            ' that no printer has been chosen.
            If strTemp <> String.Empty AndAlso IsNumeric(strTemp) AndAlso strTemp < m_picPrinter.NumPrinters Then
                m_picPrinter.SelectPrinter(CInt(strTemp) + 1)
            Else
                m_strLastError = "请先选择打印机!"
                Return False
            End If

            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PAGESIZE)
            ' Page size, colour and quality are assigned as stored. A value that will not convert
            ' throws, and the Catch below turns that into a False result.
            If strTemp <> String.Empty Then m_picPrinter.PaperSize = strTemp
            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, COLOR)
            If strTemp <> String.Empty Then m_picPrinter.ColorMode = strTemp
            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, QUALITY)
            If strTemp <> String.Empty Then m_picPrinter.PrintQuality = strTemp
            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, PRINTSCALE)
            ' The scale is a factor of at most 10 that becomes a percentage: "1.5" sets Zoom to
            ' 150, while "12" is ignored and leaves the current zoom.
            If strTemp <> String.Empty AndAlso IsNumeric(strTemp) AndAlso strTemp <= 10 Then m_picPrinter.Zoom = 100 * strTemp
            strTemp = DalteTia.FileLib.GetIniKey(m_strPrintSetFile, PRINTSET, ORIENTATION)
            If strTemp <> String.Empty AndAlso IsNumeric(strTemp) Then m_picPrinter.Orientation = strTemp

            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prints the current page. It applies the INI settings, then checks PrintError once before
    ''' printing and once after EndPrintDoc, so the two messages tell a setup error from a printing
    ''' error.
    ''' </summary>
    Public Function PrintCurFile() As Boolean
        If Me.Picture Is Nothing Then
            m_strLastError = "当前视图内图片为空!"
            Return False
        End If

        Try
            If SetPrinter() = False Then Return False

            Dim ierr As Integer
            ierr = m_picPrinter.PrintError
            If ierr = 0 Then
                m_picPrinter.PrintPreviewOnly = False
                m_picPrinter.StartPrintDoc()
                ' SetCurPicture must run between StartPrintDoc and EndPrintDoc, because it draws
                ' onto the page that this pair opens and closes.
                SetCurPicture()
                m_picPrinter.EndPrintDoc()

                ierr = m_picPrinter.PrintError
                If ierr = 0 Then Return True

                m_strLastError = "打印出错，错误代码为：" & CStr(ierr)
                Return False
            End If
            m_strLastError = "打印设置出错，错误代码为：" & CStr(ierr)
            Return False
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Opens the print settings dialog on the shared printer component and disposes the dialog once
    ''' it closes.
    ''' </summary>
    Public Function SetCurPrinter() As Boolean
        Dim frm As New frm打印设置
        frm.PicPrinter = m_picPrinter
        frm.ShowDialog(Me)
        frm.Dispose()
    End Function
    ''' <summary>
    ''' Draws the view's picture at the left and top margins. The frame is the page width minus the
    ''' left margin, and the page height minus the top and bottom margins. For example, a 210 mm
    ''' wide page with a 10 mm left margin gives a 200 mm wide frame.
    ''' </summary>
    Private Sub SetCurPicture()
        Dim fLpos As Single
        Dim fTpos As Single
        Dim Fwidth As Single
        Dim Fheight As Single

        fLpos = m_picPrinter.Lmargin
        fTpos = m_picPrinter.TMargin
        m_picPrinter.Picture = Me.Picture
        Fwidth = m_picPrinter.ScaleWidth - m_picPrinter.Lmargin
        Fheight = m_picPrinter.ScaleHeight - m_picPrinter.TMargin - m_picPrinter.BMargin
        m_picPrinter.PrintPicture(fLpos, fTpos, Fwidth, Fheight, 0.0, 0.0, 0.0, 0.0, True)
    End Sub

    ''' <summary>
    ''' Renders the current page into the printer's preview picture instead of printing it. The
    ''' result is shown full screen in a temporary form holding a new viewer, fitted without
    ''' stretching.
    ''' </summary>
    Public Function PrintPreview() As Boolean
        If Me.Picture Is Nothing Then
            m_strLastError = "当前视图内图片为空!"
            Return False
        End If

        Try
            If SetPrinter() = False Then Return False

            Dim ierr As Integer
            ierr = m_picPrinter.PrintError
            If ierr = 0 Then
                m_picPrinter.PrintPreviewOnly = True
                m_picPrinter.StartPrintPreview()

                SetCurPicture()

                ' PageNbr picks which preview page the component renders, matching the page that
                ' SetCurPicture drew.
                m_picPrinter.GetPrintPreview(PageNbr)
                m_picPrinter.EndPrintPreview()

                If ierr = 0 Then
                    Dim frm As New Form
                    Dim ixNew As New PICImagXpress
                    With frm
                        .Text = "打印预览窗口"
                        .WindowState = FormWindowState.Maximized
                        .Controls.Add(ixNew)
                    End With
                    With ixNew
                        .Dock = DockStyle.Fill
                        .Picture = m_picPrinter.PrintPreviewPicture
                        .ZoomToFit(enumZoomFit.NoStretchTile)
                    End With
                    frm.ShowDialog(Me)
                    frm.Dispose()
                    Return True
                End If
                m_strLastError = "打印预览出错，错误代码为：" & CStr(ierr)
                Return False
            End If
            m_strLastError = "打印预览设置出错，错误代码为：" & CStr(ierr)
            Return False
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Unlocks the imaging, scanning and printing components with registration arguments. It is
    ''' Shared, so it can run before any viewer exists.
    ''' </summary>
    Public Shared Sub Login()
        UnlockPICImagXpress.PS_Unlock(228946053, 871169534, 1680494503, 41734)
        UnlockPICTwainPro.PS_Unlock(228946053, 871169534, 1680494503, 41734)
        UnlockPICPrintPro.PS_Unlock(228946053, 871169534, 1680494503, 41734)
    End Sub

    ''' <summary>
    ''' File filter used by the open and save dialogs. Its setter also picks the save type through
    ''' SetSaveInfo.
    ''' </summary>
    Private m_strFilterExtend As String = "*.tif"
    Public Property FilterExtend() As String
        Get
            Return m_strFilterExtend
        End Get
        Set(ByVal Value As String)
            ' A bare extension gets the wildcard prefix, so "jpg" becomes "*.jpg".
            If Not Value.StartsWith("*.") Then Value = String.Format("*.{0}", Value)
            m_strFilterExtend = Value
            SetSaveInfo()
        End Set
    End Property
    Private m_strCurFileName As String
    ''' <summary>
    ''' Setting a non-empty name opens that file at once; setting empty only clears the name. The
    ''' mouse handlers do nothing while this name is empty.
    ''' </summary>
    Public Property CurFileName() As String
        Get
            Return m_strCurFileName
        End Get
        Set(ByVal Value As String)
            m_strCurFileName = Value

            If Value <> String.Empty Then OpenFile(Value)
        End Set
    End Property

    Private Const FileTitle As String = "图片文件"
    ''' <summary>
    ''' Asks the user for a file with the current filter. An empty path from the picker makes the
    ''' overload below fail with the empty-name message.
    ''' </summary>
    Public Function OpenFile() As Boolean
        Dim path As String
        path = UICommon.LocalSel.SelectFile(FileTitle, m_strFilterExtend, "")
        Return OpenFile(path)
    End Function
    ''' <summary>
    ''' Loads a file by copying it into the working file and showing that copy, so later edits never
    ''' reach the original until a save. It also ensures that the annotation layer exists and that
    ''' its toolbar is hidden.
    ''' </summary>
    Public Function OpenFile(ByVal strFileName As String) As Boolean
        If String.IsNullOrEmpty(strFileName) Then
            m_strLastError = "文件名为空!"
            Return False
        End If

        ' The name is recorded before the existence check, so a missing file still becomes
        ' CurFileName.
        m_strCurFileName = strFileName
        If Not DalteTia.FileLib.IsFileExists(strFileName, DalteTia.FileLib.路径判断条件.文件) Then
            m_strLastError = "指定文件不存在!"
            Return False
        End If

        ' The filter becomes "*" plus the extension the file library returns. Through
        ' FilterExtend's setter this chooses TIFF or JPEG for later saves of this image.
        FilterExtend = "*" & DalteTia.FileLib.GetPathProperty(strFileName, DalteTia.FileLib.路径属性.文件扩展名)
        ' The old working file is deleted before the copy so that the new copy fully replaces it.
        DalteTia.FileLib.DeleteFile(m_strTempFileName)
        DalteTia.FileLib.CopyFile(strFileName, m_strTempFileName, True)
        FileName = m_strTempFileName
        ' Showing page 1 also reloads the working file. In list mode PageCount is the number of
        ' files, which is always above zero once OpenFiles has run.
        If PageCount > 0 Then GotoPage(1)
        FitView()

        ' The first open creates the layer; later opens make the same layer current again so its
        ' id stays valid.
        If m_iCurLayer = 0 Then
            m_iCurLayer = MyNotate.CreateLayer()
        Else
            MyNotate.SetCurrentLayer(m_iCurLayer)
        End If
        MyNotate.ToolbarSetVisible(m_iCurLayer, False)
        Return True
    End Function

    ''' <summary>
    ''' DeleteCurPage compacts the edited file into this path and then copies the result back.
    ''' </summary>
    Private m_strCompactFileName As String = Application.StartupPath & "\compactfile"
    ''' <summary>
    ''' List mode, set by OpenFiles: the page members step through m_strFiles instead of the pages
    ''' of one file. Nothing in this file sets it back to False.
    ''' </summary>
    Private m_bList As Boolean = False
    Private m_strFiles() As String
    Private m_iCount As Integer = 0
    Private m_iCurIndex As Integer = 0
    ''' <summary>
    ''' One-based position shown to the user: the file index in list mode, otherwise the page within
    ''' the loaded file.
    ''' </summary>
    Public ReadOnly Property PageNbr2() As Integer
        Get
            If m_bList Then Return m_iCurIndex + 1
            Return PageNbr
        End Get
    End Property
    ''' <summary>
    ''' Enters list mode and opens the first file. strFiles must hold at least one name, because
    ''' element 0 is opened at once.
    ''' </summary>
    Public Function OpenFiles(ByVal strFiles() As String) As Boolean
        m_bList = True
        m_iCount = strFiles.Length
        m_strFiles = strFiles
        m_iCurIndex = 0
        Return OpenFile(m_strFiles(0))
    End Function

    ''' <summary>
    ''' Points both the process and the view image ids at a fresh unique id before closing the old
    ''' image, so the control never refers to a closed image. It then clears the file name, which
    ''' idles the mouse tools. Exceptions are swallowed.
    ''' </summary>
    Public Function CloseCurFile() As Boolean
        Try
            If Not Picture Is Nothing Then
                Dim curPID As Integer
                curPID = Me.ProcessImageID
                Dim uid As Integer = GetUniqueImageID()
                Me.ProcessImageID = uid
                Me.ViewImageID = uid
                CloseImage(curPID)
                Me.PageNbr = 1
                Me.Refresh()
                m_strCurFileName = String.Empty
            End If
        Catch exc As Exception
        End Try
    End Function
    ''' <summary>
    ''' The image is written to the temp working file and then copied to the target, so the temp
    ''' file keeps matching what was saved. A TIFF keeps every page: the image is saved alone and
    ''' put in place of the current page of the temp file. A JPEG holds the image only.
    ''' </summary>
    Public Function SaveCurFile(ByVal strFileName As String) As Boolean
        Try
            With Me
                ' SetSaveInfo runs first so the save type follows the current FilterExtend.
                SetSaveInfo()
                .SaveFileName = m_strTempFileName
                If .SaveFileType = enumSaveFileType.Tiff Then .SaveFileName = m_strInsFileName
                .SaveFile()
                ' For a TIFF, the single saved page takes the place of the current page in the
                ' working file, which then still holds every page.
                If .SaveFileType = enumSaveFileType.Tiff Then ReplaceCurPageFile(m_strInsFileName, m_strTempFileName)
            End With
            If Not DalteTia.FileLib.CopyFile(m_strTempFileName, strFileName, True) Then
                m_strLastError = DalteTia.FileLib.LastError
                Return False
            End If

            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With no current name this falls back to the Save As dialog; otherwise it overwrites the file
    ''' that was opened.
    ''' </summary>
    Public Function SaveCurFile() As Boolean
        Try
            If m_strCurFileName = String.Empty Then
                Return SaveCurFileAs()
            Else
                Return SaveCurFile(m_strCurFileName)
            End If
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    Public Function SaveCurFileAs() As Boolean
        Dim path As String

        path = UICommon.LocalSel.SaveFile(FileTitle, m_strFilterExtend)

        ' An empty path means the dialog was cancelled. LastError is cleared so callers do not
        ' show a stale message.
        If path = String.Empty Then
            m_strLastError = String.Empty
            Return False
        End If

        Try
            Return SaveCurFile(path)
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes the current page from the loaded file, compacts it through the compact file, and
    ''' copies the result back. It then shows a neighbouring page, using the page count taken before
    ''' the delete. For example, with 5 pages, deleting page 5 shows page 4, and deleting page 3
    ''' shows the former page 4 as the new page 3.
    ''' </summary>
    Public Function DeleteCurPage() As Boolean
        Try
            Dim cur As Integer
            Dim count As Integer

            cur = Me.PageNbr
            count = Me.PageCount

            DeletePage(FileName, cur)

            CompactFile(Me.FileName, m_strCompactFileName)

            DalteTia.FileLib.CopyFile(m_strCompactFileName, FileName, True)

            If cur = 1 Then
                ' Deleting the only page leaves nothing to show, so the loaded file name is
                ' cleared.
                If count = 1 Then
                    FileName = String.Empty
                Else
                    GotoPage(1)
                End If
            Else
                If cur = count Then
                    GotoPage(cur - 1)
                Else
                    GotoPage(cur)
                End If
            End If
            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Inserts a file's image as the page after the current one and shows it; for example, from
    ''' page 2 the insert becomes page 3. An empty name opens a picker, and a cancelled picker
    ''' returns False with an empty LastError.
    ''' </summary>
    Public Function InsertInCurPage(ByVal strFileName As String) As Boolean
        Try
            If strFileName = String.Empty Then strFileName = UICommon.LocalSel.SelectFile(FileTitle, m_strFilterExtend, String.Empty)
            If strFileName = String.Empty Then
                m_strLastError = ""
                Return False
            End If

            Dim iCurPage As Integer
            iCurPage = Me.PageNbr

            InsertPage(strFileName, Me.FileName, iCurPage + 1)
            GotoPage(iCurPage + 1)
            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    Public Function InsertInCurPage() As Boolean
        Return InsertInCurPage(String.Empty)
    End Function
    ''' <summary>
    ''' Puts a single-page file in place of the current page of strDes and reloads strDes. When
    ''' there is one page, the file is simply copied over. Otherwise DeleteCurPage removes the page
    ''' from the loaded file and the new page is inserted at the same position. Every caller in the
    ''' class passes the working file as strDes, and that is also the loaded file that DeleteCurPage
    ''' edits.
    ''' </summary>
    Private Sub ReplaceCurPageFile(ByVal strSrc As String, ByVal strDes As String)
        Dim iCurPage As Integer
        iCurPage = Me.PageNbr

        If PageCount = 1 Then
            DalteTia.FileLib.CopyFile(strSrc, strDes, True)
            GotoPage(1)
        Else
            DeleteCurPage()
            InsertPage(strSrc, strDes, iCurPage)
            GotoPage(iCurPage)
        End If
        FileName = strDes
        Me.Refresh()
    End Sub

    Private Sub SetSaveInfo()
        With Me
            ' Only "*.TIF", compared case-insensitively, saves as TIFF. Every other filter,
            ' including "*.tiff" and "*.png", saves as cosited JPEG.
            Select Case m_strFilterExtend.ToUpper
                Case "*.TIF"
                    .SaveFileType = enumSaveFileType.Tiff
                Case "*.JPG"
                    .SaveFileType = enumSaveFileType.JPEG
                    .SaveJPEGCosited = True
                Case Else
                    .SaveFileType = enumSaveFileType.JPEG
                    .SaveJPEGCosited = True
            End Select
        End With
    End Sub

    Public Sub ZoomIn()
        ' Each step multiplies the zoom factor by 1.25, and ZoomOut multiplies by 0.8, so one step
        ' out undoes one step in: 1.0 goes to 1.25 and back to 1.0.
        Zoom(1.25 * IPZoomF)
    End Sub
    Public Sub ZoomOut()
        Zoom(0.8 * IPZoomF)
    End Sub
    ''' <summary>
    ''' Returns to actual size, a zoom factor of 1.
    ''' </summary>
    Public Sub OrgZoom()
        Zoom(1)
    End Sub
    ''' <summary>
    ''' Zoom factor recorded by the last FitView; the mouse wheel does not zoom out below it.
    ''' </summary>
    Private m_sgnFitSize As Single
    Public Sub FitView()
        If Picture Is Nothing = False Then
            ZoomToFit(enumZoomFit.NoStretchTile)
            m_sgnFitSize = IPZoomF
        End If
    End Sub
    Public Sub FitHeightView()
        If Picture Is Nothing = False Then
            ZoomToFit(enumZoomFit.HeightFitTile)
        End If
    End Sub
    Public Sub FitWidthView()
        If Picture Is Nothing = False Then
            ZoomToFit(enumZoomFit.WidthFitTile)
        End If
    End Sub

    ''' <summary>
    ''' When True, CutSave saves the file as soon as a crop is applied.
    ''' </summary>
    Private m_bCutAutoSave As Boolean = False
    Public Property CutAutoSave() As Boolean
        Get
            Return m_bCutAutoSave
        End Get
        Set(ByVal Value As Boolean)
            m_bCutAutoSave = Value
        End Set
    End Property
    ''' <summary>
    ''' Enables drag mode and the custom drag cursors. When False, a click on the image pages back
    ''' or forward instead.
    ''' </summary>
    Private m_bAllowDrag As Boolean = True
    Public Property AllowDrag() As Boolean
        Get
            Return m_bAllowDrag
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDrag = Value
        End Set
    End Property
    Private m_bAllowEdit As Boolean = False
    Public Property AllowEdit() As Boolean
        Get
            Return m_bAllowEdit
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowEdit = Value
        End Set
    End Property

    ''' <summary>
    ''' Enters crop mode: clears any shapes on the layer so the new rectangle is the only item, then
    ''' selects the rectangle tool. CutSave applies the crop.
    ''' </summary>
    Public Sub CutPIC()
        CurMouseMoveMode = MouseMoveMode.Crop

        If m_iCurLayer > 0 Then MyNotate.PrgDeleteAll(m_iCurLayer)
        Me.MousePointer = CType(35, enumMousePointer)
        MyNotate.ToolbarSetTool(MyNotate.CurrentLayer, annotationTOOL.ANT_RECT)
    End Sub
    ''' <summary>
    ''' Crops the current page to the rectangle the user drew. It reloads the loaded file with
    ''' load-time cropping, saves that single page to the clip file, and puts it in place of the
    ''' current page of the working file. For example, a rectangle with left 10 and right 110 gives
    ''' a width of 100.
    ''' </summary>
    Public Sub CutSave()
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        Dim top As Integer
        Dim bottom As Integer
        Dim left As Integer
        Dim right As Integer

        MyNotate.PrgGetItemRect(m_iCurLayer, m_iSeqNum, left, top, right, bottom)

        With Me
            .LoadCropEnabled = True
            .LoadCropX = left
            .LoadCropY = top
            .LoadCropWidth = right - left
            .LoadCropHeight = bottom - top
            ' Assigning FileName to itself reloads the image so that the crop settings above take
            ' effect.
            .FileName = .FileName

            .SetSaveInfo()
            .SaveMultiPage = False
            .SaveFileName = m_strClipFileName
            .SaveFile()
            ' Cropping is turned off again so that later loads show the full image.
            .LoadCropEnabled = False

            ReplaceCurPageFile(m_strClipFileName, m_strTempFileName)

            If m_bCutAutoSave Then SaveCurFile()
        End With

        If m_bKeepCurLayer = False Then CutPIC()
    End Sub

    ''' <summary>
    ''' Enters deskew mode: clears the layer and selects the line tool, so the user draws a line
    ''' along an edge that should be level.
    ''' </summary>
    Public Function CorrectPIC() As Boolean
        CurMouseMoveMode = MouseMoveMode.CorrectPIC

        If m_iCurLayer > 0 Then MyNotate.PrgDeleteAll(m_iCurLayer)
        Me.MousePointer = CType(36, enumMousePointer)
        MyNotate.ToolbarSetTool(MyNotate.CurrentLayer, annotationTOOL.ANT_LINE)
    End Function
    ''' <summary>
    ''' Rotates the image by the angle of the drawn line, but only when the selected item has
    ''' exactly two points. The angle is the arctangent of the slope in degrees: a line from (0,0)
    ''' to (100,10) gives about 5.71, and a vertical line gives 90.
    ''' </summary>
    Public Sub CorrectSave()
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        If MyNotate.PrgGetItemNumPoints(m_iCurLayer, m_iSeqNum) = 2 Then
            Dim angle As Double
            Dim x1 As Integer
            Dim x2 As Integer
            Dim y1 As Integer
            Dim y2 As Integer

            MyNotate.PrgGetItemPoint(m_iCurLayer, m_iSeqNum, 0, x1, y1)
            MyNotate.PrgGetItemPoint(m_iCurLayer, m_iSeqNum, 1, x2, y2)

            angle = Double.Epsilon
            If x1 = x2 Then
                angle = 90
            Else
                angle = System.Math.Atan((y2 - y1) / (x2 - x1)) * 180 / System.Math.PI
            End If

            RotatePIC(angle)
        End If
    End Sub

    ''' <summary>
    ''' An empty Color means no colour has been picked yet, and CleanPIC refuses to start until one
    ''' has.
    ''' </summary>
    Private m_clrPickUp As Color = New Color
    ''' <summary>
    ''' Turns off the annotation tool and enters pick-up mode; the next left press stores the colour
    ''' under the pointer.
    ''' </summary>
    Public Sub PickUpColor()
        ClearTool()
        CurMouseMoveMode = MouseMoveMode.PickUpColor
        Me.MousePointer = enumMousePointer.Cross
    End Sub
    ''' <summary>
    ''' Enters clean mode, in which a left-button drag paints small blocks in the picked colour
    ''' through CleanDirty.
    ''' </summary>
    Public Sub CleanPIC()
        If m_clrPickUp = New Color Then
            DalteTia.MessageShow.ShowMsg("请先拾取颜色!", DalteTia.MessageShow.MsgStyle.Warning)
            Return
        End If

        ClearTool()
        CurMouseMoveMode = MouseMoveMode.CleanPIC
        Me.MousePointer = enumMousePointer.ArrowHourglass
    End Sub

    ''' <summary>
    ''' Enters drag mode; a left-button move then starts a drag-and-drop of the current file name,
    ''' if AllowDrag is set.
    ''' </summary>
    Public Sub DragPic()
        ClearTool()
        CurMouseMoveMode = MouseMoveMode.Drag
        Me.MousePointer = CType(43, enumMousePointer)
    End Sub
    ''' <summary>
    ''' Returns to no tool with the default pointer.
    ''' </summary>
    Public Sub CancelEdit()
        ClearTool()
        CurMouseMoveMode = MouseMoveMode.None
        Me.MousePointer = enumMousePointer.Default
    End Sub

    ''' <summary>
    ''' Only rotates the displayed image; SaveRotate writes it out when SaveAfterRotate is set.
    ''' </summary>
    Public Function RotatePIC(ByVal angle As Double) As Boolean
        Rotate(angle)
        Return True
    End Function
    Public Function SaveRotate() As Boolean
        If m_bSaveAfterRotate Then SaveCurFile()
    End Function

    ''' <summary>
    ''' Turns a raw pixel value into a Color according to the bit depth. At 1, 4 and 8 bits the
    ''' value is a palette index that is looked up first; at 16 and 24 bits it is used as RGB. Any
    ''' other depth gives the empty Color, which CleanPIC treats as nothing picked.
    ''' </summary>
    Private Function GetColor(ByVal lClr As Long) As Color
        Select Case Me.IBPP
            Case 0
                Return New Color
            Case 1, 4, 8
                Return DalteTia.CommonFun.GetColorFromRGB(Me.DIBGetPalIndex(lClr))
            Case 16, 24
                Return DalteTia.CommonFun.GetColorFromRGB(lClr)
            Case Else
                Return New Color
        End Select
    End Function

    ''' <summary>
    ''' Paints a 6 by 6 block, because both loop bounds are inclusive, starting at the pixel the
    ''' control reports under the pointer. A position of (100,50) covers x 100 to 105 and y 50 to
    ''' 55. DIBUpdate then shows the change.
    ''' </summary>
    Private Sub CleanDirty()
        Dim x As Integer
        Dim y As Integer
        Dim xbegin As Integer
        Dim ybegin As Integer
        Dim xend As Integer
        Dim yend As Integer

        xbegin = Me.DIBXPos
        ybegin = Me.DIBYPos
        xend = xbegin + 5
        yend = ybegin + 5
        For x = xbegin To xend
            For y = ybegin To yend
                Me.DIBSetPixel(x, y, m_clrPickUp)
            Next y
        Next x
        Me.DIBUpdate()
    End Sub

    Private Sub ClearTool()
        MyNotate.ToolbarSetTool(MyNotate.CurrentLayer, annotationTOOL.ANT_NONE)
    End Sub
    ''' <summary>
    ''' While dragging with AllowDrag set, this shows its own cursors. A Move effect loads
    ''' "3dwarro.cur" from the working directory, falling back to SizeAll if that fails; any other
    ''' effect shows the No cursor.
    ''' </summary>
    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)
        If m_bAllowDrag Then
            Dim csr As System.Windows.Forms.Cursor = System.Windows.Forms.Cursors.No

            gfbevent.UseDefaultCursors = False
            If gfbevent.Effect = System.Windows.Forms.DragDropEffects.Move Then
                Try
                    csr = New System.Windows.Forms.Cursor("3dwarro.cur")
                Catch ex As Exception
                    csr = System.Windows.Forms.Cursors.SizeAll
                End Try
            End If
            System.Windows.Forms.Cursor.Current = csr
        Else
            MyBase.OnGiveFeedback(gfbevent)
        End If
    End Sub

    Private m_pDragBoxFromMouseDown As Rectangle
    ''' <summary>
    ''' Origin of the screen's working area, captured when a drag starts and used by
    ''' OnQueryContinueDrag.
    ''' </summary>
    Private m_pScreenOffset As Point
    ''' <summary>
    ''' Last pointer position, set on press and after each pan step; the next move scrolls by the
    ''' difference from it.
    ''' </summary>
    Private m_iDownX, m_iDownY As Integer
    Private m_iOldMoveX, m_iOldMoveY As Integer

    ''' <summary>
    ''' Cancels a drag once the pointer, shifted by the working area origin, leaves the desktop
    ''' bounds of the hosting form, so drops stay within that form.
    ''' </summary>
    Protected Overrides Sub OnQueryContinueDrag(ByVal qcdevent As System.Windows.Forms.QueryContinueDragEventArgs)
        If m_bAllowDrag Then
            Dim frm As Form
            frm = Me.FindForm()

            If Control.MousePosition.X - m_pScreenOffset.X < frm.DesktopBounds.Left OrElse
                Control.MousePosition.X - m_pScreenOffset.X > frm.DesktopBounds.Right OrElse
                Control.MousePosition.Y - m_pScreenOffset.Y < frm.DesktopBounds.Top OrElse
                Control.MousePosition.Y - m_pScreenOffset.Y > frm.DesktopBounds.Bottom Then

                qcdevent.Action = DragAction.Cancel
            End If
        Else
            MyBase.OnQueryContinueDrag(qcdevent)
        End If
    End Sub

    ''' <summary>
    ''' In list mode this is the number of files. Otherwise it is the page count of the loaded file,
    ''' or -1 with a message when nothing is loaded; GotoPage treats -1 as failure.
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            If m_bList Then Return m_iCount

            If FileName = String.Empty OrElse Me.Picture Is Nothing Then
                m_strLastError = "图片为空!"
                Return -1
            End If

            Return NumPages(FileName)
        End Get
    End Property
    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            ' In list mode the ends are found from the index: with 3 files, index 0 is first and
            ' index 2 is last.
            If m_bList Then Return IIf(m_iCurIndex = 0, True, False)

            Return PageNbr = 1
        End Get
    End Property
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            If m_bList Then Return IIf(m_iCurIndex + 1 = m_iCount, True, False)

            Return PageNbr = PageCount
        End Get
    End Property
    ''' <summary>
    ''' Accepts pages 1 to PageCount and shows the page by setting PageNbr and then reassigning
    ''' FileName, which reloads the file at that page.
    ''' </summary>
    Public Function GotoPage(ByVal iPage As Integer) As Boolean
        Dim iCount As Integer
        iCount = PageCount
        If iCount = -1 Then Return False
        If iPage <= 0 OrElse iPage > iCount Then
            m_strLastError = "文件页码超过文件总页数!"
            Return False
        End If
        PageNbr = iPage
        FileName = FileName
        Return True
    End Function
    ''' <summary>
    ''' Takes a one-based number. In list mode it opens that file from the list; otherwise it pages
    ''' within the loaded file.
    ''' </summary>
    Public Function GotoPage2(ByVal iPage As Integer) As Boolean
        If m_bList = False Then
            GotoPage2 = GotoPage(iPage)
        Else
            m_iCurIndex = iPage - 1
            GotoPage2 = OpenFile(m_strFiles(m_iCurIndex))
        End If
    End Function
    ''' <summary>
    ''' In list mode the index moves before the file opens and is not range-checked here; IsLastPage
    ''' and IsFirstPage report the ends.
    ''' </summary>
    Public Function GotoNextPage() As Boolean
        If m_bList Then
            m_iCurIndex += 1
            Return OpenFile(m_strFiles(m_iCurIndex))
        End If

        Dim iPage As Integer

        iPage = PageNbr + 1
        Return GotoPage(iPage)
    End Function
    Public Function GotoPrePage() As Boolean
        If m_bList Then
            m_iCurIndex -= 1
            Return OpenFile(m_strFiles(m_iCurIndex))
        End If

        Dim iPage As Integer

        iPage = PageNbr - 1
        Return GotoPage(iPage)
    End Function

    ''' <summary>
    ''' Raised by a click when dragging is not allowed: PrePage for the left half of the control,
    ''' NextPage for the right half.
    ''' </summary>
    Public Event NextPage(ByVal sender As Object)
    Public Event PrePage(ByVal sender As Object)

    Private Sub SouthImageView_ClickdotNet(ByVal classPtr As Integer, ByVal objID As Integer) Handles MyBase.ClickdotNet
        If m_bAllowDrag = False Then
            Dim pos As Point = Me.PointToClient(Control.MousePosition)
            ' For an 800 pixel wide control, a click at x 399 raises PrePage and a click at x 400
            ' raises NextPage.
            If pos.X < Me.Width / 2 Then
                RaiseEvent PrePage(Me)
            Else
                RaiseEvent NextPage(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the scratch files and releases the annotation component when the control is
    ''' disposed.
    ''' </summary>
    Private Sub SouthImageView_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        DalteTia.FileLib.DeleteFile(m_strTempFileName)
        DalteTia.FileLib.DeleteFile(m_strInsFileName)
        DalteTia.FileLib.DeleteFile(m_strClipFileName)
        DalteTia.FileLib.DeleteFile(m_strCompactFileName)

        MyNotate.Clear()
        MyNotate.Dispose()
        MyBase.Dispose(True)
    End Sub

    Private Sub SouthImageView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
    End Sub

    ''' <summary>
    ''' Records where a press starts, as the pan in the move handler expects; in pick-up mode the left
    ''' button takes the colour of the picture pixel under the pointer for CleanPIC.
    ''' </summary>
    Private Sub SouthImageViewer_MouseDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer)
        ' Nothing is recorded until a file is open, matching the early returns in the other mouse
        ' handlers.
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        m_iDownX = x
        m_iDownY = y
        ' The colour is read from the image pixel under the pointer, not from the screen.
        If Button = PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonLeft AndAlso m_MouseMoveMode = MouseMoveMode.PickUpColor Then
            m_clrPickUp = GetColor(Me.DIBGetPixel(Me.DIBXPos, Me.DIBYPos))
        End If
    End Sub

    ''' <summary>
    ''' With the left button, the move action depends on the mode: pan, start a drag, or paint. With
    ''' the middle button it always pans. A pan scrolls by the distance since the last point and
    ''' then moves the anchor; a press at (100,100) followed by a move to (90,95) scrolls by +10 and
    ''' +5.
    ''' </summary>
    Private Sub SouthImageViewer_MouseMovedotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer) Handles MyBase.MouseMovedotNet
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        Select Case Button

            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonLeft
                Select Case m_MouseMoveMode
                    Case MouseMoveMode.Pan
                        With Me
                            .ScrollX += m_iDownX - x
                            .ScrollY += m_iDownY - y
                        End With
                        m_iDownX = x
                        m_iDownY = y
                    Case MouseMoveMode.Drag
                        If Me.AllowDrag Then
                            ' The working area origin is stored so that OnQueryContinueDrag can
                            ' compare screen positions against the form's desktop bounds.
                            m_pScreenOffset = System.Windows.Forms.SystemInformation.WorkingArea.Location
                            ' DoDragDrop does not return until the drag ends, and it carries the
                            ' current file name as its data.
                            Dim effect As DragDropEffects = Me.DoDragDrop(CurFileName, DragDropEffects.All)
                        End If
                    Case MouseMoveMode.CleanPIC
                        CleanDirty()
                End Select
            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonRight
            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonMiddle
                With Me
                    .ScrollX += m_iDownX - x
                    .ScrollY += m_iDownY - y
                End With
                m_iDownX = x
                m_iDownY = y
        End Select
    End Sub

    ''' <summary>
    ''' Only a right-button release acts. In crop mode it clears the rectangle and re-arms the tool.
    ''' In deskew mode it applies the line's rotation and then re-arms the line tool for another
    ''' try.
    ''' </summary>
    Private Sub SouthImageViewer_MouseUpdotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Button As Short, ByVal Shift As Short, ByVal x As Integer, ByVal y As Integer) Handles MyBase.MouseUpdotNet
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        Select Case Button
            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonLeft
            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonRight
                Select Case Me.CurMouseMoveMode
                    Case MouseMoveMode.Crop, MouseMoveMode.ReCrop
                        CutPIC()
                    Case MouseMoveMode.CorrectPIC
                        CorrectSave()
                        CorrectPIC()
                End Select
            Case PegasusImaging.WinForms.ImagXpress7.enumMouseButtons.ButtonMiddle
        End Select
    End Sub

    ''' <summary>
    ''' Scrolling up zooms in. Scrolling down zooms out only while the zoom is above the fit size:
    ''' with a fit size of 0.5, a zoom of 0.625 steps down to 0.5 and then stops.
    ''' </summary>
    Private Sub SouthImageViewer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If String.IsNullOrEmpty(Me.CurFileName) Then Return

        If e.Delta > 0 Then
            ZoomIn()
        Else
            If IPZoomF > m_sgnFitSize Then ZoomOut()
        End If
    End Sub

    ''' <summary>
    ''' Tracks which annotation item the user works with. A release on an item records its sequence
    ''' number and type, and a release on empty space clears them. A press on an item, when
    ''' auto-select is on, makes it selectable and switches to the select tool.
    ''' </summary>
    Private Sub MyNotate_AnnotateEventdotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal lType As Integer, ByVal lData As Integer) Handles MyNotate.AnnotateEventdotNet
        Select Case lType
            Case enumNotateMouseEvents.EVT_MOUSEUP_NOITEM
                m_iSeqNum = 0
            Case enumNotateMouseEvents.EVT_MOUSEUP_ITEM
                m_iSeqNum = lData
                m_selectedTool = MyNotate.PrgGetItemType(m_iCurLayer, m_iSeqNum)
            Case enumNotateMouseEvents.EVT_MOUSEDOWN_ITEM
                If m_bAutoSelect Then
                    ' Outside deskew mode, the pressed item is made transparent, resizable and
                    ' movable, so a crop rectangle can be adjusted before saving.
                    Select Case Me.CurMouseMoveMode
                        Case MouseMoveMode.CorrectPIC
                        Case Else
                            With MyNotate
                                .PrgSetItemBackstyle(m_iCurLayer, lData, AnnBackstyle.TRANSPARENT)
                                .PrgSetItemColor(m_iCurLayer, lData, annotationATTRIBUTE.ANA_FILLCOLOR, System.Drawing.Color.Transparent)
                                .PrgSetItemSizeable(m_iCurLayer, lData, True)
                                .PrgSetItemMoveable(m_iCurLayer, lData, True)
                            End With
                    End Select
                    MyNotate.PrgSetItemSelected(m_iCurLayer, lData, True)
                    MyNotate.Tool = annotationTOOL.ANT_SELECT
                Else
                    m_iSeqNum = 0
                End If
            Case enumNotateMouseEvents.EVT_CORNERHIT
            Case enumNotateMouseEvents.EVT_OBJECTHIT
                m_iSeqNum = 0
            Case enumNotateMouseEvents.EVT_OBJECTMOVED
                If m_bUpdateMoved Then
                    Dim l1 As Integer = -1
                    Dim l2 As Integer = -1
                    Dim l3 As Integer = -1
                    Dim l4 As Integer = -1
                    MyNotate.PrgGetItemRect(m_iCurLayer, lData, l1, l3, l2, l4)
                End If
            Case enumNotateMouseEvents.EVT_CORNERMOVED
            Case enumNotateMouseEvents.EVT_CORNERSIZED
            Case enumNotateMouseEvents.EVT_CORNERSIZING
            Case enumNotateMouseEvents.EVT_DELETEITEM
            Case enumNotateMouseEvents.EVT_MOUSEDOWN_NOITEM
            Case enumNotateMouseEvents.EVT_OBJECTMOVING
            Case enumNotateMouseEvents.EVT_OBJECTSELECTED
            Case enumNotateMouseEvents.EVT_SETITEMCOORDS
        End Select
    End Sub
    ''' <summary>
    ''' Sequence numbers belong to a layer, so a change of layer resets the selected item.
    ''' </summary>
    Private Sub MyNotate_CurrentLayerChangedotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal newLayer As Integer) Handles MyNotate.CurrentLayerChangedotNet
        m_iCurLayer = newLayer
        m_iSeqNum = 0
    End Sub

    ''' <summary>
    ''' Scans with the default scanner. Mode 0 replaces the view, 1 appends pages, 2 inserts after
    ''' the current page, and 3 replaces the current page; modes 1 to 3 need an image already
    ''' loaded. The session is opened, stored settings are applied when no scanner UI is shown, the
    ''' scan runs, and the session closes before the result is stored.
    ''' </summary>
    Public Function Scan(ByVal iScanMode As Integer, ByVal bShowUI As Boolean, ByVal strFileName As String) As Boolean
        Try
            Select Case iScanMode
                Case 1, 2, 3
                    If FileName = String.Empty Then
                        m_strLastError = "当前视图里没有图片!"
                        Return False
                    End If
            End Select

            If Not SetDefScanner(m_picScanner) Then Return False

            With m_picScanner
                .OpenDSM()
                .OpenSession()
                .ShowUI = bShowUI

                If Not bShowUI Then
                    Dim strScannerName As String = GetScannerName()
                    If Not SetScannerMode(strScannerName) Then Return False
                End If

                .StartSession()
                .CloseSession()

                Select Case iScanMode
                    Case 0
                        .SaveMultiPage = False
                        ' In batch mode PostScan has already loaded and saved each page, so only a
                        ' single scan writes the working file here.
                        If m_ImageCount < 0 Then
                            .SaveFile(m_strTempFileName)
                        End If
                        FileName = m_strTempFileName
                        Me.GotoPage(1)
                    Case 1
                        .SaveMultiPage = True

                        .SaveFile(m_strTempFileName)
                        ' Appended pages come last, so the view moves to the final page.
                        Me.GotoPage(Me.PageCount)
                    Case 2
                        Dim curPos As Integer
                        curPos = Me.PageNbr
                        .SaveMultiPage = False

                        .SaveFile(m_strInsFileName)
                        ' Scanning from page 2 puts the new page at position 3 and shows it.
                        InsertPage(m_strInsFileName, m_strTempFileName, curPos + 1)
                        GotoPage(curPos + 1)
                    Case 3
                        .SaveMultiPage = False

                        .SaveFile(m_strInsFileName)
                        ReplaceCurPageFile(m_strInsFileName, m_strTempFileName)
                End Select

                FitView()
                Refresh()
            End With

            Dim ir As Boolean
            ' In batch mode the PostScan handler has saved every page, and strFileName may be its pattern.
            If m_ImageCount < 0 Then ir = SaveCurFile(strFileName)

            Return True
        Catch exc As Exception
            ' The session is closed on failure so that a later scan can open a new one.
            m_picScanner.CloseSession()
            m_strLastError = exc.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the saved name of the default scanner, or an empty string if the parameter store
    ''' throws.
    ''' </summary>
    Private Function GetScannerName() As String
        Try
            Return ScanProParam.GetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪名)
        Catch exc As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Selects the default scanner and opens the scan settings dialog on it, closing the session
    ''' afterwards.
    ''' </summary>
    Public Function SetScanParam() As Boolean
        Try
            If Not SetDefScanner(m_picScanner) Then
                Return False
            End If

            Dim dlg As New frm扫描参数2
            With dlg
                .picScanner = m_picScanner
                .ShowDialog()
                .Dispose()
            End With
            m_picScanner.CloseSession()
            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function



    ''' <summary>
    ''' Closes any open session and reopens the source manager before showing the scanner selection
    ''' dialog.
    ''' </summary>
    Public Function SelectScanner() As Boolean
        Try
            m_picScanner.CloseSession()
            m_picScanner.OpenDSM()
            Dim dlg As New frm选择扫描仪
            With dlg
                .picScanner = m_picScanner
                .ShowDialog()
                .Dispose()
            End With
            Return True
        Catch exc As Exception
            m_strLastError = exc.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Makes the stored default scanner index the current data source. An out-of-range index falls
    ''' back to source 0; for example, a stored 3 with two sources gives source 0. The method fails
    ''' only when no sources exist. When the stored value is blank, the index Obj2Number produced
    ''' and that source's name are written back as the default.
    ''' </summary>
    Private Function SetDefScanner(ByRef picScanner As PICTwainPro) As Boolean
        Dim strTemp As String
        strTemp = ScanProParam.GetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪)
        Dim vTemp As Object = strTemp
        Dim iID As Integer
        iID = DalteTia.CommonFun.Obj2Number(vTemp)
        strTemp = vTemp

        picScanner.OpenDSM()

        If strTemp = "" Then
            ScanProParam.SetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪, iID)
            ScanProParam.SetParamValue("默认扫描仪", ScanProParam.扫描参数.扫描仪名, picScanner.DataSourceList_Get(iID))
        End If

        Dim ic As Integer
        ic = picScanner.DataSourceCount()
        If iID >= 0 AndAlso iID < ic Then
            If iID <> picScanner.CurrentDataSource Then picScanner.SetDataSource(iID)
        Else
            If ic > 0 Then
                picScanner.SetDataSource(0)
            Else
                m_strLastError = "没有发现扫描仪!"
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Applies the saved settings for the named scanner one TWAIN capability at a time, and only
    ''' where the source supports the capability and a value is stored. Each group has its own Try,
    ''' so a rejected setting does not stop the others. The two resolutions share one block, so a
    ''' failure on X skips Y.
    ''' </summary>
    Private Function SetScannerMode(ByVal strScannerName As String) As Boolean
        Try
            With m_picScanner
                Try
                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.CAP_PIXELTYPE
                    Dim strTemp As String = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.图像颜色)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.图像颜色))
                        .SetCapOut()
                    End If
                Catch ex As Exception
                End Try
                Try
                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.CAP_BITDEPTH
                    If .CapSupported Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = 5
                        .SetCapOut()
                    End If

                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_XRESOLUTION
                    Dim strTemp As String = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.水平分辨率)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.水平分辨率))
                        .SetCapOut()
                    End If

                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_YRESOLUTION
                    strTemp = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.垂直分辨率)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.垂直分辨率))
                        .SetCapOut()
                    End If
                Catch ex As Exception
                End Try
                Try
                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_SUPPORTEDSIZES
                    Dim strTemp As String = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.页面大小)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.页面大小))
                        .SetCapOut()
                    End If
                Catch ex As Exception
                End Try
                Try
                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_BRIGHTNESS
                    Dim strTemp As String = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.亮度)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.亮度))
                        .SetCapOut()
                    End If
                Catch ex As Exception
                End Try
                Try
                    .Capability = PegasusImaging.WinForms.TwainPro4.tagenumCapability.ICAP_CONTRAST
                    Dim strTemp As String = ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.对比度)
                    If .CapSupported AndAlso strTemp <> "" Then
                        .CapTypeOut = PegasusImaging.WinForms.TwainPro4.tagenumCapType.TYPEVALUE
                        .CapValueOut = DalteTia.CommonFun.Obj2Number(ScanProParam.GetParamValue(strScannerName, ScanProParam.扫描参数.对比度))
                        .SetCapOut()
                    End If
                Catch ex As Exception
                End Try
            End With

            Return True
        Catch exc As Exception
            ' The TWAIN component's own error text is appended to help tell driver errors apart.
            m_strLastError = exc.Message & String.Format("[ERRORSTRING:{0}]", m_picScanner.ErrorString)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' File name pattern for batch scans, where {0} becomes the page count: "page{0}.tif" gives
    ''' "page0.tif", then "page1.tif".
    ''' </summary>
    Private m_sTempPathFile As String
    ''' <summary>
    ''' Minus one means batch mode is off; zero or more is the number of pages saved so far in the
    ''' current batch.
    ''' </summary>
    Private m_ImageCount As Integer = -1
    ''' <summary>
    ''' Turns on batch mode for the next scan, so each page is saved to the given pattern as it
    ''' arrives.
    ''' </summary>
    Public Sub SetScanAllSet(ByVal sTempPath As String)
        m_sTempPathFile = sTempPath
        m_ImageCount = 0
    End Sub
    ''' <summary>
    ''' Runs after each scanned page in batch mode. It writes the page to the working file, loads
    ''' it, and saves it under the next pattern name. A failure is swallowed and does not advance
    ''' the count.
    ''' </summary>
    Private Sub picTwainPRO1_PostScandotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal Cancel As Boolean) Handles m_picScanner.PostScandotNet
        If m_ImageCount >= 0 Then
            Try
                Dim sTempPath As String = String.Format(m_sTempPathFile, m_ImageCount.ToString())
                m_picScanner.SaveFile(m_strTempFileName)
                FileName = m_strTempFileName
                SaveCurFile(sTempPath)
                m_ImageCount += 1
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the number of pages saved by the batch and turns batch mode off, so later scans save
    ''' normally.
    ''' </summary>
    Public Function GetImageCount() As Integer
        Dim ir As Integer = m_ImageCount
        m_ImageCount = -1
        Return ir
    End Function

End Class
