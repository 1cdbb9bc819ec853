' Captures page images for the selected record, either from the camera control myCannon or from a
' scanner through MyViewer, saves them as files in directories supplied by m_LocalPathFileManage,
' and keeps m_lsImage, a list of ImageInfo entries flagged for deletion or upload. The host calls
' SetArgs first, then SetIndexValue each time the selection changes; that reloads m_lsImage and
' calls OpenPic. Capture, append, replace and delete each write files, update m_lsImage, then call
' OpenPic, which refills the thumbnail panel pnlNavigate from the record's directory and shows the
' first image. Failures are written into m_sLastError, which the caller displays after a False
' return.
Imports ZALRETO

Namespace SouthCameraScan
Public Class SouthCameraScanV_WPF
    Inherits System.Windows.Forms.UserControl

    '定义变量
    Private m_bConn As Boolean = False
    ''' <summary>
    ''' Set by SetArgs; every failing path fills Type, Message and DetailMsg here before returning
    ''' False, and the event handlers pass it to ShowMsg.
    ''' </summary>
    Private m_sLastError As DalteTia.LogModule.YWMessage
    ''' <summary>
    ''' Gates the F2/F3/F4/F11 shortcuts in m_frmParent_KeyDown and sets whether thumbnails can be
    ''' dragged in AddNavigate.
    ''' </summary>
    Private m_CanWrite As Boolean
    Private m_bKeepCurLayer As Boolean
    Private m_LocalPathFileManage As LocalPathFileManageWPF
    Private m_bHasRegisterOCX As Boolean = False


    '数据变量
    Private m_dtData As DataTable
    ''' <summary>
    ''' Image entries of the current record; entries that have an IMGID are flagged with DeleteFlag
    ''' and NeedUpLoad instead of being removed.
    ''' </summary>
    Private m_lsImage As List(Of ImageInfo)
    ''' <summary>
    ''' Row index into m_dtData.DefaultView, read by ShowPageStau; it stays -1 until SetIndexValue
    ''' runs.
    ''' </summary>
    Private m_iCurSelIndex As Integer = -1
    Private m_iLastSelIndex As Integer = -1
    ''' <summary>
    ''' One-based page counter; while it is 1, AutoTakePhoto offers to overwrite existing pages, and
    ''' each auto capture increments it.
    ''' </summary>
    Private m_iCurSelPageIndex As Integer = 1
    Private m_strCurSelCLID As String = String.Empty
    ''' <summary>
    ''' Expected page count, shown as the denominator of the status text after an auto capture.
    ''' </summary>
    Private m_iCurSelCLYS As Integer = 0
    ''' <summary>
    ''' Previous trackbar value, which decides the zoom direction in trbZoom_ValueChanged.
    ''' </summary>
    Private m_iLastSelValue As Integer = 0


    Public Property ImageList() As List(Of ImageInfo)
        Get
            Return m_lsImage
        End Get
        Set(ByVal value As List(Of ImageInfo))
            m_lsImage = value
        End Set
    End Property

    ''' <summary>
    ''' Positional arguments: 0 the data table, 1 the file manager, 2 the write flag, 3 the error
    ''' object, 4 the keep-layer flag. Each is assigned by late-bound conversion, so an element of
    ''' the wrong type throws here. The method must run before any code that uses
    ''' m_LocalPathFileManage. It also limits the viewer to *.jpg files.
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
    ''' Connects only when no connection is cached; on success it switches to the photo tab and
    ''' enables the capture buttons. The return value is the connection state, so a repeated call
    ''' after a success returns True without reconnecting.
    ''' </summary>
    Public Function ConnectCamera() As Boolean
        If m_bConn = False Then
            m_bConn = myCannon.ConnectSouthCamera()
        End If

        If m_bConn Then
            tbcMain.SelectTab(tpPhoto)
            SetPhotoButton(True)

        End If
        Return m_bConn
    End Function

    ''' <summary>
    ''' The flag is cleared whatever the disconnect call does, so the next ConnectCamera always
    ''' tries again.
    ''' </summary>
    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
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
    ''' Switches between edit mode and capture mode: the editing buttons get bValue and the capture
    ''' buttons get its opposite. Edit mode also allows drops onto the panel and turns on automatic
    ''' saving of crops and editing in the viewer.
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
    ''' Expects 0 the row index, 1 the page index, 2 the record id and 3 the page count. The
    ''' previous row index is saved first. An empty page-count string keeps the old count, while a
    ''' non-numeric one throws on conversion. The image list is then reloaded for the new record and
    ''' the view refreshed.
    ''' </summary>
    Public Sub SetIndexValue(ByVal oValue() As Object)
        m_iLastSelIndex = m_iCurSelIndex
        m_iCurSelIndex = oValue(0)
        m_iCurSelPageIndex = oValue(1)
        m_strCurSelCLID = oValue(2)
        Dim strCLYS As Object = oValue(3).ToString
        If Not String.IsNullOrEmpty(strCLYS) Then
            m_iCurSelCLYS = oValue(3)
        End If

        m_lsImage = m_LocalPathFileManage.GetImageList(m_strCurSelCLID)
        OpenPic()
    End Sub

    ''' <summary>
    ''' strFileName is the target path for the new image. The scanner path passes the tsbShowUI
    ''' check state so the scanner dialog can be shown, and takes its error detail from the viewer;
    ''' the camera path only repeats the message as detail.
    ''' </summary>
    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
        If bScanner Then
            If MyViewer.Scan(0, tsbShowUI.Checked, strFileName) = False Then
                m_sLastError.Type = DalteTia.LogModule.消息类型.错误
                m_sLastError.Message = "扫描失败!"
                m_sLastError.DetailMsg = MyViewer.LastError
                Return False
            End If
        Else
            If myCannon.Capture(strFileName) = False Then
                m_sLastError.Type = DalteTia.LogModule.消息类型.错误
                m_sLastError.Message = "拍照失败!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
        End If
        Return True
    End Function

    '自动拍照和扫描
    '拍照: 当前目录+ 材料名入路径  如果新文件先 遍历删除   文件名最大号增加 拍照; 拍照属于新文件,因此 删除标志 上传标志都置true
    '扫描: 同上, 不用删除所有文件, 因此只是添加新文件; 新文件 上传标记为true
    Public Function PerformScan() As Boolean
        Return AutoTakePhoto(True)
    End Function

    ''' <summary>
    ''' Maps function keys to the capture actions and shows the error itself on failure. Keys
    ''' without a mapping return True, so the host sees no error for them.
    ''' </summary>
    Public Function PerformScan(ByVal key As Keys) As Boolean

        Dim bValue As Boolean = False
        '相当于切换到不同的标签执行不同的操作
        '或者切换到不同的按钮执行不同的操作
        Select Case key
            Case Keys.F2
                bValue = AutoTakePhoto(True)
            Case Keys.F3
                bValue = AppendTakePhoto(True)
            Case Keys.F4
                bValue = ReplaceTakePhoto(True)
            Case Keys.F11
                bValue = DelFile()
            Case Else
                bValue = True
        End Select
        If bValue = False Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Needs a record id. On page 1, if the panel already holds images, the user is asked whether
    ''' to overwrite. No returns True, so cancelling is not an error. Yes flags images known to the
    ''' server (IMGID set) for deletion and upload, drops local-only entries and empties the record
    ''' directory. The capture then goes to a path built from GetMaxXH, and that number becomes the
    ''' new entry's XH.
    ''' </summary>
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
        
        Dim strDir As String
        If String.IsNullOrEmpty(m_strCurSelCLID) Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.警告
            m_sLastError.Message = String.Format("第[{0}]条材料没有生成编号!", m_iCurSelIndex.ToString)
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        strDir = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
        Dim strPath As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        If m_iCurSelPageIndex = 1 Then
            If pnlNavigate.CellsCount > 0 Then
                If DalteTia.MessageShow.ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", DalteTia.MessageShow.MsgStyle.是可否) = MsgBoxResult.No Then
                    Return True
                Else
                    ' Walks backwards so that RemoveAt does not shift entries that have not been
                    ' visited yet.
                    For i As Integer = m_lsImage.Count - 1 To 0 Step -1
                        If Not String.IsNullOrEmpty(m_lsImage(i).IMGID) Then
                            m_lsImage(i).DeleteFlag = True
                            m_lsImage(i).NeedUpLoad = True
                        Else
                            m_lsImage.RemoveAt(i)
                        End If
                    Next
                    DalteTia.FileLib.DelDirectoryFiles(strPath)
                End If
            End If
        End If

       
        Dim iXH As Integer = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)
        Dim strNewDir As String = m_LocalPathFileManage.GetFilePath(strDir, iXH)
        
        DalteTia.FileLib.CreateDirectory(strNewDir)

        If TakePhoto(strNewDir, bScanner) = False Then
            Return False
        Else
            Dim image As New ImageInfo
            image.CLID = m_strCurSelCLID
            image.FilePath = strNewDir
            image.XH = iXH
            image.NeedUpLoad = True
            m_lsImage.Add(image)
            ' Example: on page 1 of 3 the status reads "1/3", and the counter becomes 2, so the
            ' next call skips the overwrite prompt.
            lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)
            m_iCurSelPageIndex += 1

        End If

        OpenPic()
        Return True

    End Function
    ''' <summary>
    ''' For every row that is not deleted and has a CLBH value, counts the files in that record's
    ''' local directory and writes the count into YS as text. Rows whose directory does not exist
    ''' keep their value. The sender must be a DataGrid bound to a DataView; any exception is
    ''' logged, not shown.
    ''' </summary>
    Private Sub GenYS(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim dv As DataView = dg.DataSource
            Dim dt As DataTable = dv.Table
            Dim dr As DataRow
            For Each dr In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    If IsDBNull(dr("CLBH")) Then
                        Continue For
                    End If
                    Dim strcljbh As String = dr("CLBH").ToString
                    Dim strLocalDir As String = m_LocalPathFileManage.GetLocalFileDir(strcljbh)
                    If IO.Directory.Exists(strLocalDir) Then
                        Dim i As Integer = IO.Directory.GetFiles(strLocalDir).Length
                        dr("YS") = i.ToString()
                    End If


                End If
            Next
        Catch ex As Exception
            m_sLastError.Type = DalteTia.LogModule.消息类型.系统异常
            m_sLastError.Message = "计算页数出现异常!"
            m_sLastError.DetailMsg = ex
            DalteTia.MessageShow.WriteLog(m_sLastError)
        End Try
    End Sub

    ''' <summary>
    ''' Captures into a temporary path first, so a failed capture leaves the selected image
    ''' untouched. An image that IsNew reports as new is overwritten in place. Any other image is
    ''' copied to a local path with the old file name, the entry is pointed there, and both the
    ''' temporary and the old files are deleted. Either way the entry is flagged for upload.
    ''' </summary>
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
        
        Dim selFileNames As String() = pnlNavigate.FileNames
        If selFileNames Is Nothing OrElse selFileNames.Length = 0 Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.错误
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex

        If iSelIndex = -1 Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.错误
            m_sLastError.Message = "请先选择要替换的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        Dim strNewFileName As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLID)
        DalteTia.FileLib.CreateDirectory(strNewFileName)
        If TakePhoto(strNewFileName, bScanner) = False Then
            Return False
        Else
            ' SelectedIndex indexes the full FileNames array, not only the selected names.
            Dim strOldFileName As String = selFileNames(iSelIndex)
            Dim image As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strOldFileName)
            If m_LocalPathFileManage.IsNew(strOldFileName) Then
                DalteTia.FileLib.CopyFile(strNewFileName, strOldFileName, True)
                DalteTia.FileLib.DeleteFile(strNewFileName)
            Else
                Dim strLocalFile As String = m_LocalPathFileManage.GetLocalFilePath(IO.Path.GetFileName(strOldFileName))
                DalteTia.FileLib.CopyFile(strNewFileName, strLocalFile, True)

                image.FilePath = strLocalFile
                DalteTia.FileLib.DeleteFile(strNewFileName)
                DalteTia.FileLib.DeleteFile(strOldFileName)
            End If
            image.NeedUpLoad = True

            Return OpenPic()
        End If

    End Function

    ''' <summary>
    ''' Like AutoTakePhoto but with no overwrite prompt, no record-id check and no status or
    ''' page-counter update. iXH is an Object, so its assignment to XH is late-bound.
    ''' </summary>
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean
       
        Dim strDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
       
        Dim iXH As Object = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)
        Dim strNewDir As String = m_LocalPathFileManage.GetFilePath(strDir, iXH)
       
        DalteTia.FileLib.CreateDirectory(strNewDir)
        If TakePhoto(strNewDir, bScanner) = False Then
            Return False
        Else
            Dim image As New ImageInfo
            image.CLID = m_strCurSelCLID
            image.FilePath = strNewDir
            image.XH = iXH
            image.NeedUpLoad = True
            m_lsImage.Add(image)
            OpenPic()
            Return True
        End If

    End Function

    ''' <summary>
    ''' Works on the selected files. Entries with no IMGID that IsNew reports as new leave the list
    ''' entirely; all others are flagged for deletion and upload. The file is removed from disk in
    ''' both cases. Answering No returns True, so cancelling is not an error.
    ''' </summary>
    Private Function DelFile() As Boolean
        
        Dim selFileNames As String() = pnlNavigate.SelectedFileNames
        If selFileNames Is Nothing OrElse selFileNames.Length = 0 Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.错误
            m_sLastError.Message = "请选择要删除的文件!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        If DalteTia.MessageShow.ShowMsg("确定要删除选中的文件吗?", DalteTia.MessageShow.MsgStyle.是可否) = MsgBoxResult.Yes Then
            pnlNavigate.ClearRange()
            For Each strFile As String In selFileNames
                Dim image As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFile)
                If String.IsNullOrEmpty(image.IMGID) AndAlso m_LocalPathFileManage.IsNew(strFile) Then
                    m_lsImage.Remove(image)
                Else
                    image.DeleteFlag = True
                    image.NeedUpLoad = True
                End If
                DalteTia.FileLib.DeleteFile(strFile)
            Next
            Return OpenPic()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Reloads the panel from the record directory and closes the viewer's file before the caption
    ''' is cleared. It selects and shows the first cell only when the panel has cells and nothing is
    ''' selected. An empty directory returns True with a blank viewer.
    ''' </summary>
    Private Function OpenPic() As Boolean

        '每次打开图片 都只选择第一张图片
        Dim strFileDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        AddNavigate(strFileDir)
        MyViewer.CloseCurFile()
        ClearPage()
        If pnlNavigate.CellsCount > 0 AndAlso pnlNavigate.SelectedItem Is Nothing Then
            pnlNavigate.SelectedIndex = 0
            Return ShowPic()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Reapplies the panel settings on every load. The cell height is 80% of the fit width, for
    ''' example 200 gives 160. The page labels are updated afterwards.
    ''' </summary>
    Public Sub AddNavigate(ByVal strFileDir As String)
        With pnlNavigate
            .AllowDrag = m_CanWrite
            .PageShow = True
            .MultiSelect = True
            .FixHeight = True
            .CellHeight = .FitWidth * 0.8
            .FixPerPageCount = False
            .AddFiles(strFileDir)

        End With
        SetPreNextLab()

    End Sub


    Private Sub SetPreNextLab()
        lblPre.Enabled = Not pnlNavigate.IsFirstPage
        lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub


    ''' <summary>
    ''' No selection, an empty path or a missing file returns True without showing anything. Only a
    ''' failed open gives False, with the viewer's error.
    ''' </summary>
    Private Function ShowPic() As Boolean

        '获取选择图片路径
        '显示到view控件上
        Dim iSelectIndex As Integer = pnlNavigate.SelectedIndex
        If iSelectIndex <> -1 Then

            Dim strPicPath As String = pnlNavigate.SelectedFileName
            If Not String.IsNullOrEmpty(strPicPath) Then
                If DalteTia.FileLib.IsFileExists(strPicPath, DalteTia.FileLib.路径判断条件.文件) Then
                    If Not MyViewer.OpenFile(strPicPath) Then
                        m_sLastError.Type = DalteTia.LogModule.消息类型.错误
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
        ' The row is looked up in DefaultView order, so m_iCurSelIndex must be a valid view index;
        ' -1 throws. Example: selected index 0 with 5 cells gives page 1/5.
        Dim strLXMC As String = m_dtData.DefaultView.Item(m_iCurSelIndex).Row("SJMC").ToString()
        labPicName.Text = String.Format("{0}——第{1}/{2}页", strLXMC, (pnlNavigate.SelectedIndex + 1).ToString, pnlNavigate.CellsCount.ToString())

    End Sub

    ''' <summary>
    ''' Reloads only when the browse tab becomes active.
    ''' </summary>
    Private Sub TabChange()
        If tbcMain.SelectedTab Is tpBrow Then
            If OpenPic() = False Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
        End If
    End Sub

    Private Sub AutoGotoNextFile()

    End Sub

    ''' <summary>
    ''' Moves the selection one cell forward. With 5 cells and index 4 it returns False; from -1 it
    ''' selects cell 0.
    ''' </summary>
    Private Function GotoNextPage() As Boolean
        Dim iSel As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount
        If iSel < iCount - 1 Then
            iSel += 1
            pnlNavigate.SelectedIndex = iSel
            ShowPic()
            Return True

        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns False at index 0 or -1; otherwise it selects and shows the previous cell.
    ''' </summary>
    Private Function GotoPrePage() As Boolean
        Dim iSel As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount
        If iSel > 0 Then
            iSel -= 1
            pnlNavigate.SelectedIndex = iSel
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
    ''' Saves only when the viewer has a file open, then redraws that thumbnail so it matches the
    ''' saved file.
    ''' </summary>
    Private Sub SavePIC()

        Dim strFileName As String = MyViewer.CurFileName
        If Not String.IsNullOrEmpty(strFileName) Then
            MyViewer.SaveCurFile()
            RefreshCell()
        End If
    End Sub

    ''' <summary>
    ''' bRefresh decides whether the thumbnail is redrawn after the cropped image is saved.
    ''' </summary>
    Private Sub SaveCutPIC(ByVal bRefresh As Boolean)
        MyViewer.CutSave()
        If bRefresh Then
            RefreshCell()
        End If
    End Sub
    ''' <summary>
    ''' Accepts drag data only when it carries an Integer array.
    ''' </summary>
    Private Function IsPnlDataValidate(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean
        If e.Data.GetDataPresent(GetType(Integer())) Then
            Return True
        End If
        Return False
    End Function

    Private Sub PnlNavDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)

    End Sub

    Public Function RefreshPic() As Boolean
        Return OpenPic()
    End Function
    Private Sub btnSavePic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePic.Click
        SavePIC()
    End Sub

    ''' <summary>
    ''' Pages the thumbnail panel without changing the selected image, then updates which page
    ''' labels are enabled.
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
    ''' Clicking a thumbnail shows its image, and an open failure is reported at once.
    ''' </summary>
    Private Sub pnlNavigate_CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
        If Not ShowPic() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub

   
    Private Sub pnlNavigate_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
        PnlNavDragDrop(e)
    End Sub

    Private Sub btnCancelCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelCut.Click
        MyViewer.CancelEdit()
    End Sub

    Private Sub btnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCut.Click
        MyViewer.CutPIC()
    End Sub

    Private Sub btnPickUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickUp.Click
        MyViewer.PickUpColor()
    End Sub

    Private Sub btnClearDirty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDirty.Click
        MyViewer.CleanPIC()
    End Sub

    Private Sub btnRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate.Click
        MyViewer.Rotate(90)
    End Sub

    Private Sub btnDrag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrag.Click
        MyViewer.DragPic()
    End Sub

    Private Sub btnCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCorrect.Click
        MyViewer.CorrectPIC()
    End Sub

    ''' <summary>
    ''' Double-clicking saves the current crop without redrawing the thumbnail.
    ''' </summary>
    Private Sub MyViewer_DblClickdotNet(ByVal classPtr As Integer, ByVal objID As Integer) Handles MyViewer.DblClickdotNet
        SaveCutPIC(False)
        AutoGotoNextFile()
    End Sub

    ''' <summary>
    ''' KeyCode is compared with character codes; a Shift value of 2 is the Ctrl modifier mask of
    ''' ActiveX key events.
    ''' </summary>
    Private Sub MyViewer_KeyDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal KeyCode As Short, ByVal Shift As Short) Handles MyViewer.KeyDowndotNet
        Select Case KeyCode

            Case 88  'X 表示剪切并自动保存 
                If Shift = 2 Then
                    SaveCutPIC(False)
                    AutoGotoNextFile()
                End If
            Case 83  'S 表示保存        
                If Shift = 2 Then
                    SavePIC()

                End If
            Case Keys.Enter
                AutoGotoNextFile()
            Case Keys.PageDown, Keys.Enter
                GotoNextPage()
            Case Keys.PageUp
                GotoPrePage()
            Case 90 'Z 表示撤销
                If Shift = 2 Then
                    MyViewer.Undo()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Despite its name, this handles SelectedIndexChanged, so each tab switch runs TabChange.
    ''' </summary>
    Private Sub tbcMain_TabIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
        TabChange()
    End Sub


    ''' <summary>
    ''' The wait cursor covers the delete, and a failure shows m_sLastError.
    ''' </summary>
    Private Sub btnDelPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPic.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not DelFile() Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Zooms one step per change whatever the distance, for example 3 to 5 gives one ZoomIn. An
    ''' equal or smaller value zooms out.
    ''' </summary>
    Private Sub trbZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbZoom.ValueChanged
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
        Cursor.Current = Cursors.WaitCursor
        MyViewer.FitView()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnOri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOri.Click
        Cursor.Current = Cursors.WaitCursor
        MyViewer.OrgZoom()
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' The capture buttons pass False, so the camera control takes the photo instead of the
    ''' scanner.
    ''' </summary>
    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click

        Cursor.Current = Cursors.WaitCursor
        If Not AutoTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Cursor.Current = Cursors.WaitCursor
        If Not AppendTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Cursor.Current = Cursors.WaitCursor
        If Not ReplaceTakePhoto(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
        Cursor.Current = Cursors.WaitCursor
        If Not DelFile() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets the Windows locale id for US English before opening the camera's property page.
    ''' </summary>
    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
        myCannon.LangID = 1033
        myCannon.ShowPropertyPage()

    End Sub


    ''' <summary>
    ''' Gives the viewer this control's window handle as a 32-bit value for scanner dialogs.
    ''' </summary>
    Private Sub SouthCameraScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyViewer.ScanHandle = Me.Handle.ToInt32
    End Sub

    ''' <summary>
    ''' One handler serves several toolstrip buttons and dispatches on the sender's Name. The
    ''' scanner selection and setup branches fill m_sLastError themselves, because their calls
    ''' report only a Boolean.
    ''' </summary>
    Private Sub tsbScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReplaceScan.Click, tsbScan.Click, tsbSelScanner.Click, tsbScannerSet.Click, tspScanAll.Click, tspScanOneKey.Click, tsbDel.Click, tsbAddScan.Click
        Cursor.Current = Cursors.WaitCursor
        Dim bValue As Boolean = False
        Select Case CType(sender, ToolStripButton).Name
            Case tsbScan.Name
                bValue = AutoTakePhoto(True)
            Case tsbAddScan.Name
                bValue = AppendTakePhoto(True)
            Case tsbReplaceScan.Name
                bValue = ReplaceTakePhoto(True)
            Case tsbDel.Name
                bValue = DelFile()
            Case tsbSelScanner.Name
                bValue = MyViewer.SelectScanner()
                If Not bValue Then
                    m_sLastError.Type = DalteTia.LogModule.消息类型.错误
                    m_sLastError.Message = "选择扫描仪出现异常!"
                    m_sLastError.DetailMsg = MyViewer.LastError
                End If
            Case tsbScannerSet.Name
                bValue = MyViewer.SetScanParam()
                If Not bValue Then
                    m_sLastError.Type = DalteTia.LogModule.消息类型.错误
                    m_sLastError.Message = "选择扫描仪出现异常!"
                    m_sLastError.DetailMsg = MyViewer.LastError
                End If
        End Select
        If Not bValue Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' When writing is allowed, the function keys click the toolstrip buttons, so shortcuts run
    ''' through the same handler as mouse clicks. The Ctrl and Shift state is always passed to the
    ''' panel for multi-select.
    ''' </summary>
    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If m_CanWrite Then

            '如果有权限写,才能进行下面的操作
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
    ''' Clears both modifiers on any key release, so multi-select ends with the key press.
    ''' </summary>
    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        pnlNavigate.CtrlKey = False
        pnlNavigate.ShiftKey = False
    End Sub

   
    
End Class
End Namespace
