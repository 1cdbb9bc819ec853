' Captures camera images for the material selected in a host grid and shows them in a navigator
' panel and an image editor. Each capture goes through TakePhoto into a path from
' m_LocalPathFileManage, is recorded as an ImageInfo in m_lsImage with NeedUpLoad set, and then
' OpenPic reloads the navigator from disk. SetArgs must run first, because it supplies the table,
' the file manager, the write flag and the shared error object, and it hooks editor saves to
' EndImageEdit. SetIndexValue must run next, on each row change, to load that material's images.
' Failing operations fill m_sLastError and return False, and the caller passes it to ShowMsg.
Imports ZALRETO
Imports System.IO
Imports DalteTia
Imports DalteTia.LogModule
Imports System.Runtime.InteropServices
Imports System.Data
Imports BeldaFen
Imports SouthCannon
Imports DalteTia.MessageShow

Namespace SouthCameraScan
Public Class SouthCameraScanV_WPF2
    ''' <summary>
    ''' Set by ConnectCamera and cleared by DisConnectCamera. ConnectCamera only attempts a
    ''' connection while this is False, so repeated calls do not reconnect.
    ''' </summary>
    Private m_bConn As Boolean = False  '是否连接了相机
    ''' <summary>
    ''' Error object shared by every operation. A failure sets Type, Message and DetailMsg and
    ''' returns False, and the button or key handler then displays it.
    ''' </summary>
    Private m_sLastError As DalteTia.LogModule.YWMessage
    ''' <summary>
    ''' Turns on dragging in the navigator (AddNavigate) and gates the key handling in
    ''' m_frmParent_KeyDown.
    ''' </summary>
    Private m_CanWrite As Boolean       '是否暂时
    Private m_bKeepCurLayer As Boolean  '编辑图片是否保留上一次编辑的信息
    ''' <summary>
    ''' Source of every directory, file path, sequence number and ImageInfo lookup. It is assigned
    ''' in SetArgs, so that call must come before any capture, delete or OpenPic.
    ''' </summary>
    Private m_LocalPathFileManage As LocalPathFileManageWPF
    Private m_bHasRegisterOCX As Boolean = False
    Private m_dtData As DataTable
    ''' <summary>
    ''' Image records for the current material, replaced on each SetIndexValue. Records that already
    ''' have an IMGID are flagged rather than removed, so the deletion can still be uploaded.
    ''' </summary>
    Private m_lsImage As List(Of ImageInfo)
    Private m_iCurSelIndex As Integer = -1  '当前在grid中选中的行
    Private m_iLastSelIndex As Integer = -1   '上一次在grid中选择的行
    ''' <summary>
    ''' AutoTakePhoto treats 1 as "nothing captured yet for this material" and increments it after
    ''' each successful capture.
    ''' </summary>
    Private m_iCurSelPageIndex As Integer = 1   'grid选中行的实际页码

    Private m_strCurSelCLID As String = String.Empty   '当前选中的材料ID
    ''' <summary>
    ''' Used only as the total shown in the status text after an automatic capture.
    ''' </summary>
    Private m_iCurSelCLYS As Integer = 0   '当前选中的材料页数
    Private m_iLastSelValue As Integer = 0   '上一次在grid中选择的行


    ''' <summary>
    ''' Hands out the same list object that the capture and delete methods change, so the host sees
    ''' the current NeedUpLoad and DeleteFlag states.
    ''' </summary>
    Public Property ImageList() As List(Of ImageInfo)
        Get
            Return m_lsImage
        End Get
        Set(ByVal value As List(Of ImageInfo))
            m_lsImage = value
        End Set
    End Property

    '功能：	设置传入参数
    '参数： value: System.Object(), oValue(0)(datatable)表格信息 (1)(LocalPathFileManage)路径文件管理器,
    '      oValue(2)(canwrite)是否为录入 (3)(error)错误的返回参数, (4)(keepcurlayer)录入图象信息的时候是否保存上一次编辑的结果
    '返回：	无
    Public Sub SetArgs(ByVal oValue As System.Object())
        ' Elements are read by position, so the host must keep the order table, file manager,
        ' write flag, error object, keep flag.
        m_dtData = oValue(0)
        m_LocalPathFileManage = oValue(1)
        m_CanWrite = oValue(2)
        m_sLastError = oValue(3)
        m_bKeepCurLayer = oValue(4)
        ' Routes editor saves to EndImageEdit so that edited images get flagged for upload. A
        ' second SetArgs call replaces this handler.
        axEditor.AfterImageSaved = New UCAxImage.ImageSavedHandler(AddressOf EndImageEdit)
    End Sub
    '功能：	设置当前的数据源
    '参数：	dt:表格信息
    '返回：	无
    Public Sub SetDataSource(ByVal dt As DataTable)
        ' Only swaps the table and does not reload images. ShowPageStau later reads the material
        ' name from this table's DefaultView at m_iCurSelIndex.
        m_dtData = dt
    End Sub

    Public Sub SetKeepCurLayer(ByVal bKeep As Boolean)
    End Sub
    '功能：	连接各种相机
    '参数： 无
    '返回：	是否成功连接相机
    Public Function ConnectCamera() As Boolean
        ' Connects only when not already connected. On success it switches to the photo tab and
        ' enables the capture buttons.
        If m_bConn = False Then
            m_bConn = myCannon.ConnectSouthCamera
        End If
        If m_bConn Then
            Me.tbcMain.SelectTab(tpPhoto)
            SetPhotoButton(True)
        End If
        Return m_bConn
    End Function


    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
        ' The flag is cleared regardless of what the disconnect call does.
        myCannon.DisConnectSouthCamera(bDispose)
        m_bConn = False
    End Sub

    Private Sub SetBrowButton(ByVal bBrow As Boolean)

    End Sub

    Private Sub SetPhotoButton(ByVal bPhoto As Boolean)
        Me.btnPhoto.Enabled = bPhoto
        Me.btnAppend.Enabled = bPhoto
    End Sub
    '功能：	设置datagrid部分和文件导航器部分的状态,视图的默认选择
    '参数：	bValue 允许操作是TRUE,否则为false
    '返回：	无
    Public Sub SetDataForm1(ByVal bValue As Boolean)
        ' Browsing and capturing are set opposite each other: True disables btnPhoto and btnAppend
        ' and allows drops on the navigator, False enables capture and blocks drops.
        SetBrowButton(bValue)
        SetPhotoButton(Not bValue)
        ClearPage()
        pnlNavigate.AllowDrop = bValue
    End Sub
    '功能：	改变拍照状态时候的菜单和导航器
    '参数：	bValue 允许写入是TRUE,否则为false
    '返回：	无
    Public Sub SetWriteable(ByVal bValue As Boolean)

    End Sub
    '功能：	设置拍照相机控件焦点
    '参数： 无
    '返回：	无
    Public Sub CannonFocus()
        myCannon.Focus()
    End Sub
    '功能：	设置当前选择的材料信息(材料ID)
    '参数： oValue(0)(CurSelIndex)（integer）'当前在grid中选中的行 (1)iCurSelPageIndex（integer）'grid选中行的实际页码，
    '					   (2)strCLID(string) 选中材料的CLID,(3)CLYS材料页数（integer）
    '返回：	无
    Public Sub SetIndexValue(ByVal oValue As Object())
        ' The old row is kept before it is overwritten so the previous selection stays available.
        m_iLastSelIndex = m_iCurSelIndex
        m_iCurSelIndex = oValue(0)
        m_iCurSelPageIndex = oValue(1)
        m_strCurSelCLID = oValue(2)
        Dim lsTmp As String = (oValue(3)).ToString
        ' An empty page-count value leaves the previous m_iCurSelCLYS in place instead of
        ' resetting it.
        If Not String.IsNullOrEmpty(lsTmp) Then
            m_iCurSelCLYS = oValue(3)
        End If

        ' The list is reloaded for the new material before OpenPic, so later lookups and deletes
        ' act on that material's records.
        m_lsImage = m_LocalPathFileManage.GetImageList(m_strCurSelCLID)
        OpenPic()
    End Sub

    '功能：	进入拍照页面的拍照",采用远程怡星相机拍照
    '参数： strFIleName (String) 图片文件的保存路径
    '					   bScanner(boolean) 是否是扫描件,false为正常拍照
    '返回：	是否拍照成功
    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
        ' Scanner requests are rejected here: the error is filled and False is returned without
        ' touching the camera.
        If bScanner Then
            m_sLastError.Type = 消息类型.异常类型
            m_sLastError.Message = "扫描失败!"
            m_sLastError.DetailMsg = "不支持扫描!"
            Return False
        Else
            ' myCannon writes the image to strFileName. When it reports failure, DetailMsg just
            ' repeats the message.
            If Not myCannon.Capture(strFileName) Then
                m_sLastError.Type = 消息类型.异常类型
                m_sLastError.Message = "拍照失败!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
        End If
        Return True
    End Function
    '功能：	在拍照页面进行扫描
    '参数： 无
    '返回：	是否扫描成功
    Public Function PerformScan() As Boolean
        ' Passes True, so this goes down the scanner branch of TakePhoto.
        Return AutoTakePhoto(True)
    End Function
    '功能：	根据用户按键,对设置在快捷键完成用户指定的功能.
    '参数： key(integer)用户按下的dotnet 快捷键.
    '返回：	是否操作成功
    Public Function PerformScan(ByVal key As Keys) As Boolean
        Dim res As Boolean = False
        ' F2 runs an automatic capture, F3 an append, F4 a replace and F11 a delete, all with the
        ' scanner flag. Any other key counts as success, so it shows no message.
        Select Case key
            Case System.Windows.Forms.Keys.F2
                res = AutoTakePhoto(True)
            Case System.Windows.Forms.Keys.F3
                res = AppendTakePhoto(True)
            Case System.Windows.Forms.Keys.F4
                res = ReplaceTakePhoto(True)
            Case System.Windows.Forms.Keys.F11
                res = DelFile()
            Case Else
                res = True
        End Select
        If Not res Then
            ShowMsg(m_sLastError)
            Return False
        End If
        Return True
    End Function
    '功能：	在拍照页面按照页码拍照后，自动转向下一个
    '参数： bScanner (boolean)是否为扫描文件，true为扫描件
    '返回：	是否拍照成功
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' A material without an ID cannot get a file path. The warning names the grid row index
        ' instead.
        If String.IsNullOrEmpty(m_strCurSelCLID) Then
            m_sLastError.Type = 消息类型.警告类型
            m_sLastError.Message = String.Format("第[{0}]条材料没有生成编号!", m_iCurSelIndex.ToString)
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Dim strClDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)


        ' This directory is the one OpenPic displays, and its files are deleted if the user
        ' chooses to overwrite.
        Dim strCurSLCLDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        ' Page 1 with cells already in the navigator means the material was photographed before,
        ' so the user is asked before starting over.
        If m_iCurSelPageIndex = 1 Then  '新添加材料
            If Me.pnlNavigate.CellsCount > 0 Then
                If ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", MsgStyle.YesNo) = MsgBoxResult.No Then
                    ' Answering No returns True, so no error is shown and nothing is captured.
                    Return True
                Else
                    ' The loop runs backwards so RemoveAt does not shift items not yet visited.
                    ' For three records where only index 1 lacks an IMGID: index 2 is flagged,
                    ' index 1 is removed, index 0 is flagged.
                    For i As Integer = m_lsImage.Count - 1 To 0 Step -1
                        If Not String.IsNullOrEmpty(m_lsImage(i).IMGID) Then
                            m_lsImage(i).DeleteFlag = True
                            m_lsImage(i).NeedUpLoad = True
                        Else

                            m_lsImage.RemoveAt(i)
                        End If
                    Next
                    ' Once the records are settled, the displayed directory is emptied so the new
                    ' captures replace the old files.
                    FileLib.DelDirectoryFiles(strCurSLCLDir)   '删除上页的临时文件

                End If
            End If
        End If
        ' The same XH is used for the file path and for the new record, which keeps the two
        ' matched.
        Dim iXH As Integer = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)

        Dim strFilePath As String = m_LocalPathFileManage.GetFilePath(strClDir, iXH)
        ' The location is prepared before TakePhoto writes to strFilePath.
        FileLib.CreateDirectory(strFilePath)
        If Not TakePhoto(strFilePath, bScanner) Then
            Return False
        End If
        Dim img As ImageInfo = New ImageInfo
        img.CLID = m_strCurSelCLID
        img.FilePath = strFilePath
        img.XH = iXH
        img.NeedUpLoad = True
        m_lsImage.Add(img)
        ' The status shows the page before it is incremented. For example, page 3 with CLYS 10
        ' shows "3/10", and the next capture then counts as page 4.
        lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)
        m_iCurSelPageIndex += 1
        ' Reloading makes the new file appear in the navigator.
        OpenPic()
        Return True
    End Function
    '功能：	生成业数
    '参数： 无
    '返回：	文件所在的目录
    Private Sub GenYS(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim dtCF As DataTable = CType(dg.DataSource, DataView).Table  '该表为dtData复制的内容，所有修改行状态完全一致
            For Each dr As DataRow In dtCF.Rows
                ' Deleted rows are skipped because ADO.NET throws when their current values are
                ' read.
                If dr.RowState <> DataRowState.Deleted Then
                    If IsDBNull(dr("CLBH")) Then
                        Continue For
                    End If
                    Dim strCLID As String = dr("CLBH").ToString
                    Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(strCLID)
                    If Directory.Exists(strLocalFileDir) Then
                        ' Every file in the directory is counted. For example, four files give YS
                        ' "4".
                        Dim length As Integer = Directory.GetFiles(strLocalFileDir).Length
                        dr("YS") = length.ToString
                    End If
                End If
            Next
        Catch ex As Exception
            m_sLastError.Type = 消息类型.系统异常类型
            m_sLastError.Message = "计算页数出现异常!"
            m_sLastError.DetailMsg = ex
            DalteTia.MessageShow.WriteLog(m_sLastError)
        End Try
    End Sub


    '功能：	在拍照页面替换掉选中的照片
    '参数： bScanner (boolean)是否为扫描文件，true为扫描件
    '返回：	是否拍照成功
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' The selected index is applied to the full file list, so both must come from the same
        ' navigator state.
        Dim strFiles() As String = pnlNavigate.FileNames
        If strFiles Is Nothing OrElse strFiles.Length = 0 Then
            m_sLastError.Type = 消息类型.异常类型
            m_sLastError.Message = "当前视图里没有图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        Dim iIndex As Integer = pnlNavigate.SelectedIndex
        If iIndex = -1 Then
            m_sLastError.Type = 消息类型.异常类型
            m_sLastError.Message = "请先选择要替换的图片!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        ' The capture goes to a temporary file first, so the selected image is overwritten only
        ' after the camera succeeds.
        Dim strTmpFile As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLID)

        '创建目录
        FileLib.CreateDirectory(strTmpFile)

        If Not TakePhoto(strTmpFile, bScanner) Then    '保存到目录下
            Return False
        End If

        Dim strFile As String = strFiles(iIndex)

        Dim img As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFile)
        ' A new file is overwritten in place. Otherwise the capture is copied to the local path
        ' under the same file name, the record is pointed there, and both the temporary file and
        ' the old file are deleted.
        If m_LocalPathFileManage.IsNew(strFile) Then
            FileLib.CopyFile(strTmpFile, strFile, True)
            FileLib.DeleteFile(strTmpFile)

        Else
            Dim strLocalFilePath As String = m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFile))
            FileLib.CopyFile(strTmpFile, strLocalFilePath, True)
            img.FilePath = strLocalFilePath
            FileLib.DeleteFile(strTmpFile)
            FileLib.DeleteFile(strFile)
        End If

        ' The record is flagged in both branches so the replacement gets uploaded.
        img.NeedUpLoad = True
        Return OpenPic()
    End Function
    '功能：	在拍照页面追加拍照
    '参数： bScanner (boolean)是否为扫描文件，true为扫描件
    '返回：	是否拍照成功
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean
        ' Works like AutoTakePhoto without the ID check, the overwrite prompt or the page counter.
        ' It always adds one record after the highest XH.
        Dim strCLDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLID)
        Dim iXH As Object = m_LocalPathFileManage.GetMaxXH(m_strCurSelCLID)
        Dim strFilePath As String = m_LocalPathFileManage.GetFilePath(strCLDir, iXH)
        FileLib.CreateDirectory(strFilePath)
        If Not TakePhoto(strFilePath, bScanner) Then
            Return False
        End If
        Dim img As ImageInfo = New ImageInfo
        img.CLID = m_strCurSelCLID
        img.FilePath = strFilePath
        img.XH = iXH
        img.NeedUpLoad = True
        m_lsImage.Add(img)
        OpenPic()
        Return True
    End Function

    '功能：	在浏览页面删除选中的文件
    '参数： 无
    '返回：	是否拍照成功
    Private Function DelFile() As Boolean
        ' Acts on every file selected in the navigator, since multi-select is on.
        Dim strFiles() As String = pnlNavigate.SelectedFileNames
        If strFiles Is Nothing OrElse strFiles.Length = 0 Then
            m_sLastError.Type = 消息类型.异常类型
            m_sLastError.Message = "请选择要删除的文件!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If
        If ShowMsg("确定要删除选中的文件吗?", MsgStyle.YesNo) = MsgBoxResult.Yes Then
            pnlNavigate.ClearRange()
            For Each strFile As String In strFiles
                Dim img As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFile)
                ' A record with no IMGID whose file is new exists only locally, so it is dropped.
                ' Any other record is kept and flagged so the deletion is uploaded.
                If String.IsNullOrEmpty(img.IMGID) AndAlso m_LocalPathFileManage.IsNew(strFile) Then

                    m_lsImage.Remove(img)
                Else
                    img.DeleteFlag = True  '标记删除
                    img.NeedUpLoad = True
                End If
                ' The local file is deleted in both cases.
                FileLib.DeleteFile(strFile)  '从本地删除文件
            Next
            Return OpenPic()  '重新载入文件列表
        End If
        ' Cancelling the prompt returns True, so the caller shows no error.
        Return True
    End Function
    '功能：	打开选中材料的所有图片,并选中第一张图片
    '参数： 无
    '返回：	是否成功
    Private Function OpenPic() As Boolean
        ' Reloads the current material's directory and clears the name label. The first image is
        ' shown only when none is selected, and an empty directory still returns True.
        Dim strCLDir As String = m_LocalPathFileManage.GetCurSLCLDir(m_strCurSelCLID)
        AddNavigate(strCLDir)
        ClearPage()
        ' When a selection survives the reload, ShowPic is not called and the name label stays
        ' cleared.
        If pnlNavigate.CellsCount > 0 AndAlso pnlNavigate.SelectedItem Is Nothing Then '当前页面没有选中指定值 选择第一张图片
            pnlNavigate.SelectedIndex = 0
            Return ShowPic()    '显示原先选中的图片
        End If
        Return True
    End Function
    Public Function ReLoad() As Boolean
        ' Public entry point for a full reload, the same as RefreshPic.
        Return OpenPic()
    End Function
    Public Sub AddNavigate(ByVal strFileDir As String)
        ' Every reload reapplies these settings before adding the files.
        With pnlNavigate
            .AllowDrag = m_CanWrite
            .PageShow = True
            .MultiSelect = True
            .FixHeight = True
            ' The cell height follows the available width. For example, a FitWidth of 200 gives
            ' cells 160 high.
            .CellHeight = .FitWidth * 0.8
            .FixPerPageCount = False
            .AddFiles(strFileDir)       '添加目录中的所有图片到导航器里
        End With
        ' The page labels are updated after AddFiles, once the page count is known.
        SetPreNextLab()
    End Sub
    Private Sub SetPreNextLab()
        Me.lblPre.Enabled = Not pnlNavigate.IsFirstPage
        Me.lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub
    '功能：	在视图中显示选中的图片
    '参数： 无
    '返回：	是否成功
    Private Function ShowPic() As Boolean
        ' Always returns True. The editor opens the file only when a cell is selected and its file
        ' exists on disk.
        Dim iIndex As Integer = pnlNavigate.SelectedIndex
        If iIndex <> -1 Then
            Dim strFile As String = pnlNavigate.SelectedFileName
            If Not String.IsNullOrEmpty(strFile) AndAlso _
             FileLib.IsFileExists(strFile, FileLib.路径判断条件.文件) Then
                axEditor.OpenPic(strFile)

                ' The caption is updated only after the picture is opened, so it matches the
                ' displayed file.
                ShowPageStau()
            End If
        End If
        Return True
    End Function
    '功能：	在浏览试图中打开一个图片文件
    '参数： strFileName(string) 文件名
    '返回：	无
    Public Sub ViewerOpenFile(ByVal strFileName As String)
        ' Opens the given file directly, with none of ShowPic's checks.
        axEditor.OpenPic(strFileName)
    End Sub

    '功能：	清除浏览试图中的打开的图片
    '参数： 无
    '返回：	无
    Private Sub ClearPage()
        Me.labPicName.Text = String.Empty
    End Sub
    '功能：	在浏览试图中显示材料的名称和页数
    '参数： 无
    '返回：	无
    Private Sub ShowPageStau()
        ' m_iCurSelIndex must be a valid row in the DefaultView, and the name comes from its SJMC
        ' column.
        Dim strMC As String = m_dtData.DefaultView(m_iCurSelIndex).Row("SJMC").ToString
        ' The position is shown one-based. For example, selected index 2 among 5 cells gives
        ' "第3/5页".
        labPicName.Text = String.Format("{0}——第{1}/{2}页", strMC, (pnlNavigate.SelectedIndex + 1).ToString, pnlNavigate.CellsCount.ToString)
    End Sub
    '功能：	在浏览和拍照试图之间切换的时候的操作
    '参数： 无
    '返回：	无
    Private Sub TabChange()

        ' Only switching to the browse tab reloads images. Switching to the photo tab does nothing
        ' here.
        If tbcMain.SelectedTab Is Me.tpBrow Then    '切换到浏览视图
            If Not OpenPic() Then
                ShowMsg(m_sLastError)
            End If
        End If
    End Sub
    '功能：	在拍照的时候自动跳转下一个照片     
    '参数： 无
    '返回：	无
    Private Sub AutoGotoNextFile()

    End Sub
    '功能：	转向下一页
    '参数： 无
    '返回：	无
    Private Function GotoNextPage() As Boolean
        Dim iIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount
        ' Moves one cell forward. At the last cell (index 3 of 4) it returns False and leaves the
        ' selection unchanged.
        If iIndex < iCount - 1 Then
            iIndex += 1
            pnlNavigate.SelectedIndex = iIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function
    '功能：	转向上一页
    '参数： 无
    '返回：	无
    Private Function GotoPrePage() As Boolean
        Dim iIndex As Integer = pnlNavigate.SelectedIndex
        Dim iCount As Integer = pnlNavigate.CellsCount
        ' Moves one cell back. At index 0 it returns False without changing anything.
        If iIndex > 0 Then
            iIndex -= 1
            pnlNavigate.SelectedIndex = iIndex
            ShowPic()
            Return True
        End If
        Return False
    End Function
    '功能：	刷新选中的导航器图片到最新状态
    '参数： 无
    '返回：	无
    Private Sub RefreshCell()
        ' Redraws only the selected cell.
        pnlNavigate.RefreshCell(pnlNavigate.SelectedIndex)
    End Sub

    '功能：	判断导航器里面的文件是否支持拖拉
    '参数： e(DragEventArgs) 鼠标拖拉事件
    '返回：	无
    Private Function IsPnlDataValidate(ByVal e As DragEventArgs) As Boolean
        ' Drags that start inside the navigator carry an Integer array, so any other payload is
        ' refused.
        If e.Data.GetDataPresent(GetType(Integer())) Then   '导航条里的元素在拖动的时候都是int数组
            Return True
        End If
        Return False
    End Function

    '功能：	判断导航器里面的文件是否支持拖拉
    '参数： e(DragEventArgs) 鼠标拖拉事件
    '返回：	无
    Private Sub PnlNavDragDrop(ByVal e As DragEventArgs)

    End Sub
    '功能：	获得焦点的时候，刷新图片
    '参数： 无
    '返回：	无
    Public Function RefreshPic() As Boolean

        Return OpenPic()
    End Function

    Private Sub lblPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPre.Click
        ' Pages the navigator, then updates which arrow labels are enabled.
        pnlNavigate.GotoPrePage()
        SetPreNextLab()
    End Sub

    Private Sub lblNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNext.Click
        pnlNavigate.GotoNextPage()
        SetPreNextLab()
    End Sub
    Private Sub pnlNavigate_CellClick(ByVal sender As System.Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
        If Not ShowPic() Then
            ShowMsg(m_sLastError)
        End If
    End Sub
    Private Sub pnlNavigate_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
        PnlNavDragDrop(e)
    End Sub

    ''' <summary>
    ''' Maps viewer keys: Enter goes to AutoGotoNextFile, PageDown moves to the next cell and PageUp
    ''' to the previous one.
    ''' </summary>
    Private Sub MyViewer_KeyDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal KeyCode As Short, ByVal Shift As Short)
        Select Case KeyCode
            Case Keys.Enter
                AutoGotoNextFile()
            Case Keys.PageDown
                GotoNextPage()
            Case Keys.PageUp
                GotoPrePage()
        End Select
    End Sub

    Private Sub tbcMain_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
        TabChange()
    End Sub

    Private Sub btnDelPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The wait cursor is set before the delete and reset afterwards.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If Not DelFile() Then
                ShowMsg(m_sLastError)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception

        End Try
    End Sub



    Private Sub SouthCameraScan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub


    Private Sub SouthCameraScan_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp


    End Sub
    '功能：	拍照
    '参数： sender(object),e(eventargs)
    '返回：	
    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' False selects the real camera capture instead of the scanner branch.
        If Not AutoTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '功能：	追加拍照
    '参数： sender(object),e(eventargs)
    '返回：	
    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Not AppendTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '功能：	替换
    '参数： sender(object),e(eventargs)
    '返回：	
    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Not ReplaceTakePhoto(False) Then
            ShowMsg(m_sLastError)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '功能：	删除
    '参数： sender(object),e(eventargs)
    '返回：	
    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Not DelFile() Then
            ShowMsg(m_sLastError)
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '功能：	相机参数设置
    '参数： sender(object),e(eventargs)
    '返回：	
    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
        ' The language is set before the camera's property page is opened.
        Me.myCannon.LangID = 1033
        Me.myCannon.ShowPropertyPage()

    End Sub



    Private Sub SouthCameraScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If m_CanWrite Then
            Select Case e.KeyCode

            End Select
        End If

        ' Passes the modifier state to the navigator so Ctrl or Shift clicks extend the selection.
        ' KeyUp clears both.
        pnlNavigate.CtrlKey = e.Control
        pnlNavigate.ShiftKey = e.Shift
    End Sub

    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        pnlNavigate.CtrlKey = False
        pnlNavigate.ShiftKey = False
    End Sub

    Private Function EndImageEdit(ByVal strFileName As String) As Boolean
        ' Called after the editor saves a file. A file that is not new is copied to the local
        ' path, the record is pointed there and the original is deleted. In every case the record
        ' is flagged for upload and True is returned.
        Dim img As ImageInfo = m_LocalPathFileManage.GetImageInfoByPath(m_strCurSelCLID, strFileName)
        If Not m_LocalPathFileManage.IsNew(strFileName) Then
            Dim strLocalFilePath As String = m_LocalPathFileManage.GetLocalFilePath(Path.GetFileName(strFileName))
            FileLib.CopyFile(strFileName, strLocalFilePath, True)
            img.FilePath = strLocalFilePath
            FileLib.DeleteFile(strFileName)

        End If

        img.NeedUpLoad = True
        Return True
    End Function

End Class
End Namespace
