' A WinForms user control that captures page images for the selected row of a material grid, from
' either the myCannon camera control or the MyViewer scanner control. It stores the images as
' files in a per-row local folder and lets the user browse, reorder, crop, rotate and delete them.
' The host must first call SetArgs to pass in the dataset, file manager, write flag, shared error
' object and grid, and then SetIndexValue to say which row, page and CLBH value are current. Each
' capture or edit builds an ordered path list, hands it to LocalPathFileManage, and then calls
' OpenPic to reload the thumbnail panel and the viewer. Failures fill the shared m_sLastError and
' return False; the calling handler shows the message with ShowMsg.
Imports ElneFen
Imports DalteTia.MessageShow
Imports DalteTia
Imports DalteTia.LogModule
Namespace SouthCameraScan
Public Class SouthCameraScan
    ''' <summary>
    ''' Set only by a successful ConnectCamera and cleared only by DisConnectCamera, so repeated
    ''' ConnectCamera calls do not reconnect.
    ''' </summary>
    Private m_bConn As Boolean = False
    ''' <summary>
    ''' The grid comes from the host through SetArgs. It is declared WithEvents so that GenYS runs
    ''' on its CurrentCellChanged, and capture code moves its current row to go on to the next
    ''' material.
    ''' </summary>
    Private WithEvents m_dgSJCL As ZALRETO.FCDataGrid
    ''' <summary>
    ''' Shared error object from the host. Failing methods fill Type, Message and, usually,
    ''' DetailMsg before returning False, and the button handlers pass it to ShowMsg.
    ''' </summary>
    Private m_sLastError As YWMessage
    ''' <summary>
    ''' Controls whether the parent form's function keys start scans and whether thumbnails can be
    ''' dragged (see AddNavigate).
    ''' </summary>
    Private m_CanWrite As Boolean
    Private m_LocalPathFileManage As LocalPathFileManage
    Private m_dsData As DataSet
    Private m_bKeepCurLayer As Boolean
    ''' <summary>
    ''' The top-level form, captured in SetArgs so that its KeyDown and KeyUp events reach the
    ''' handlers at the end of this class.
    ''' </summary>
    Private WithEvents m_frmParent As Form
    Private m_bHasRegisterOCX As Boolean = False
    Private m_iCurSelIndex As Integer = -1 '当前选中行索引
    ''' <summary>
    ''' The previously selected grid row; it is unselected before the grid moves to another row.
    ''' </summary>
    Private m_iLastSelIndex As Integer = -1
    ''' <summary>
    ''' Starts at 1. AutoTakePhoto advances it after each successful capture, so the next capture is
    ''' written under the next page number.
    ''' </summary>
    Private m_iCurSelPageIndex As Integer = 1 '当前选择第几页
    ''' <summary>
    ''' The key passed to every LocalPathFileManage call to find the current row's folder. An empty
    ''' value means the row has not been saved, and AutoTakePhoto refuses it.
    ''' </summary>
    Private m_strCurSelCLBH As String = String.Empty
    ''' <summary>
    ''' The expected page count of the current row. When it is 0, AutoTakePhoto never moves on to
    ''' the next row by itself and only keeps raising the page index.
    ''' </summary>
    Private m_iCurSelCLYS As Integer = 0
    ''' <summary>
    ''' Arguments are read by position: 0 dataset, 1 file manager, 2 write flag, 3 error object, 4
    ''' grid, 5 keep-layer flag. It must run before any capture or display method, because those
    ''' methods dereference these fields.
    ''' </summary>
    Public Sub SetArgs(ByVal oValue() As Object)
        m_dsData = oValue(0)
        m_LocalPathFileManage = oValue(1)
        m_CanWrite = CBool(oValue(2))
        m_sLastError = oValue(3)
        m_dgSJCL = oValue(4)
        m_bKeepCurLayer = CBool(oValue(5))
        Me.MyViewer.KeepCurLayer = m_bKeepCurLayer
        Me.MyViewer.FilterExtend = "*.jpg"
        ' TopLevelControl is Nothing until the control sits inside a form; in that case no parent
        ' key handler is attached and the F2/F3/F4/F11 shortcuts do nothing.
        m_frmParent = Me.TopLevelControl
    End Sub
    Public Sub SetKeepCurLayer(ByVal bKeep As Boolean)
        MyViewer.KeepCurLayer = bKeep
    End Sub
    Public Function ConnectCamera() As Boolean
        ' Connects only once. While m_bConn is True, later calls skip ConnectSouthCamera and only
        ' switch to the photo tab and enable the capture buttons.
        If m_bConn = False Then
            m_bConn = Me.myCannon.ConnectSouthCamera()
        End If
        If m_bConn Then
            Me.tbcMain.SelectTab(tpPhoto)

            SetPhotoButton(True)
        End If
        Return m_bConn
    End Function
    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
        Me.myCannon.DisConnectSouthCamera(bDispose)
        ' Cleared whatever the camera call does, so the next ConnectCamera call tries to connect
        ' again.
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
    ''' True switches to browse mode: edit buttons on, capture buttons off, thumbnail dropping
    ''' allowed, viewer auto-save on cut and editing allowed. False reverses every one of these.
    ''' </summary>
    Public Sub SetDataForm1(ByVal bValue As Boolean)
        SetBrowButton(bValue)
        SetPhotoButton(Not bValue)

        ClearPage()
        pnlNavigate.AllowDrop = bValue 'true为浏览表单设置，在浏览表单下可以拉动
        Me.MyViewer.CutAutoSave = bValue 'true为浏览表单设置,在浏览表单下可以自动保存
        MyViewer.AllowEdit = bValue
    End Sub
    Public Sub SetWriteable(ByVal bValue As Boolean)
        ' Enables or disables only the zoom and view-size controls; the capture and edit buttons
        ' are left as they are.
        trbZoom.Enabled = bValue '放大工具条
        btnFitView.Enabled = bValue '最佳大小
        btnOri.Enabled = bValue '实际大小
    End Sub
    Public Sub CannonFocus()
        myCannon.Focus()
    End Sub
    ''' <summary>
    ''' Arguments are read by position: 0 current row, 1 last row, 2 page index, 3 CLBH value, 4
    ''' page count. Besides AutoTakePhoto and ScanOneKey, which write the page index, this is the
    ''' only place these fields change.
    ''' </summary>
    Public Sub SetIndexValue(ByVal oValue() As Object)
        Me.m_iCurSelIndex = oValue(0)
        m_iLastSelIndex = oValue(1)
        m_iCurSelPageIndex = oValue(2)
        m_strCurSelCLBH = oValue(3)
        m_iCurSelCLYS = CInt(oValue(4))
    End Sub
#Region "拍照相关"
    ''' <summary>
    ''' 调用相机方法拍照
    ''' </summary>
    ''' <param name="strFileName">拍照的全路径文件名</param>
    ''' <param name="bScanner">按扫描还是相机</param>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
        ' The scanner path calls MyViewer.Scan with 0 and the checked state of tsbShowUI, and on
        ' failure uses the viewer's LastError as detail. The camera path has no detail text, so it
        ' repeats the message instead.
        If bScanner Then
            If MyViewer.Scan(0, tsbShowUI.Checked, strFileName) = False Then
                m_sLastError.Type = 消息类型.信息
                m_sLastError.Message = "扫描失败!"
                m_sLastError.DetailMsg = MyViewer.LastError
                Return False
            Else
                Return True
            End If
        Else
            If myCannon.Capture(strFileName) = False Then
                m_sLastError.Type = 消息类型.信息
                m_sLastError.Message = "拍照失败!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            Else
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' 执行扫描
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PerformScan() As Boolean
        ' Same action as F2: an automatic capture through the scanner. Unlike the key overload, it
        ' does not show the error; the caller must read m_sLastError itself.
        Return AutoTakePhoto(True)
    End Function
    ''' <summary>
    ''' Maps F2, F3, F4 and F11 to auto scan, append scan, replace scan and delete. Any other key
    ''' counts as success. On failure this overload shows m_sLastError itself before returning
    ''' False.
    ''' </summary>
    Public Function PerformScan(ByVal key As Keys) As Boolean
        Dim bRe As Boolean = False
        Select Case key
            Case Keys.F2
                bRe = AutoTakePhoto(True)
            Case Keys.F3
                bRe = AppendTakePhoto(True)
            Case Keys.F4
                bRe = ReplaceTakePhoto(True)
            Case Keys.F11
                bRe = DelFile()
            Case Else
                bRe = True
        End Select
        If bRe = False Then
            ShowMsg(m_sLastError)
            Return False
        Else
            Return True
        End If
    End Function
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' With no row selected it resets m_sLastError to Nothing instead of filling it, and
        ' returns False.
        If m_iCurSelIndex = -1 Then
            m_sLastError = Nothing
            Return False
        End If
        ' A row without a CLBH value has no folder yet, so capture is refused. The warning shows
        ' the zero-based row index, since -1 means no selection and the last row is Count - 1.
        If String.IsNullOrEmpty(m_strCurSelCLBH) Then
            m_sLastError.Type = 消息类型.警告
            m_sLastError.Message = String.Format("第[{0}]条材料没有保存!", m_iCurSelIndex.ToString)
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Dim strPath As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLBH)
        ' True only when a positive page count is known; only then can finishing a page move the
        ' grid to another row.
        Dim bHasCLYS As Boolean = m_iCurSelCLYS > 0
        '如果是第一页，且这个文件夹已经存在，并且含有文件，询问是否覆盖
        If m_iCurSelPageIndex = 1 AndAlso pnlNavigate.CellsCount > 0 Then
            ' Answering No keeps the existing files. With a known page count, the user may then
            ' skip to the next row. The recursive call reads m_iCurSelIndex and m_strCurSelCLBH
            ' again, and this method does not change either of them.
            If ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", MsgStyle.YesNo) = MsgBoxResult.No Then
                If bHasCLYS Then
                    If ShowMsg("是否跳到下一个材料继续拍照?", MsgStyle.YesNo) = MsgBoxResult.No Then
                        Return True
                    End If

                    m_dgSJCL.UnSelect(m_iLastSelIndex)
                    m_dgSJCL.CurrentRowIndex = Me.m_iCurSelIndex + 1 '移动到下一行
                    m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
                    Return AutoTakePhoto(bScanner)
                Else
                    Return True
                End If

            Else
                ' Answering Yes empties the row's folder before page 1 is written again, so pages
                ' from the earlier capture do not stay next to the new ones.
                FileLib.DelDirectoryFiles(strPath)
            End If
        End If
        ' The file name for this page comes from GetFilePath, using the row folder and the current
        ' page index.
        Dim strTmpPath As String = m_LocalPathFileManage.GetFilePath(strPath, m_iCurSelPageIndex)
        FileLib.CreateDirectory(strTmpPath)
        If TakePhoto(strTmpPath, bScanner) = False Then
            Return False
        Else
            ' For example, after the second of five expected pages the status reads "已完成2/5张图片!".
            lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)
            ' Example with a page count of 3: pages 1 and 2 only raise the page index. After page
            ' 3 the method either finishes (last row) or moves the grid to the next row. The page
            ' index is not reset in this branch.
            If bHasCLYS Then
                If m_iCurSelPageIndex = m_iCurSelCLYS Then
                    '如果已经处理完最后一页，那么应该自动跳到下一个材料
                    If m_iCurSelIndex = m_dsData.Tables(0).DefaultView.Count - 1 Then
                        ShowMsg("拍照完成!", MsgStyle.OKOnly)
                        tbcMain.SelectedTab = tpBrow '自动切换到浏览视图
                        m_dgSJCL.UnSelect(m_iLastSelIndex)
                        m_dgSJCL.CurrentRowIndex = 0 '移动到重新开始
                        m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
                        OpenPic()
                    Else
                        m_dgSJCL.UnSelect(m_iLastSelIndex)
                        m_dgSJCL.CurrentRowIndex = Me.m_iCurSelIndex + 1 '移动到下一行
                        m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
                    End If
                Else
                    m_iCurSelPageIndex += 1
                End If
            Else
                ' With no page count known, the page number simply goes up after every capture,
                ' with no upper limit.
                Me.m_iCurSelPageIndex += 1
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs on every current-cell change of the grid. It walks all non-deleted rows of the table
    ''' behind the grid's DataView that have a CLBH value, and writes the number of files in each
    ''' row's folder into its YS column as a string. Every file counts, not only jpg files. Rows
    ''' whose folder does not exist keep their old value. Exceptions, for example from a data source
    ''' that is not a DataView, are logged but not shown.
    ''' </summary>
    Private Sub GenYS(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_dgSJCL.CurrentCellChanged
        Try
            Dim dgTmp As DataGrid = CType(sender, DataGrid)
            Dim dtSource As DataTable = CType(dgTmp.DataSource, DataView).Table
            For Each drTmp As DataRow In dtSource.Rows
                If drTmp.RowState = DataRowState.Deleted Then
                    Continue For
                End If
                If IsDBNull(drTmp.Item("CLBH")) Then
                    Continue For
                End If
                Dim strTmp As String = drTmp.Item("CLBH").ToString()
                Dim strFileDir As String = m_LocalPathFileManage.GetLocalFileDir(strTmp)
                If System.IO.Directory.Exists(strFileDir) Then
                    Dim iCount As Integer = System.IO.Directory.GetFiles(strFileDir).Length
                    drTmp.Item("YS") = iCount.ToString
                End If
            Next
        Catch ex As Exception
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "计算页数出现异常!"
            m_sLastError.DetailMsg = ex
            WriteLog(m_sLastError)
        End Try
    End Sub
    ''' <summary>
    '''  追加
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' Needs at least one thumbnail and a selection. Example: with files [a,b,c] and thumbnail
        ' 1 selected, the list [a,new,b,c] is passed to RenameLocalFile.
        Dim oFilePathes() As String = pnlNavigate.FileNames, iIndex As Integer
        If oFilePathes Is Nothing OrElse oFilePathes.Length = 0 Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        iIndex = pnlNavigate.SelectedIndex
        If iIndex = -1 Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "请先选择要追加的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        ' The new image goes to a temporary path from GetTmpFilePath; the final name comes from
        ' its position in the list.
        Dim alPathes As New System.Collections.ArrayList, strNewFilePath As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
        alPathes.AddRange(oFilePathes)

        If TakePhoto(strNewFilePath, bScanner) = False Then
            Return False
        Else
            alPathes.Insert(iIndex, strNewFilePath)
            Me.pnlNavigate.ClearRange()
            m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, alPathes)
            ' The temporary capture is deleted after RenameLocalFile has been given the list, and
            ' OpenPic then reloads the panel, which was cleared.
            FileLib.DeleteFile(strNewFilePath)
            OpenPic()
            Return True
        End If
    End Function
    ''' <summary>
    ''' 替换
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' Captures to a temporary file and copies it over the selected thumbnail's file with
        ' overwrite, so file names and order do not change. Unlike insert and append, it does not
        ' call RenameLocalFile or clear the panel. The result is that of OpenPic.
        Dim oFilePathes() As String = pnlNavigate.FileNames, iIndex As Integer
        If oFilePathes Is Nothing OrElse oFilePathes.Length = 0 Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        iIndex = pnlNavigate.SelectedIndex
        If iIndex = -1 Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "请先选择要替换的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If


        Dim strNewFilePath As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)

        If TakePhoto(strNewFilePath, bScanner) = False Then
            Return False
        Else
            FileLib.CopyFile(strNewFilePath, oFilePathes(iIndex), True)
            FileLib.DeleteFile(strNewFilePath)
            Return OpenPic()
        End If
    End Function
    ''' <summary>
    ''' 追加拍照
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean

        ' Adds the new capture after all current thumbnails, for example [a,b] becomes [a,b,new],
        ' and then renumbers through RenameLocalFile.
        Dim oFilePathes() As String = pnlNavigate.FileNames, alPathes As New System.Collections.ArrayList
        alPathes.AddRange(oFilePathes)

        Dim strNewFilePath As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
        If TakePhoto(strNewFilePath, bScanner) = False Then
            Return False
        Else
            alPathes.Add(strNewFilePath)
            m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, alPathes)
            FileLib.DeleteFile(strNewFilePath)
            OpenPic()
            Return True
        End If
    End Function
    ''' <summary>
    ''' 获取材料的前面的所有图片
    ''' </summary>
    ''' <param name="bScanner"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ScanAll(ByVal bScanner As Boolean) As Boolean

        ' Gives MyViewer a name format from GetTmpFilePath2 through SetScanAllSet. After the scan,
        ' the same format is filled with the indexes 0 to GetImageCount() - 1 to list the scanned
        ' images. For example, 3 images give format "0", "1" and "2", which are appended after the
        ' existing files. These scanned files are not deleted afterwards.
        Dim oFilePathes() As String = pnlNavigate.FileNames, alPathes As New System.Collections.ArrayList
        alPathes.AddRange(oFilePathes)

        Dim strFmt As String = m_LocalPathFileManage.GetTmpFilePath2(m_strCurSelCLBH)
        MyViewer.SetScanAllSet(strFmt)

        Dim strNewFilePath As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
        If TakePhoto(strNewFilePath, bScanner) = False Then
            Return False
        Else
            Dim cnt As Integer = MyViewer.GetImageCount()
            Dim iIndex As Integer
            Dim strTmp As String

            For iIndex = 0 To cnt - 1
                strTmp = String.Format(strFmt, iIndex.ToString)
                alPathes.Add(strTmp)
            Next

            m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, alPathes)
            OpenPic()
            Return True

        End If

    End Function
    ''' <summary>
    ''' 一键扫描
    ''' </summary>
    ''' <param name="bScanner"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ScanOneKey(ByVal bScanner As Boolean) As Boolean
        '1.有没有进行过材料接收
        '检查编号，页数是否存在
        If clsDataSource.IsRecExsits(m_dsData.Tables(0), "XH is null") Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "请先保存收件材料信息再进行一键扫描!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        '2.如果本地已经有文件，询问是否删除本地的文件
        If Not m_LocalPathFileManage.IsScanFolderEmpty() Then
            If ShowMsg("一键扫描功能会删除会删除本业务已经扫描的材料，请确认是否继续？", MsgStyle.YesNo) <> MsgBoxResult.Yes Then
                Return False
            End If
            '3.删除原来的文件，并且刷新
            If m_LocalPathFileManage.DeleteLocalFiles() Then
                RefreshPic()
            Else
                ShowMsg(m_sLastError)
            End If
        End If
        '3.进行一键扫描
        Dim alPathes As New System.Collections.ArrayList
        ' Here the parameterless GetTmpFilePath gives the format, and the same string is used as
        ' the scan target.
        Dim strFmt As String = m_LocalPathFileManage.GetTmpFilePath
        MyViewer.SetScanAllSet(strFmt)
        If TakePhoto(strFmt, bScanner) = False Then
            Return False
        End If

        '4.生成图片名称，来源
        Dim cnt As Integer = MyViewer.GetImageCount()
        m_iCurSelPageIndex = 1
        Dim iRestAllCount As Int32 = cnt
        For iIndex As Integer = 0 To cnt - 1
            Dim strTmp As String = String.Format(strFmt, iIndex.ToString)
            alPathes.Add(strTmp)
        Next
        '清理图片重命名
        Dim dtData As DataTable = m_dsData.Tables(0)
        ' The offset in alPathes of the first image for the current row; it moves forward by each
        ' row's YS.
        Dim iIndexPage As Integer = 0
        For Each drTmp As DataRow In dtData.Rows
            ' Null CLBH or YS values stop the whole distribution. Only Type and Message are set,
            ' and rows handled earlier keep their renamed files.
            If IsDBNull(drTmp("CLBH")) Then
                m_sLastError.Type = 消息类型.错误
                m_sLastError.Message = "CLBH字段为空!"
                Return False
            End If
            If IsDBNull(drTmp("YS")) Then
                m_sLastError.Type = 消息类型.错误
                m_sLastError.Message = "页数字段为空!"
                Return False
            End If
            Dim strCLBH As String = drTmp("CLBH").ToString()
            Dim strYS As String = drTmp("YS").ToString()
            Dim iCountTmp As Integer = 0
            ' If nothing is left before a row starts, that row and the rows after it get no pages,
            ' so the method warns and stops.
            If iRestAllCount = 0 Then
                '已经全部分好了
                m_sLastError.Type = 消息类型.警告
                m_sLastError.Message = "扫描完成，但是本次一键扫描所扫描的材料页数少于设定的材料业数，请核实！"
                Return False
            End If
            ' When fewer images are left than this row expects, the row takes only what is left;
            ' the count left then goes negative and triggers the warning below after the rename.
            If iRestAllCount < strYS Then
                iCountTmp = iRestAllCount
            Else
                iCountTmp = Convert.ToInt32(strYS)
            End If
            Dim alTmp As New System.Collections.ArrayList
            For i As Integer = 0 To iCountTmp - 1
                alTmp.Add(alPathes.Item(iIndexPage + i))
            Next
            ' Each row's share goes to RenameLocalFile2 under that row's CLBH value; for example,
            ' a row with YS 3 receives three paths.
            Me.m_LocalPathFileManage.RenameLocalFile2(strCLBH, alTmp)
            iIndexPage += strYS
            iRestAllCount -= strYS
            If iRestAllCount < 0 Then
                m_sLastError.Type = 消息类型.警告
                m_sLastError.Message = "扫描完成，但是本次一键扫描所扫描的材料页数少于设定的材料页数，请核实！"
                Return False
            End If

            ' If the current row is the last in the view, it announces completion, reports
            ' leftover images when the count left is still positive, and returns to row 0 in the
            ' browse tab. Otherwise the grid moves to the next row.
            If m_iCurSelIndex = m_dsData.Tables(0).DefaultView.Count - 1 Then
                ShowMsg("拍照完成!", MsgStyle.OKOnly)
                If iRestAllCount > 0 Then
                    ShowMsg("本次拍照全部完成，放入扫描仪的材料的页数多余设定的材料的页数!请核实！", MsgStyle.OKOnly)
                End If
                tbcMain.SelectedTab = tpBrow '自动切换到浏览视图
                m_dgSJCL.UnSelect(m_iLastSelIndex)
                m_dgSJCL.CurrentRowIndex = 0 '移动到重新开始
                m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
                OpenPic()

            Else
                m_dgSJCL.UnSelect(m_iLastSelIndex)
                m_dgSJCL.CurrentRowIndex = Me.m_iCurSelIndex + 1 '移动到下一行
                m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
            End If

        Next
        ' Reached only when every row received its full page count without the images running out.
        Return True
    End Function
    ''' <summary>
    ''' 删除文件
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DelFile() As Boolean
        ' Works on the selected thumbnails. After confirmation it removes them by exact string
        ' match from the full ordered list and passes the rest to RenameLocalFile. For example,
        ' [a,b,c,d] minus {b,d} gives [a,c]. Answering No counts as success.
        Dim oFilePathes() As String = pnlNavigate.SelectedFileNames
        If oFilePathes Is Nothing OrElse oFilePathes.Length = 0 Then
            m_sLastError.Type = 消息类型.信息
            m_sLastError.Message = "请选择要删除的文件!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        If ShowMsg("确定要删除选中的文件吗?", MsgStyle.YesNo) = MsgBoxResult.Yes Then
            Dim oAllPathes() As String = pnlNavigate.FileNames
            Dim alPathes As New System.Collections.ArrayList
            alPathes.AddRange(oAllPathes)
            Me.pnlNavigate.ClearRange()
            Dim strPath As String
            For Each strPath In oFilePathes
                alPathes.Remove(strPath)
            Next
            alPathes.TrimToSize()
            m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, alPathes)
            Return OpenPic()
        Else
            Return True
        End If
    End Function
