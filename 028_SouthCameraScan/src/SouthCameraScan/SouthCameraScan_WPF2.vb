' Runs a camera-capture panel. It connects the camera control, captures photos into per-record
' local folders, and keeps an in-memory ImageInfo list in step with the files on disk, so later
' processing can tell which images are new, replaced or deleted. Callers first supply context
' through SetArgs: the data table, the file manager, the write flag and a shared error object.
' They then pick a record through SetIndexValue, which loads that record's image list and shows
' its folder in the thumbnail panel. The capture actions (auto, append, replace) and delete are
' reached by buttons or by PerformScan's function keys; on failure they fill m_sLastError and
' return False, and each successful capture or confirmed delete ends by calling OpenPic to reload
' the thumbnails.
Imports System.IO
Imports DalteTia.MessageShow
Imports DalteTia.LogModule
Imports DalteTia.Macro
Imports DalteTia.FileLib

Namespace SouthCameraScan
Public Class SouthCameraScan_WPF2
    ''' <summary>
    ''' Lets ConnectCamera call the control's connect method only while this is False;
    ''' DisConnectCamera resets it so the next connect tries again.
    ''' </summary>
    Private m_bConn As Boolean = False
    ''' <summary>
    ''' Supplied by the caller through SetArgs and never created here. Failing methods fill Type,
    ''' Message and DetailMsg in place and return False, and the handlers and PerformScan pass it to
    ''' ShowMsg, so SetArgs must run before any failure path.
    ''' </summary>
    Private m_sLastError As YWMessage
    ''' <summary>
    ''' Set by SetArgs; AddNavigate copies it to the panel's AllowDrag each time thumbnails are
    ''' reloaded.
    ''' </summary>
    Private m_CanWrite As Boolean
    Private m_bKeepCurLayer As Boolean
    ''' <summary>
    ''' Resolves every local path used here (record folder, file path from a sequence number,
    ''' temporary file) and looks up ImageInfo entries by path; it must be set by SetArgs before
    ''' SetIndexValue or any capture.
    ''' </summary>
    Private m_LocalPathFileManage As LocalPathFileManageWPF

#Region " Designer生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        'InitializeComponent()调用之后添加任何初始化

    End Sub

