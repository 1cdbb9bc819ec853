' Drives one capture-and-browse control that takes page images of a material, either from a camera
' (myCannon) or from a scanner through the image viewer (MyViewer), stores them on disk and shows
' them as thumbnails in pnlNavigate. The host calls SetArgs first to supply the data table, the
' file manager, the write flag, the shared error object and the layer flag, then calls
' SetIndexValue whenever the selected material changes. Capture, append, replace and delete all
' update m_lsImage (marking records for upload or deletion) and then call OpenPic. OpenPic
' rebuilds the thumbnail strip from the material's directory and shows the first page. Failing
' operations fill m_sLastError and return False, and the calling event handler displays it.
Imports DalteTia.FileLib
Imports DalteTia.Caimeraplugin
Imports DalteTia.LogModule
Imports DalteTia.MessageShow
Imports DalteTia.DB
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports ElneFen.SouthImageView
Imports PegasusImaging.WinForms.ImagXpress7
Imports System.Windows.Forms

Namespace SouthCameraScan
Public Class SouthCameraScan_WPF

    ''' <summary>
    ''' Cached connection state, so ConnectCamera only asks the camera to connect while this is
    ''' False.
    ''' </summary>
    Private m_bConn As Boolean = False
    ''' <summary>
    ''' Error object shared with the host; each failing operation overwrites its Type, Message and
    ''' DetailMsg before returning False.
    ''' </summary>
    Private m_sLastError As YWMessage
    Private m_CanWrite As Boolean
    Private m_bKeepCurLayer As Boolean
    Private m_LocalPathFileManage As LocalPathFileManageWPF
    Private m_bHasRegisterOCX As Boolean = False

    Private m_dtData As DataTable
    ''' <summary>
    ''' Image records of the current material; capture and delete edit this list in place, and
    ''' SetIndexValue replaces it with a fresh list from the file manager.
    ''' </summary>
    Private m_lsImage As List(Of ImageInfo)
    Public Property ImageList() As List(Of ImageInfo)
        Get
            Return m_lsImage
        End Get
        Set(ByVal value As List(Of ImageInfo))
            m_lsImage = value
        End Set
    End Property

    ''' <summary>
    ''' Row index into m_dtData.DefaultView, used by ShowPageStau to read the page title.
    ''' </summary>
    Private m_iCurSelIndex As Integer = -1
    Private m_iLastSelIndex As Integer = -1
    ''' <summary>
    ''' One-based number of the next page to capture; AutoTakePhoto treats the value 1 as a fresh
    ''' start that may overwrite existing pages.
    ''' </summary>
    Private m_iCurSelPageIndex As Integer = 1
    Private m_strCurSelCLID As String = String.Empty
    Private m_iCurSelCLYS As Integer = 0

    ''' <summary>
    ''' Previous trackbar value, compared in trbZoom_ValueChanged to decide the zoom direction.
    ''' </summary>
    Private m_iLastSelValue As Integer = 0

    ''' <summary>
    ''' The array must hold, in order, the data table, the file manager, the write flag, the error
    ''' object and the keep-layer flag; the values are converted by late binding, so a wrong type
    ''' fails at run time. The viewer is limited to .jpg files from this point on.
    ''' </summary>
    Public Sub SetArgs(ByVal oValue() As Object)
        m_dtData = oValue(0)
        m_LocalPathFileManage = oValue(1)
        m_CanWrite = oValue(2)
        m_sLastError = oValue(3)
        m_bKeepCurLayer = oValue(4)
        MyViewer.KeepCurLayer = m_bKeepCurLayer
        MyViewer.FilterExtend = "*.jpg"
    End Sub
    Public Sub SetDataSource(ByVal dt As DataTable)
        m_dtData = dt
    End Sub
    Public Sub SetKeepCurLayer(ByVal bKeep As Boolean)
        MyViewer.KeepCurLayer = bKeep
    End Sub
    ''' <summary>
    ''' Returns the cached state when already connected; on success it also switches to the photo
    ''' tab and enables the capture buttons.
    ''' </summary>
    Public Function ConnectCamera() As Boolean
        If m_bConn = False Then
            m_bConn = myCannon.ConnectSouthCamera()
        End If
        If m_bConn = True Then
            tbcMain.SelectTab(tpPhoto)
            SetPhotoButton(True)
        End If
        Return m_bConn
    End Function
    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
        ' The flag is cleared whatever the camera call does, so the next ConnectCamera always
        ' retries.
        myCannon.DisConnectSouthCamera(bDispose)
        m_bConn = False
    End Sub

    Private Sub SetBrowButton(ByVal bBrow As Boolean)
        btnCut.Enabled = bBrow
        btnRotate.Enabled = bBrow
        btnSavePic.Enabled = bBrow
        btnCancelCut.Enabled = bBrow
        btnPickUp.Enabled = bBrow
        btnClearDirty.Enabled = bBrow
        btnDrag.Enabled = bBrow
    End Sub
    Private Sub SetPhotoButton(ByVal bPhoto As Boolean)
        btnPhoto.Enabled = bPhoto
        btnAppend.Enabled = bPhoto
    End Sub

    ''' <summary>
    ''' Browse-editing buttons and capture buttons are set to opposite states, so True gives an
    ''' editing view and False a capture view.
    ''' </summary>
    Public Sub SetDataForm1(ByVal bValue As Boolean)
        SetBrowButton(bValue)
        SetPhotoButton(Not bValue)
        ClearPage()
        pnlNavigate.AllowDrop = bValue
        MyViewer.CutAutoSave = bValue
        MyViewer.AllowEdit = bValue
    End Sub
    Public Sub SetWriteable(ByVal bValue As Boolean)
        trbZoom.Enabled = bValue
        btnFitView.Enabled = bValue
        btnOri.Enabled = bValue
    End Sub
    Public Sub CannonFocus()
        myCannon.Focus()
    End Sub

    ''' <summary>
    ''' The previous index is kept before the new one is read. The page count is copied only when
    ''' element 3 has non-empty text; otherwise the earlier count stays. SetArgs must already have
    ''' run, because the file manager is used here to reload the image list before the view is
    ''' rebuilt.
    ''' </summary>
    Public Sub SetIndexValue(ByVal oValue() As Object)
        m_iLastSelIndex = m_iCurSelIndex
        m_iCurSelIndex = oValue(0)
        m_iCurSelPageIndex = oValue(1)
        m_strCurSelCLID = oValue(2)
        Dim yss As Object = oValue(3).ToString
        If Not String.IsNullOrEmpty(yss) Then
            m_iCurSelCLYS = oValue(3)
        End If
        m_lsImage = m_LocalPathFileManage.GetImageList(m_strCurSelCLID)
        OpenPic()
    End Sub

    ''' <summary>
    ''' Writes the captured image to strFileName. The scanner path shows the scanner's own dialog
    ''' only when tsbShowUI is checked and takes its detail text from the viewer. The camera path
    ''' reports only its own message.
    ''' </summary>
    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
        If bScanner Then
            If Not Me.MyViewer.Scan(0, tsbShowUI.Checked, strFileName) Then
                m_sLastError.Type = 消息类型.警告
                m_sLastError.Message = "扫描失败!"
                m_sLastError.DetailMsg = Me.MyViewer.LastError
                Return False
            Else
                Return True
            End If
        Else
            If Me.myCannon.Capture(strFileName) = False Then
                m_sLastError.Type = 消息类型.警告
                m_sLastError.Message = "拍照失败!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Always scans and adds pages; unlike the key overload, it leaves showing any error to the
    ''' caller.
    ''' </summary>
    Public Function PerformScan() As Boolean
        Return AutoTakePhoto(True)
    End Function
    
    ''' <summary>
    ''' Maps F2, F3 and F4 to new, append and replace scans, and F11 to delete. Any other key counts
    ''' as success and does nothing. On failure the error is shown here before returning False.
    ''' </summary>
    Public Function PerformScan(ByVal key As System.Windows.Forms.Keys) As Boolean
        Dim bRes As Boolean = False
        Select Case key
            Case Keys.F2
                bRes = AutoTakePhoto(True)
            Case Keys.F3
                bRes = AppendTakePhoto(True)
            Case Keys.F4
                bRes = ReplaceTakePhoto(True)
            Case Keys.F11
                bRes = DelFile()
            Case Else
                bRes = True
        End Select

        If Not bRes Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Rejects a material with no ID. When capturing the first page while thumbnails already exist,
    ''' the user is asked whether to overwrite; answering No returns True with nothing captured.
    ''' </summary>
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
        If String.IsNullOrEmpty(m_strCurSelCLID) Then
            Me.m_sLastError.Type = 消息类型.提示
            m_sLastError.Message = String.Format("第[{0}]条材料没有生成编号!", m_iCurSelIndex.ToString())
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        Dim strSearchFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
        Dim strSLCLDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        If m_iCurSelPageIndex = 1 Then
            If pnlNavigate.CellsCount > 0 Then
                If ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", MsgStyle.YES_No) = MsgBoxResult.No Then
                    Return True
                Else
                    ' Walks backwards so RemoveAt does not shift entries still to be visited.
                    ' Records with an IMGID are kept but flagged for deletion and upload, so the
                    ' removal can reach the stored copy; records without one are simply dropped.
                    ' The files on disk are then deleted.
                    Dim i As Integer = m_lsImage.Count - 1
                    While i >= 0
                        If Not String.IsNullOrEmpty(m_lsImage(i).IMGID) Then
                            m_lsImage(i).DeleteFlag = True
                            m_lsImage(i).NeedUpLoad = True
                        Else
                            m_lsImage.RemoveAt(i)
                        End If
                        i -= 1
                    End While
                    DelDirectoryFiles(strSLCLDir)
                End If
            End If
        End If

        ' The file name comes from the next sequence number, so a new page never reuses an
        ' existing one.
        Dim iMaxXH As Integer = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)

        Dim strFilePath As String = m_LocalPathFileManage.GetFilePath(strSearchFileDir, iMaxXH)
        CreateDirectory(strFilePath)
        If Not TakePhoto(strFilePath, bScanner) Then
            Return False
        End If
        Dim imgInfo As ImageInfo = New ImageInfo()
        imgInfo.CLID = m_strCurSelCLID
        imgInfo.FilePath = strFilePath
        imgInfo.XH = iMaxXH
        imgInfo.NeedUpLoad = True
        m_lsImage.Add(imgInfo)
        ' The status line is written before the counter moves on; with page index 1 and a page
        ' count of 3 it reads 1/3, and the next capture starts at 2.
        lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)
        m_iCurSelPageIndex += 1
        OpenPic()
        Return True
    End Function
    ''' <summary>
    ''' Expects a DataGrid bound to a DataView. For each live row with a CLBH, YS is set to the
    ''' number of files in that material's local directory. Rows whose directory does not exist keep
    ''' their old YS. Any exception is logged, not shown.
    ''' </summary>
    Private Sub GenYS(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim dt As DataTable = CType(dg.DataSource, DataView).Table()
            For Each row As DataRow In dt.Rows
                If row.RowState = DataRowState.Deleted Then
                    Continue For
                End If

                If IsDBNull(row("CLBH")) Then
                    Continue For
                Else
                    Dim clbh As String = row("CLBH").ToString
                    Dim strSearchFileDir As String = m_LocalPathFileManage.GetLocalFileDir(clbh)
                    If IO.Directory.Exists(strSearchFileDir) Then
                        Dim iFileCount As Integer = IO.Directory.GetFiles(strSearchFileDir).Length
                        row("YS") = iFileCount.ToString()
                    End If
                End If
            Next
        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "计算页数出现异常!"
            m_sLastError.DetailMsg = ex
            DalteTia.MessageShow.WriteLog(m_sLastError)
        End Try
    End Sub
    ''' <summary>
    ''' Needs a selected thumbnail. The new image goes to a temporary path first, so a failed
    ''' capture leaves the selected file as it was.
    ''' </summary>
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
        Dim files() As String = pnlNavigate.FileNames()
        If files Is Nothing OrElse files.Length = 0 Then
            m_sLastError.Type = 消息类型.警告
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        Dim iCurSelIndex As Integer = pnlNavigate.SelectedIndex
        If iCurSelIndex = -1 Then
            m_sLastError.Type = 消息类型.警告
            m_sLastError.Message = "请先选择要替换的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Dim strTmpPath As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLID)
        CreateDirectory(strTmpPath)
        If Not TakePhoto(strTmpPath, bScanner) Then
            Return False
        End If
        Dim strSelectFilePath As String = files(iCurSelIndex)
        Dim curSelImageInfo As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strSelectFilePath)
        ' A new local file is overwritten in place. Otherwise the image is copied to a local path
        ' with the same file name, the record is pointed at it, and both the temporary file and
        ' the old file are deleted.
        If m_LocalPathFileManage.IsNew(strSelectFilePath) Then
            CopyFile(strTmpPath, strSelectFilePath, True)
            DeleteFile(strTmpPath)
        Else
            Dim strNewFilePath As String = m_LocalPathFileManage.GetLocalFilePath(System.IO.Path.GetFileName(strSelectFilePath))
            CopyFile(strTmpPath, strNewFilePath, True)
            curSelImageInfo.FilePath = strNewFilePath

            DeleteFile(strTmpPath)
            DeleteFile(strSelectFilePath)
        End If
        curSelImageInfo.NeedUpLoad = True
        Return OpenPic()
    End Function
    ''' <summary>
    ''' Unlike AutoTakePhoto, this adds a page with the next sequence number without checking the
    ''' ID, asking about overwriting, or moving the page counter.
    ''' </summary>
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean
        Dim strSearchFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
        Dim iMaxXH As Object = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)

        Dim strFilePath As String = m_LocalPathFileManage.GetFilePath(strSearchFileDir, iMaxXH)
        CreateDirectory(strFilePath)
        If Not TakePhoto(strFilePath, bScanner) Then
            Return False
        End If
        Dim imgInfo As ImageInfo = New ImageInfo()
        imgInfo.CLID = m_strCurSelCLID
        imgInfo.FilePath = strFilePath
        imgInfo.XH = iMaxXH
        imgInfo.NeedUpLoad = True
        m_lsImage.Add(imgInfo)
        OpenPic()
        Return True
    End Function

    ''' <summary>
    ''' Works on every selected thumbnail; declining the confirmation returns True. The thumbnail
    ''' strip is cleared before any file is deleted.
    ''' </summary>
    Private Function DelFile() As Boolean
        Dim files() As String = pnlNavigate.SelectedFileNames()
        If files Is Nothing OrElse files.Length = 0 Then
            m_sLastError.Type = 消息类型.警告
            m_sLastError.Message = "请选择要删除的文件!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        If ShowMsg("确定要删除选中的文件吗?", MsgStyle.YES_No) = MsgBoxResult.Yes Then
            pnlNavigate.ClearRange()
            For Each strFilePath As String In files
                Dim curSelImageInfo As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFilePath)
                ' A record that was never stored (no IMGID) and is still new is dropped from the
                ' list. Any other record is kept and flagged for deletion and upload. The disk
                ' file is deleted in both cases.
                If String.IsNullOrEmpty(curSelImageInfo.IMGID) AndAlso m_LocalPathFileManage.IsNew(strFilePath) Then
                    m_lsImage.Remove(curSelImageInfo)
                Else
                    curSelImageInfo.DeleteFlag = True
                    curSelImageInfo.NeedUpLoad = True
                End If
                DeleteFile(strFilePath)
            Next
            Return OpenPic()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds the strip from the material directory and closes the viewer's file. The first page
    ''' is selected and shown only if there are pages and nothing is selected; otherwise it returns
    ''' True without showing anything.
    ''' </summary>
    Private Function OpenPic() As Boolean
        Dim strSLCLDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        AddNavigate(strSLCLDir)
        MyViewer.CloseCurFile()
        ClearPage()
        If pnlNavigate.CellsCount > 0 AndAlso pnlNavigate.SelectedItem Is Nothing Then
            pnlNavigate.SelectedIndex = 0
            Return ShowPic()
        End If

        Return True
    End Function
    Private Sub AddNavigate(ByVal strFileDir As String)
        With pnlNavigate
            .AllowDrag = m_CanWrite
            .PageShow = True
            .MultiSelect = True
            .CellVSep = 10
            .CellSep = 8
            .FixWidth = True
            ' Cell width follows the strip height; with a FitHeight of 200 each cell is 160 wide.
            .CellWidth = .FitHeight * 0.8
            .FixPerPageCount = False
            ' Dragging thumbnails is allowed only when the control is writeable.
            .AddFiles(strFileDir)
        End With
        Me.SetPreNextLab()
    End Sub
    Private Sub SetPreNextLab()
        lblPre.Enabled = Not pnlNavigate.IsFirstPage
        lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub
    ''' <summary>
    ''' Returns False only when the viewer fails to open an existing file. No selection, an empty
    ''' name or a missing file all return True and show nothing.
    ''' </summary>
    Private Function ShowPic() As Boolean
        Dim iCurSelIndex As Integer = pnlNavigate.SelectedIndex
        If iCurSelIndex <> -1 Then
            Dim strFileName As String = pnlNavigate.SelectedFileName()
            If Not String.IsNullOrEmpty(strFileName) Then
                If IsFileExists(strFileName, 路径判断条件.文件) Then
                    If Not MyViewer.OpenFile(strFileName) Then
                        m_sLastError.Type = 消息类型.警告
                        m_sLastError.Message = MyViewer.LastError
                        m_sLastError.DetailMsg = m_sLastError.Message
                        Return False
                    Else
                        ShowPageStau()
                        MyViewer.FitView()
                        MyViewer.Refresh()
                    End If
                End If
            End If
        End If
        Return True
    End Function
    Public Sub ViewerOpenFile(ByVal strFileName As String)
        MyViewer.OpenFile(strFileName)
    End Sub
    Private Sub ClearPage()
        labPicName.Text = String.Empty
    End Sub
    Private Sub ShowPageStau()
        ' The title is read from column SJMC of the current row, and the page number is one-based;
        ' selected index 2 of 5 cells gives page 3/5.
        Dim strPageName As String = m_dtData.DefaultView(m_iCurSelIndex).Row("SJMC").ToString()
        labPicName.Text = String.Format("{0}——第{1}/{2}页", strPageName, (pnlNavigate.SelectedIndex + 1).ToString(), pnlNavigate.CellsCount().ToString())
    End Sub
    ''' <summary>
    ''' Reloads only when the browse tab becomes active.
    ''' </summary>
    Private Sub TabChange()
        If tbcMain.SelectedTab Is tpBrow Then
            If Not OpenPic() Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
        End If
    End Sub
    Private Sub AutoGotoNextFile()

    End Sub
    ''' <summary>
    ''' Stops at the last cell; with 5 cells and index 4 it returns False and the selection stays
    ''' put.
    ''' </summary>
    Private Function GotoNextPage() As Boolean
        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount()
        If iSelIndex < iCount - 1 Then
            iSelIndex += 1
            pnlNavigate.SelectedIndex = iSelIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Stops at the first cell and returns False there.
    ''' </summary>
    Private Function GotoPrePage() As Boolean
        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount()
        If iSelIndex > 0 Then
            iSelIndex -= 1
            pnlNavigate.SelectedIndex = iSelIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function

    Private Sub RefreshCell()
        Me.pnlNavigate.RefreshCell(Me.pnlNavigate.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Saves only when the viewer has a file open, then redraws that thumbnail so it shows the
    ''' saved image.
    ''' </summary>
    Private Sub SavePIC()
        If Not String.IsNullOrEmpty(MyViewer.CurFileName) Then
            MyViewer.SaveCurFile()
            RefreshCell()
        End If
    End Sub

    Private Sub SaveCutPIC(ByVal bRefresh As Boolean)
        MyViewer.CutSave()
        If bRefresh Then
            RefreshCell()
        End If
    End Sub
    ''' <summary>
    ''' Accepts a drop only when it carries an Integer array.
    ''' </summary>
    Private Function IsPnlDataValidate(ByVal e As DragEventArgs) As Boolean
        If e.Data.GetDataPresent(GetType(Integer())) Then
            Return True
        End If
        Return False
    End Function
    Private Sub PnlNavDragDrop(ByVal e As DragEventArgs)

    End Sub
    Public Function RefreshPic() As Boolean
        Return OpenPic()
    End Function

    Private Sub btnSavePic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePic.Click
        SavePIC()
    End Sub
    ''' <summary>
    ''' Moves the strip one page back and re-enables the arrows to match the new page.
    ''' </summary>
    Private Sub lblPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPre.Click
        pnlNavigate.GotoPrePage()
        SetPreNextLab()
    End Sub
    Private Sub lblNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNext.Click
        pnlNavigate.GotoNextPage()
        SetPreNextLab()
    End Sub
    ''' <summary>
    ''' Clicking a thumbnail opens it in the viewer and shows any open error.
    ''' </summary>
    Private Sub pnlNavigate_CellClick(ByVal sender As System.Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
        If Not ShowPic() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub
    Private Sub pnlNavigate_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
        PnlNavDragDrop(e)
    End Sub

    Private Sub btnCancelCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelCut.Click
        MyViewer.CancelEdit()
    End Sub
    Private Sub btnCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCut.Click
        MyViewer.CutPIC()
    End Sub

    Private Sub btnPickUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickUp.Click
        MyViewer.PickUpColor()
    End Sub

    Private Sub btnClearDirty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDirty.Click
        MyViewer.CleanPIC()
    End Sub
    Private Sub btnRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRotate.Click
        MyViewer.Rotate(90)
    End Sub
    Private Sub btnDrag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrag.Click
        MyViewer.DragPic()
    End Sub
    Private Sub btnCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCorrect.Click
        MyViewer.CorrectPIC()
    End Sub

    ''' <summary>
    ''' A double-click saves the cut region without redrawing the thumbnail.
    ''' </summary>
    Private Sub MyViewer_DblClickdotNet(ByVal classPtr As Integer, ByVal objID As Integer) Handles MyViewer.DblClickdotNet
        SaveCutPIC(False)
        AutoGotoNextFile()
    End Sub
    ''' <summary>
    ''' A Shift value of 2 is the Ctrl state reported by the viewer, so X, S and Z here mean Ctrl+X
    ''' (save cut), Ctrl+S (save) and Ctrl+Z (undo). PageDown/Next and PageUp/Prior move between
    ''' pages.
    ''' </summary>
    Private Sub MyViewer_KeyDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal KeyCode As Short, ByVal Shift As Short) Handles MyViewer.KeyDowndotNet
        Select Case KeyCode
            Case Keys.X
                If Shift = 2 Then
                    SaveCutPIC(False)
                    AutoGotoNextFile()
                End If
            Case Keys.S
                If Shift = 2 Then
                    SavePIC()
                End If
            Case Keys.Enter
                AutoGotoNextFile()
            Case Keys.PageDown, Keys.Next
                GotoNextPage()
            Case Keys.PageUp, Keys.Prior
                GotoPrePage()
            Case Keys.Z
                If Shift = 2 Then
                    MyViewer.Undo()
                End If
        End Select
    End Sub
    Private Sub tbcMain_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
        TabChange()
    End Sub

    Private Sub btnDelPic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelPic.Click
        Try
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If Not DelFile() Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Zooms one step per change, whatever its size; moving from 3 to 5 calls ZoomIn once, and any
    ''' value not above the last one zooms out.
    ''' </summary>
    Private Sub trbZoom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trbZoom.ValueChanged
        If m_iLastSelValue < trbZoom.Value Then
            MyViewer.ZoomIn()
        Else
            MyViewer.ZoomOut()
        End If
        m_iLastSelValue = trbZoom.Value
    End Sub

    Private Sub SouthCameraScan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub
    Private Sub SouthCameraScan_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    Private Sub btnFitView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFitView.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Me.MyViewer.FitView()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
    
    Private Sub btnOri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOri.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Me.MyViewer.OrgZoom()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        If Not AutoTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        If Not AppendTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        If Not ReplaceTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        If Not DelFile() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub
    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
        ' The property page opens with this language ID.
        myCannon.LangID() = &H409
        myCannon.ShowPropertyPage()
    End Sub

    Private Sub SouthCameraScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives the viewer this control's window handle as a 32-bit value for its scanner calls.
        MyViewer.ScanHandle = Me.Handle.ToInt32
    End Sub

    ''' <summary>
    ''' One handler for the scanner toolbar; it chooses the action by the sender's Name, so the
    ''' sender must be a ToolStripButton. Selecting or configuring the scanner fills the error from
    ''' the viewer when it fails.
    ''' </summary>
    Private Sub tsbScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbScan.Click, tsbAddScan.Click, tsbReplaceScan.Click, tsbDel.Click, tsbSelScanner.Click, tsbScannerSet.Click, tspScanAll.Click, tspScanOneKey.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Dim bRes As Boolean = False
        Dim strTemp As String = CType(sender, ToolStripButton).Name
        Select Case strTemp
            Case tsbScan.Name
                bRes = AutoTakePhoto(True)
            Case tsbAddScan.Name
                bRes = AppendTakePhoto(True)
            Case tsbReplaceScan.Name
                bRes = ReplaceTakePhoto(True)
            Case tsbDel.Name
                bRes = DelFile()
            Case tsbSelScanner.Name
                bRes = MyViewer.SelectScanner()
                If Not bRes Then
                    m_sLastError.Type = 消息类型.警告
                    m_sLastError.Message = "选择扫描仪出现异常!"
                    m_sLastError.DetailMsg = MyViewer.LastError
                End If
            Case tsbScannerSet.Name
                bRes = MyViewer.SetScanParam()
                If Not bRes Then
                    m_sLastError.Type = 消息类型.警告
                    m_sLastError.Message = "选择扫描仪出现异常!"
                    m_sLastError.DetailMsg = MyViewer.LastError
                End If
            Case Else
        End Select

        If Not bRes Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Function keys work only when writing is allowed and go through PerformClick, so they follow
    ''' the same path as the toolbar buttons. The Ctrl and Shift states are passed to the strip on
    ''' every key, so multi-select follows the keyboard.
    ''' </summary>
    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If m_CanWrite Then
            Select Case e.KeyCode
                Case Keys.F2
                    tsbScan.PerformClick()
                Case Keys.F3
                    tsbAddScan.PerformClick()
                Case Keys.F4
                    tsbReplaceScan.PerformClick()
                Case Keys.F11
                    tsbDel.PerformClick()
            End Select
        End If
        pnlNavigate.CtrlKey = e.Control
        pnlNavigate.ShiftKey = e.Shift
    End Sub

    ''' <summary>
    ''' Clears both modifier states so multi-select does not stay on after the keys are released.
    ''' </summary>
    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        pnlNavigate.CtrlKey = False
        pnlNavigate.ShiftKey = False
    End Sub


End Class
End Namespace