#End Region
#Region "显示界面上 相关"
    ''' <summary>
    ''' Reloads the thumbnails from the current row's folder, closes the viewer's file and clears
    ''' the caption. If thumbnails exist and none is selected, it selects the first and returns the
    ''' result of ShowPic; otherwise it returns True without showing a picture.
    ''' </summary>
    Private Function OpenPic() As Boolean
        Dim strFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLBH)


        AddNavigate(strFileDir)

        MyViewer.CloseCurFile()
        ClearPage()

        If Me.pnlNavigate.CellsCount > 0 AndAlso pnlNavigate.SelectedItem Is Nothing Then
            pnlNavigate.SelectedIndex = 0
            Return ShowPic()
        End If

        Return True
    End Function
    Private Sub AddNavigate(ByVal strFileDir As String)
        With Me.pnlNavigate
            ' Dragging is allowed only with write permission. The cell width is 80% of FitHeight,
            ' so a FitHeight of 200 gives 160.
            .AllowDrag = m_CanWrite
            .PageShow = True
            .MultiSelect = True

            .CellVSep = 10
            .CellSep = 8
            .FixWidth = True
            .CellWidth = Me.pnlNavigate.FitHeight * 0.8
            .FixPerPageCount = False
            .AddFiles(strFileDir)
        End With
        SetPreNextLab()
    End Sub
    Private Sub SetPreNextLab()
        ' Each label is enabled only when the panel has a page in that direction.
        Me.lblPre.Enabled = Not pnlNavigate.IsFirstPage
        Me.lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub
    ''' <summary>
    ''' 显示选中的图片
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShowPic() As Boolean
        ' Returns True when nothing is selected, the name is empty or the file is missing. Only a
        ' failed OpenFile returns False, with the viewer's LastError as the message. On success it
        ' updates the caption, fits the image to the view and repaints.
        Dim iIndex As Integer = pnlNavigate.SelectedIndex
        If iIndex <> -1 Then
            Dim strFileName As String = pnlNavigate.SelectedFileName
            If String.IsNullOrEmpty(strFileName) = False Then
                '打开图片
                If FileLib.IsFileExists(strFileName) Then
                    If Me.MyViewer.OpenFile(strFileName) = False Then
                        m_sLastError.Type = 消息类型.信息
                        m_sLastError.Message = Me.MyViewer.LastError
                        m_sLastError.DetailMsg = m_sLastError.Message
                        Return False
                    End If
                    ShowPageStau()
                    MyViewer.FitView()
                    MyViewer.Refresh()
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' 没有文件时，显示为空
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearPage()
        labPicName.Text = String.Empty
    End Sub
    Private Sub ShowPageStau()
        ' Builds a caption such as "name——第2/5页" from the row's MC column and the one-based
        ' thumbnail position out of the thumbnail count. m_iCurSelIndex must be a valid index into
        ' the default view.
        Dim strCLMC As String = m_dsData.Tables(0).DefaultView.Item(m_iCurSelIndex).Row.Item("MC").ToString()
        labPicName.Text = String.Format("{0}——第{1}/{2}页", strCLMC, (Me.pnlNavigate.SelectedIndex + 1).ToString(), pnlNavigate.CellsCount.ToString())
    End Sub
#End Region
#Region "网格翻页，材料切换等相关"
    ''' <summary>
    ''' 切换视图的时候，显示最后异常，如果出现异常，则只显示异常信息生
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TabChange()

        ' Only switching to the browse tab reloads the pictures; switching to the photo tab does
        ' nothing here.
        If Me.tbcMain.SelectedTab Is tpBrow Then
            If OpenPic() = False Then
                ShowMsg(m_sLastError)
            End If
        End If
    End Sub
    Private Sub AutoGotoNextFile()

        ' Moves to the next thumbnail. At the last thumbnail it moves the grid to the next row, or
        ' on the last row only says there is no further file.
        If GotoNextPage() = False Then
            Dim iCount As Integer = m_dsData.Tables(0).DefaultView.Count
            If m_iCurSelIndex = iCount - 1 Then
                ShowMsg("已到最后一个文件!", MsgStyle.OKOnly)
            Else
                m_dgSJCL.UnSelect(m_iLastSelIndex)
                m_dgSJCL.CurrentRowIndex = Me.m_iCurSelIndex + 1 '移动到下一行
                m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
            End If
        End If

    End Sub
    Private Function GotoNextPage() As Boolean

        ' Stops at the last thumbnail; for example, with 5 thumbnails and index 4 selected it
        ' returns False. The result of ShowPic is ignored, so a failed open still counts as a
        ' move.
        Dim iIndex As Integer = pnlNavigate.SelectedIndex, iCount As Integer = pnlNavigate.CellsCount
        If iIndex < iCount - 1 Then
            iIndex += 1
            pnlNavigate.SelectedIndex = iIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function

    Private Function GotoPrePage() As Boolean
        ' Stops at index 0, and also returns False when nothing is selected (-1).
        Dim iIndex As Integer = pnlNavigate.SelectedIndex, iCount As Integer = pnlNavigate.CellsCount
        If iIndex > 0 Then
            iIndex -= 1
            pnlNavigate.SelectedIndex = iIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 刷新单元格
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshCell()
        ' Redraws only the selected thumbnail, so an edited or saved file shows its new content.
        pnlNavigate.RefreshCell(pnlNavigate.SelectedIndex)
    End Sub
    Private Sub SavePIC()
        ' Saves only when the viewer has a file open; otherwise the button does nothing.
        If String.IsNullOrEmpty(MyViewer.CurFileName) = False Then
            MyViewer.SaveCurFile()
            RefreshCell()
        End If
    End Sub
    ''' <summary>
    ''' 保存裁剪，但是还是不保存全图
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveCutPIC(ByVal bRefresh As Boolean)
        ' Both callers pass False, so the thumbnail is not redrawn before they move on to the next
        ' file.
        MyViewer.CutSave()
        If bRefresh Then
            RefreshCell()
        End If
    End Sub
    Private Function IsPnlDataValidate(ByVal e As DragEventArgs) As Boolean
        ' Accepts only drops whose data includes an Integer array; any other drop is ignored by
        ' PnlNavDragDrop.
        If e.Data.GetDataPresent(GetType(Integer())) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 处理拖放
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PnlNavDragDrop(ByVal e As DragEventArgs)
        If IsPnlDataValidate(e) = False Then
            Exit Sub
        End If
        ' Moves the selected thumbnail to DragPos. Example with [a,b,c,d] and b (index 1)
        ' selected: removing b gives [a,c,d]. DragPos 3 is above 1, so it becomes 2, giving
        ' [a,c,b,d]. DragPos 4 becomes 3, which equals Count, so b is appended: [a,c,d,b]. DragPos
        ' 0 gives [b,a,c,d]. The minus one makes up for the shift caused by the removal.
        Dim iCurPos As Integer = pnlNavigate.DragPos, iAct As Integer
        If iCurPos = -1 Then
            Exit Sub
        End If
        Dim oDists() As String = pnlNavigate.FileNames
        Dim alDists As New System.Collections.ArrayList
        alDists.AddRange(oDists)
        Dim iSelIndex As Integer = pnlNavigate.SelectedIndex
        Dim strSelFile As String = alDists.Item(iSelIndex)
        alDists.RemoveAt(iSelIndex)
        alDists.TrimToSize()
        iAct = iCurPos
        If iCurPos > iSelIndex Then
            iAct -= 1
        End If
        If iAct = alDists.Count Then
            alDists.Add(strSelFile)
        Else
            alDists.Insert(iAct, strSelFile)
        End If
        alDists.TrimToSize()
        Me.pnlNavigate.ClearRange()
        ' The new order is saved by renumbering the files, and the panel is reloaded from disk.
        Me.m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, alDists)
        If OpenPic() = False Then
            ShowMsg(m_sLastError)
        End If
    End Sub
#End Region
#Region "页面切换"
    Public Function RefreshPic() As Boolean
        ' Public entry point so that the host can reload the current row's pictures.
        Return OpenPic()
    End Function
#End Region
#Region "按钮，键盘事件处理"

    '截图处理@********************************************
#Region "截图处理"
    Private Sub btnSavePic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePic.Click
        SavePIC()
    End Sub

    Private Sub lblPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPre.Click
        ' Pages the thumbnail panel and then updates the enabled state of both labels.
        pnlNavigate.GotoPrePage()
        SetPreNextLab()
    End Sub

    Private Sub lblNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNext.Click
        pnlNavigate.GotoNextPage()
        SetPreNextLab()

    End Sub
    Private Sub pnlNavigate_CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
        ' Clicking a thumbnail opens it in the viewer; a failed open shows the error.
        If ShowPic() = False Then
            ShowMsg(m_sLastError)
        End If
    End Sub

    Private Sub pnlNavigate_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
        PnlNavDragDrop(e)
    End Sub
    Private Sub btnCancelCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelCut.Click
        MyViewer.CancelEdit()
    End Sub

    Private Sub btnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCut.Click

        '裁剪
        MyViewer.CutPIC()

    End Sub

    Private Sub btnPickUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickUp.Click

        MyViewer.PickUpColor()

    End Sub

    Private Sub btnClearDirty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDirty.Click

        MyViewer.CleanPIC()

    End Sub

    Private Sub btnRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate.Click

        '旋转的时候,是用顺时针旋转,一次一次转的
        '参数是按度数来的,顺时针旋转90度，可以设置任意角度
        MyViewer.Rotate(90)
    End Sub

    Private Sub btnDrag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrag.Click

        MyViewer.DragPic()

    End Sub

    Private Sub btnCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCorrect.Click
        MyViewer.CorrectPIC()
    End Sub

#End Region


    Private Sub MyViewer_DblClickdotNet(ByVal classPtr As Integer, ByVal objID As Integer) Handles MyViewer.DblClickdotNet
        ' A double click in the viewer saves the crop without redrawing the thumbnail and then
        ' moves to the next file or row.
        SaveCutPIC(False)
        AutoGotoNextFile()
    End Sub


    Private Sub MyViewer_KeyDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal KeyCode As Short, ByVal Shift As Short) Handles MyViewer.KeyDowndotNet
        ' X, S and Z act only when Shift equals 2: X saves the crop and moves on, S saves the
        ' image, Z undoes. Enter moves to the next file or row; PageDown and PageUp step through
        ' the thumbnails.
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
            Case Keys.PageDown, Keys.Enter
                GotoNextPage()
            Case Keys.PageUp
                GotoPrePage()

            Case 90 'Z
                If Shift = 2 Then
                    MyViewer.Undo()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Wired to SelectedIndexChanged, so it runs on every tab switch and not on a change of
    ''' TabIndex.
    ''' </summary>
    Private Sub tbcMain_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
        TabChange()
    End Sub
    Private Sub btnDelPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPic.Click
        ' Any exception is swallowed without a message.
        Try
            Cursor.Current = Cursors.WaitCursor
            If DelFile() = False Then
                ShowMsg(m_sLastError)
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' The trackbar's previous value. Each change zooms exactly one step in the direction of the
    ''' move, whatever its size; for example, going from 2 to 5 calls ZoomIn once.
    ''' </summary>
    Private m_iLastSelValue As Integer = 0
    Private Sub trbZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbZoom.ValueChanged
        If m_iLastSelValue < trbZoom.Value Then
            MyViewer.ZoomIn()
        Else
            MyViewer.ZoomOut()
        End If
        m_iLastSelValue = trbZoom.Value
    End Sub

    Private Sub SouthCameraScan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    End Sub

    Private Sub SouthCameraScan_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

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

    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click
        Cursor.Current = Cursors.WaitCursor
        ' These buttons use the camera path (bScanner False); the toolbar handler below uses the
        ' scanner.
        If AutoTakePhoto(False) = False Then
            ShowMsg(m_sLastError)
        End If

        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        Cursor.Current = Cursors.WaitCursor
        If AppendTakePhoto(False) = False Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        Cursor.Current = Cursors.WaitCursor
        If ReplaceTakePhoto(False) = False Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
        Cursor.Current = Cursors.WaitCursor
        If DelFile() = False Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
        Me.myCannon.LangID = 1033
        Me.myCannon.ShowPropertyPage()

    End Sub

    Private Sub SouthCameraScan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives MyViewer this control's window handle, converted to Int32, when the control loads.
        MyViewer.ScanHandle = Me.Handle.ToInt32
    End Sub

    Private Sub tsbScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbScan.Click, tsbAddScan.Click, tsbReplaceScan.Click, tsbDel.Click, tsbSelScanner.Click, tsbScannerSet.Click, tspScanAll.Click, tspScanOneKey.Click
        ' One handler for eight toolbar buttons, chosen by the sender's Name; every capture here
        ' uses the scanner. Failures of selecting or configuring the scanner fill the error with
        ' the viewer's LastError before the message is shown.
        Cursor.Current = Cursors.WaitCursor
        Dim success = False
        Dim strCom As String = CType(sender, ToolStripButton).Name
        If strCom = tsbScan.Name Then
            '启动扫描
            success = AutoTakePhoto(True)
        ElseIf strCom = tsbAddScan.Name Then
            '追加扫描
            success = AppendTakePhoto(True)
        ElseIf strCom = tspScanAll.Name Then
            success = ScanAll(True)
        ElseIf strCom = tspScanOneKey.Name Then
            success = ScanOneKey(True)
        ElseIf strCom = tsbReplaceScan.Name Then
            '替换
            success = ReplaceTakePhoto(True)
        ElseIf strCom = tsbDel.Name Then
            success = DelFile()
        ElseIf strCom = tsbSelScanner.Name Then
            '选择扫描仪                
            success = MyViewer.SelectScanner()
            If Not success Then
                m_sLastError.Type = 消息类型.信息
                m_sLastError.Message = "选择扫描仪出现异常!"
                m_sLastError.DetailMsg = MyViewer.LastError
            End If
        ElseIf strCom = tsbScannerSet.Name Then

            ' Uses the same failure message as selecting a scanner.
            success = MyViewer.SetScanParam()
            If Not success Then
                m_sLastError.Type = 消息类型.信息
                m_sLastError.Message = "选择扫描仪出现异常!"
                m_sLastError.DetailMsg = MyViewer.LastError
            End If
        End If
        If Not success Then
            ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_frmParent.KeyDown
        ' With write permission, the function keys click the toolbar buttons, so they go through
        ' tsbScan_Click. The Ctrl and Shift state is copied into pnlNavigate for multi-selection
        ' on every key press.
        If Me.m_CanWrite Then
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
        Me.pnlNavigate.CtrlKey = e.Control
        Me.pnlNavigate.ShiftKey = e.Shift

    End Sub

    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_frmParent.KeyUp
        ' Clears both modifier flags when any key is released, even if another modifier is still
        ' held.
        Me.pnlNavigate.CtrlKey = False
        Me.pnlNavigate.ShiftKey = False

    End Sub
End Class
End Namespace