#End Region

    Dim m_bHasRegisterOCX As Boolean = False
    ''' <summary>
    ''' ShowPageStau reads the SJMC column from this table's default view at m_iCurSelIndex.
    ''' </summary>
    Dim m_dtData As DataTable
    ''' <summary>
    ''' Images of the current record, replaced on each SetIndexValue. Captures append entries with
    ''' NeedUpLoad set, and deletes either drop an entry or flag it with DeleteFlag, depending on
    ''' its IMGID.
    ''' </summary>
    Dim m_lsImage As List(Of ImageInfo)
    ''' <summary>
    ''' Stays -1 until SetIndexValue runs; SetIndexValue moves the previous value into
    ''' m_iLastSelIndex before overwriting it.
    ''' </summary>
    Dim m_iCurSelIndex As Integer = -1
    Dim m_iLastSelIndex As Integer = -1
    ''' <summary>
    ''' Page counter for AutoTakePhoto. A value of 1 marks the first page and triggers the overwrite
    ''' prompt, and each successful auto capture increments it.
    ''' </summary>
    Dim m_iCurSelPageIndex As Integer = 1
    Dim m_strCurSelCLID As String = String.Empty
    ''' <summary>
    ''' Total shown as the denominator of the status text; it keeps its previous value when
    ''' SetIndexValue receives an empty fourth item.
    ''' </summary>
    Dim m_iCurSelCLYS As Integer = 0

    Public Property ImageList() As List(Of ImageInfo)
        Get
            Return m_lsImage
        End Get
        Set(ByVal value As List(Of ImageInfo))
            m_lsImage = value
        End Set
    End Property

    ''' <summary>
    ''' Expects at least five items in this fixed order: data table, file manager, write flag, error
    ''' object, keep-layer flag. A wrong type in any slot makes CType or CBool throw.
    ''' </summary>
    Public Sub SetArgs(ByVal oValue() As Object)
        m_dtData = CType(oValue(0), DataTable)
        m_LocalPathFileManage = CType(oValue(1), LocalPathFileManageWPF)
        m_CanWrite = CBool(oValue(2))
        m_sLastError = CType(oValue(3), YWMessage)
        m_bKeepCurLayer = CBool(oValue(4))
    End Sub

    ''' <summary>
    ''' Replaces only the table; the other context set by SetArgs is kept.
    ''' </summary>
    Public Sub SetDataSource(ByVal dt As DataTable)
        m_dtData = dt
    End Sub

    Public Sub SetKeepCurLayer(ByVal bKeep As Boolean)
    End Sub

    ''' <summary>
    ''' Repeated calls do not reconnect once connected. On success the photo tab is selected and the
    ''' capture buttons are enabled, and the connection state is returned either way.
    ''' </summary>
    Public Function ConnectCamera() As Boolean
        If Not m_bConn Then m_bConn = myCannon.ConnectSouthCamera()
        If m_bConn Then
            tbcMain.SelectTab(tpPhoto)
            SetPhotoButton(True)
        End If

        Return m_bConn
    End Function

    ''' <summary>
    ''' Passes bDispose straight to the control and clears the flag whether or not disconnecting
    ''' succeeded.
    ''' </summary>
    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
        myCannon.DisConnectSouthCamera(bDispose)
        m_bConn = False
    End Sub

    Private Sub SetBrowButton(ByVal bBrow As Boolean)

    End Sub

    Private Sub SetPhotoButton(ByVal bPhoto As Boolean)
        btnPhoto.Enabled = bPhoto
        btnAppend.Enabled = bPhoto
    End Sub

    ''' <summary>
    ''' Toggles between browse and capture states. For example, True disables btnPhoto and btnAppend
    ''' and allows dropping onto the panel; False enables the buttons and forbids dropping.
    ''' </summary>
    Public Sub SetDataForm1(ByVal bValue As Boolean)
        SetBrowButton(bValue)
        SetPhotoButton(Not bValue)
        ClearPage()
        pnlNavigate.AllowDrop = bValue

    End Sub

    Public Sub SetWriteable(ByVal bValue As Boolean)
    End Sub

    Public Sub CannonFocus()
        myCannon.Focus()
    End Sub

    ''' <summary>
    ''' Selects a record from an array of index, page index, record id and page total. It then
    ''' reloads that record's image list from the file manager and refreshes the thumbnails, so
    ''' later captures and deletes edit the new record's list.
    ''' </summary>
    Public Sub SetIndexValue(ByVal oValue() As Object)
        m_iLastSelIndex = m_iCurSelIndex
        m_iCurSelIndex = CInt(oValue(0))
        m_iCurSelPageIndex = CInt(oValue(1))
        m_strCurSelCLID = CStr(oValue(2))
        ' A DBNull fourth item turns into an empty string here, so the CInt below is skipped
        ' rather than failing.
        Dim obj As Object = oValue(3).ToString
        If Not String.IsNullOrEmpty(CStr(obj)) Then
            m_iCurSelCLYS = CInt(oValue(3))
        End If

        m_lsImage = m_LocalPathFileManage.GetImageList(m_strCurSelCLID)
        OpenPic()
    End Sub

    ''' <summary>
    ''' Writes one capture to strFileName. When bScanner is True it returns False with an error and
    ''' never touches the camera; otherwise a False result from Capture fills the shared error.
    ''' </summary>
    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
        If bScanner Then
            m_sLastError.Type = 消息类型.ERR
            m_sLastError.Message = "扫描失败!"
            m_sLastError.DetailMsg = "不支持扫描!"
            Return False
        Else
            If Not myCannon.Capture(strFileName) Then
                m_sLastError.Type = 消息类型.ERR
                m_sLastError.Message = "拍照失败!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same call as the F2 key path, but the error is not shown here; the caller reads
    ''' m_sLastError.
    ''' </summary>
    Public Function PerformScan() As Boolean
        Return AutoTakePhoto(True)
    End Function

    ''' <summary>
    ''' F2 captures the next page, F3 appends, F4 replaces the selected image and F11 deletes the
    ''' selection, all with bScanner True; any other key counts as success. Unlike the parameterless
    ''' overload, failures are shown before returning False.
    ''' </summary>
    Public Function PerformScan(ByVal key As Keys) As Boolean
        Dim bResult As Boolean = False
        Select Case key
            Case Keys.F2
                bResult = AutoTakePhoto(True)
            Case Keys.F3
                bResult = AppendTakePhoto(True)
            Case Keys.F4
                bResult = ReplaceTakePhoto(True)
            Case Keys.F11
                bResult = DelFile()
            Case Else
                bResult = True
        End Select

        If Not bResult Then
            ShowMsg(m_sLastError)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Captures the next page of the current record. With no record id it stores an INFOR message
    ''' and falls through to False. On page 1 with thumbnails already present the user is asked to
    ''' overwrite: answering No returns True with nothing captured, and any other answer clears the
    ''' record first.
    ''' </summary>
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
        If String.IsNullOrEmpty(m_strCurSelCLID) Then
            m_sLastError.Type = 消息类型.INFOR
            m_sLastError.Message = String.Format("第[{0}]条材料没有生成编号!", m_iCurSelIndex.ToString)
            m_sLastError.DetailMsg = m_sLastError.Message
        Else
            Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
            Dim strSLCLLocalFileDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
            If m_iCurSelPageIndex = 1 Then
                If pnlNavigate.CellsCount > 0 Then
                    If Not ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", MsgStyle.sYesNo) = MsgBoxResult.No Then
                        ' Walks backwards so RemoveAt does not shift entries not yet visited.
                        ' Entries with an IMGID stay, flagged for deletion and upload, while the
                        ' rest are dropped; for example, [A with id, B without] becomes [A
                        ' flagged].
                        For i = m_lsImage.Count - 1 To 0 Step -1
                            If Not String.IsNullOrEmpty(m_lsImage(i).IMGID) Then
                                m_lsImage(i).DeleteFlag = True
                                m_lsImage(i).NeedUpLoad = True
                            Else
                                m_lsImage.RemoveAt(i)
                            End If
                        Next

                        ' Clears the same folder that OpenPic reloads into the panel afterwards.
                        DelDirectoryFiles(strSLCLLocalFileDir)
                    Else
                        Return True
                    End If
                End If
            End If

            ' The new file path comes from the record's maximum sequence number; CreateDirectory
            ' is given the full file path, not a folder.
            Dim iMaxXh As Integer = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)
            Dim strFileName As String = m_LocalPathFileManage.GetFilePath(strLocalFileDir, CStr(iMaxXh))
            CreateDirectory(strFileName)

            If Not TakePhoto(strFileName, bScanner) Then
                Return False
            Else
                Dim objNewImage As New ImageInfo
                objNewImage.CLID = m_strCurSelCLID
                objNewImage.FilePath = strFileName
                objNewImage.XH = iMaxXh
                objNewImage.NeedUpLoad = True
                m_lsImage.Add(objNewImage)

                ' The status is written before the increment, so page index 1 with a total of 5
                ' shows "1/5" and the index then becomes 2.
                lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)

                m_iCurSelPageIndex += 1

                OpenPic()

                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Handler for a DataGrid bound to a DataView. For each row that is not deleted and has a CLBH,
    ''' it counts the files in that record's local folder and writes the count to YS; rows whose
    ''' folder is missing keep their value. Exceptions are logged, not shown.
    ''' </summary>
    Private Sub GenYS(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim dt As DataTable = CType(dg.DataSource, DataView).Table
            For Each dr As DataRow In dt.Rows
                ' Reading fields of a deleted DataRow throws, so those rows are skipped.
                If Not dr.RowState = DataRowState.Deleted Then
                    If IsDBNull(dr("CLBH")) Then Continue For
                    Dim strCLBH As String = dr("CLBH").ToString()
                    Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(strCLBH)
                    If System.IO.Directory.Exists(strLocalFileDir) Then
                        Dim iFileCount As Integer = System.IO.Directory.GetFiles(strLocalFileDir).Length
                        dr("YS") = iFileCount.ToString()
                    End If
                End If
            Next
        Catch ex As System.Exception
            m_sLastError.Type = 消息类型.EXCEPTION
            m_sLastError.Message = "计算页数出现异常!"
            m_sLastError.DetailMsg = ex
            WriteLog(m_sLastError)
        End Try
    End Sub

    ''' <summary>
    ''' Needs thumbnails and a selected one. The capture goes to a temporary file first, so a failed
    ''' capture leaves the existing image untouched.
    ''' </summary>
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
        Dim arrFiles() As String = pnlNavigate.FileNames
        If arrFiles Is Nothing OrElse arrFiles.Length = 0 Then
            m_sLastError.Type = 消息类型.ERR
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex
        If iSelIndex = -1 Then
            m_sLastError.Type = 消息类型.ERR
            m_sLastError.Message = "请先选择要替换的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Dim strTmpFile As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLID)
        CreateDirectory(strTmpFile)

        If Not TakePhoto(strTmpFile, bScanner) Then
            Return False
        Else
            Dim strOldFileName As String = arrFiles(iSelIndex)
            Dim objImage As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strOldFileName)
            ' A file the manager reports as new is overwritten in place. Otherwise the capture is
            ' copied to a path built from the old file name, the entry is repointed there and the
            ' old file is deleted. Either way the entry is flagged for upload.
            If m_LocalPathFileManage.IsNew(strOldFileName) Then
                CopyFile(strTmpFile, strOldFileName, True)

                DeleteFile(strTmpFile)
            Else
                Dim strNewFile As String = m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strOldFileName))
                CopyFile(strTmpFile, strNewFile, True)
                objImage.FilePath = strNewFile

                DeleteFile(strTmpFile)
                DeleteFile(strOldFileName)
            End If

            objImage.NeedUpLoad = True
            Return OpenPic()
        End If
    End Function

    ''' <summary>
    ''' Works like AutoTakePhoto without the record-id check, the overwrite prompt or the page
    ''' counter and status update. The sequence number is held as Object, so CStr and CInt convert
    ''' it for the path and the XH field.
    ''' </summary>
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean
        Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
        Dim iMaxXh As Object = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)

        Dim strFileName As String = m_LocalPathFileManage.GetFilePath(strLocalFileDir, CStr(iMaxXh))
        CreateDirectory(strFileName)

        If Not TakePhoto(strFileName, bScanner) Then
            Return False
        Else
            Dim objNewImage As New ImageInfo
            objNewImage.CLID = m_strCurSelCLID
            objNewImage.FilePath = strFileName
            objNewImage.XH = CInt(iMaxXh)
            objNewImage.NeedUpLoad = True
            m_lsImage.Add(objNewImage)

            OpenPic()

            Return True
        End If
    End Function

    ''' <summary>
    ''' Works on the panel's multi-selection. Declining the confirmation returns True with nothing
    ''' changed.
    ''' </summary>
    Private Function DelFile() As Boolean
        Dim arrFiles() As String = pnlNavigate.SelectedFileNames
        If arrFiles Is Nothing OrElse arrFiles.Length = 0 Then
            m_sLastError.Type = 消息类型.ERR
            m_sLastError.Message = "请选择要删除的文件!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        If ShowMsg("确定要删除选中的文件吗?", MsgStyle.sYesNo) = MsgBoxResult.Yes Then
            ' The panel is emptied before the files go; OpenPic refills it from the folder at the
            ' end.
            pnlNavigate.ClearRange()
            For Each strFileName As String In arrFiles
                Dim objImage As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFileName)
                ' Only entries with no IMGID whose file is still new leave the list; all others
                ' are flagged for deletion and upload. The file on disk is deleted in both cases.
                If String.IsNullOrEmpty(objImage.IMGID) AndAlso
                    m_LocalPathFileManage.IsNew(strFileName) Then
                    m_lsImage.Remove(objImage)
                Else
                    objImage.DeleteFlag = True
                    objImage.NeedUpLoad = True
                End If

                DeleteFile(strFileName)
            Next

            Return OpenPic()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reloads the current record's folder into the panel and clears the page label. If there are
    ''' cells but no selection, the first cell is selected and shown; the result is True on every
    ''' path here because ShowPic returns True.
    ''' </summary>
    Private Function OpenPic() As Boolean
        Dim strLocalSlclFileDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        AddNavigate(strLocalSlclFileDir)
        ClearPage()

        If pnlNavigate.CellsCount > 0 AndAlso _
           pnlNavigate.SelectedItem Is Nothing Then
            pnlNavigate.SelectedIndex = 0
            Return ShowPic()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reapplies the panel layout on every reload before adding files. Cell width is 80% of
    ''' FitHeight, so a FitHeight of 200 gives cells 160 wide.
    ''' </summary>
    Private Sub AddNavigate(ByVal strFileDir As String)
        With pnlNavigate
            .AllowDrag = m_CanWrite
            .PageShow = True
            .MultiSelect = True
            .CellVSep = 10
            .CellSep = 8
            .FixWidth = True
            .CellWidth = CInt(.FitHeight * 0.8)
            .FixPerPageCount = False
            .AddFiles(strFileDir)
        End With

        SetPreNextLab()
    End Sub

    ''' <summary>
    ''' The arrows are disabled at the first and last panel page respectively.
    ''' </summary>
    Private Sub SetPreNextLab()
        lblPre.Enabled = Not pnlNavigate.IsFirstPage
        lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub

    ''' <summary>
    ''' Shows the selected file only if it still exists on disk; otherwise the picture box keeps its
    ''' previous image.
    ''' </summary>
    Private Function ShowPic() As Boolean
        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex
        If iSelIndex <> -1 Then
            Dim strSelectFile As String = pnlNavigate.SelectedFileName
            If Not String.IsNullOrEmpty(strSelectFile) Then
                If IsFileExists(strSelectFile) Then
                    picView.ImageLocation = strSelectFile
                End If
            End If
        End If

        Return True
    End Function

    Public Sub ViewerOpenFile(ByVal strFileName As String)
    End Sub

    Private Sub ClearPage()
        labPicName.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Builds a 1-based page label; for example, selected index 2 among 5 cells gives "3/5".
    ''' m_iCurSelIndex must be a valid row of the default view.
    ''' </summary>
    Private Sub ShowPageStau()
        Dim strAllName As String = m_dtData.DefaultView(m_iCurSelIndex).Row("SJMC").ToString
        labPicName.Text = String.Format("{0}——第{1}/{2}页", strAllName, (pnlNavigate.SelectedIndex + 1).ToString, pnlNavigate.CellsCount.ToString)

    End Sub

    ''' <summary>
    ''' Reloads only on the browse tab. OrElse skips OpenPic when no record is selected, and the
    ''' error is shown only if OpenPic returns False.
    ''' </summary>
    Private Sub TabChange()
        If tbcMain.SelectedTab Is tpBrow Then
            If Not (String.IsNullOrEmpty(m_strCurSelCLID) OrElse _
             OpenPic()) Then
                ShowMsg(m_sLastError)
            End If
        End If

    End Sub

    Private Sub AutoGotoNextFile()

    End Sub

    ''' <summary>
    ''' Steps the selection one cell forward. At the last cell nothing changes and False is
    ''' returned; for example, index 4 of 5 cells returns False.
    ''' </summary>
    Private Function GotoNextPage() As Boolean
        Dim iCurIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCells As Integer = pnlNavigate.CellsCount

        If iCurIndex < iCells - 1 Then
            iCurIndex = iCurIndex + 1
            pnlNavigate.SelectedIndex = iCurIndex
            ShowPic()
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Steps one cell back, returning False without change at index 0.
    ''' </summary>
    Private Function GotoPrePage() As Boolean
        Dim iCurIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCells As Integer = pnlNavigate.CellsCount

        If iCurIndex > 0 Then
            iCurIndex = iCurIndex - 1
            pnlNavigate.SelectedIndex = iCurIndex
            ShowPic()
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub RefreshCell()
        pnlNavigate.RefreshCell(pnlNavigate.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Accepts a drag only when its data carries an Int32 array.
    ''' </summary>
    Private Function IsPnlDataValidate(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        If e.Data.GetDataPresent(GetType(System.Int32())) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub PnlNavDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
    End Sub

    Public Function RefreshPic() As Boolean
        Return OpenPic()
    End Function

#Region "控件事件"

    ''' <summary>
    ''' Both page labels move the panel by a whole page and then recompute which arrows are enabled.
    ''' </summary>
    Private Sub lblPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPre.Click
        pnlNavigate.GotoPrePage()
        SetPreNextLab()
    End Sub

    Private Sub lblNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNext.Click
        pnlNavigate.GotoNextPage()
        SetPreNextLab()
    End Sub

    Private Sub pnlNavigate_CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
        If Not ShowPic() Then
            ShowMsg(m_sLastError)
        End If
    End Sub

    Private Sub pnlNavigate_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
        PnlNavDragDrop(e)
    End Sub

    Private Sub tbcMain_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
        TabChange()
    End Sub

    Private Sub btnDelPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPic.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            If Not DelFile() Then
                ShowMsg(m_sLastError)
            End If

            Cursor.Current = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SouthCameraScan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    End Sub

    Private Sub SouthCameraScan_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    End Sub

    ''' <summary>
    ''' Button-driven captures pass bScanner False, so they use the camera.
    ''' </summary>
    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click
        Cursor.Current = Cursors.WaitCursor

        If Not AutoTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Cursor.Current = Cursors.WaitCursor

        If Not AppendTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Cursor.Current = Cursors.WaitCursor
        If Not ReplaceTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
        Cursor.Current = Cursors.WaitCursor
        If Not DelFile() Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
        myCannon.LangID = 1033
        myCannon.ShowPropertyPage()
    End Sub

    Private Sub SouthCameraScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub tsbScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Cursor.Current = Cursors.WaitCursor
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mirrors the parent form's Ctrl and Shift state into the panel, which uses it for
    ''' multi-selection.
    ''' </summary>
    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        pnlNavigate.CtrlKey = e.Control
        pnlNavigate.ShiftKey = e.Shift
    End Sub

    ''' <summary>
    ''' Clears both flags on any key release, even if the other modifier is still held.
    ''' </summary>
    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        pnlNavigate.CtrlKey = False
        pnlNavigate.ShiftKey = False
    End Sub

#End Region
End Class
End Namespace
