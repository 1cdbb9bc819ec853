' Captures document images for a list of materials, by camera or scanner, keeps them as ordered
' files in each material's local folder, and lets the user browse, reorder and edit them. The host
' passes the dataset, path manager, error object and material grid through SetArgs, and the
' current row, material code, page and expected page count through SetIndexValue. Only the page
' counter is changed here; the row fields are never reassigned. Every capture path calls TakePhoto
' to write one or more files, stores or reorders them through LocalPathFileManage, then calls
' OpenPic to reload the thumbnail panel and viewer. Failures fill m_sLastError and return False,
' and the click handlers show it.
Imports CommonFun
Imports PegasusImaging.WinForms.ImagXpress7
Namespace SouthCameraScan

  Public Class SouthCameraScan_LPS
    ''' <summary>
    ''' Set only by ConnectCamera; once True, later calls skip reconnecting.
    ''' </summary>
    Private m_bConn As Boolean = False

#Region "变量定义"
    ''' <summary>
    ''' Grid of materials. The code moves to another material by unselecting m_iLastSelIndex,
    ''' setting CurrentRowIndex and selecting that row. Its CurrentCellChanged event recalculates
    ''' page counts in GenYS.
    ''' </summary>
    Private WithEvents m_dgSJCL As ZALRETO.FCDataGrid                                           '收件材料对象


    '最后一次出错信息(用来判断图片是否已经上传结束)
    Private m_sLastError As DalteTia.LogModule.YWMessage
    '是否可写
    Private m_CanWrite As Boolean
    '文件路径管理
    Private m_LocalPathFileManage As LocalPathFileManage
    '材料数据集
    Private m_dsData As DataSet
    '用于保证保存旋转和剪切的图片文件保存旋转不会重复保存剪切,反之亦然
    Private m_bKeepCurLayer As Boolean
    ''' <summary>
    ''' Both flags are copied into the viewer in SetArgs. When SaveAfterRotate is on, rotating an
    ''' image also advances to the next page.
    ''' </summary>
    Private m_bSaveAfterRotate As Boolean
#End Region

    ''' <summary>
    ''' Expects seven values in this order: dataset, path manager, write flag, error object, grid,
    ''' keep-layer flag and save-after-rotate flag. It must run before any capture or browsing,
    ''' because those methods use these fields without null checks. It must also run after the
    ''' control is placed on a form, because m_frmParent is taken from TopLevelControl and drives
    ''' the function-key shortcuts.
    ''' </summary>
    Public Sub SetArgs(ByVal oValue() As Object)
      m_dsData = CType(oValue(0), DataSet)
      m_LocalPathFileManage = CType(oValue(1), LocalPathFileManage)
      m_CanWrite = CType(oValue(2), Boolean)
      Me.m_sLastError = CType(oValue(3), DalteTia.LogModule.YWMessage)
      Me.m_dgSJCL = CType(oValue(4), ZALRETO.FCDataGrid)
      m_bKeepCurLayer = CType(oValue(5), Boolean)
      m_bSaveAfterRotate = CType(oValue(6), Boolean)
      Me.MyViewer.KeepCurLayer = m_bKeepCurLayer
      Me.MyViewer.SaveAfterRotate = m_bSaveAfterRotate
      Me.MyViewer.FilterExtend = "*.jpg"
      m_frmParent = CType(Me.TopLevelControl, Form)
    End Sub

    Public Sub SetKeepCurLayer(ByVal bKeep As Boolean)
      Me.MyViewer.KeepCurLayer = bKeep
    End Sub

    Public Sub SetSaveAfterRotate(ByVal bSave As Boolean)
      Me.MyViewer.SaveAfterRotate = bSave
    End Sub

    Private m_bHasRegisterOCX As Boolean = False
    ''' <summary>
    ''' Connects only while not yet connected, so repeated calls do not reconnect. On success it
    ''' switches to the photo tab and enables the capture buttons, and it returns the cached
    ''' connection state.
    ''' </summary>
    Public Function ConnectCamera() As Boolean
      If Not m_bConn Then
        m_bConn = myCannon.ConnectSouthCamera()
      End If
      If m_bConn Then
        Me.tbcMain.SelectTab(Me.tpPhoto)
        Call SetPhotoButton(True)
      End If
      Return m_bConn
    End Function

    Public Sub DisConnectCamera(ByVal bDispose As Boolean)
      Me.myCannon.DisConnectSouthCamera(bDispose)
    End Sub

    Private Sub SetBrowButton(ByVal bBrow As Boolean)
      Me.btnCut.Enabled = bBrow
      Me.btnRotate.Enabled = bBrow
      Me.btnSavePic.Enabled = bBrow
      Me.btnCancelCut.Enabled = bBrow
      Me.btnPickUp.Enabled = bBrow
      Me.btnClearDirty.Enabled = bBrow
      Me.btnDrag.Enabled = bBrow
    End Sub
    Private Sub SetPhotoButton(ByVal bPhoto As Boolean)
      Me.btnPhoto.Enabled = bPhoto
      Me.btnAppend.Enabled = bPhoto
    End Sub
    ''' <summary>
    ''' True gives browse mode: edit buttons, drag-drop into the panel, cut auto-save and viewer
    ''' editing are enabled. False gives photo mode, where only the capture buttons are enabled. The
    ''' image caption is cleared either way.
    ''' </summary>
    Public Sub SetDataForm1(ByVal bValue As Boolean)
      Call Me.SetBrowButton(bValue)
      Call Me.SetPhotoButton(Not bValue)
      Call ClearPage()
      Me.pnlNavigate.AllowDrop = bValue
      MyViewer.CutAutoSave = bValue
      MyViewer.AllowEdit = bValue
    End Sub
    ''' <summary>
    ''' Controls only the zoom and fit buttons; the edit buttons follow SetDataForm1 instead.
    ''' </summary>
    Public Sub SetWriteable(ByVal bValue As Boolean)
      Me.trbZoom.Enabled = bValue
      Me.btnFitView.Enabled = bValue
      Me.btnOri.Enabled = bValue
    End Sub

    Public Sub CannonFocus()
      myCannon.Focus()
    End Sub

    '外部类行将控制权交给这个类以前,亮传一下值过来
    Private m_iCurSelIndex As Integer = -1                                                                '当前选择索引
    ''' <summary>
    ''' Row currently highlighted in the grid; every move to another row unselects this index first.
    ''' </summary>
    Private m_iLastSelIndex As Integer = -1                                                               '上次选择索引
    ''' <summary>
    ''' 1-based page number of the next capture. AutoTakePhoto increments it after each shot and
    ''' never resets it, so the host has to pass a fresh value through SetIndexValue for each
    ''' material.
    ''' </summary>
    Private m_iCurSelPageIndex As Integer = 1                                                             '当前页数
    Private m_strCurSelCLBH As String = String.Empty                                                      '当前材料编号
    ''' <summary>
    ''' Zero means the material has no expected count, so sequential capture keeps numbering pages
    ''' without moving to the next material.
    ''' </summary>
    Private m_iCurSelCLYS As Integer = 0                                                                  '当前材料页数
    ''' <summary>
    ''' Expects five values in this order: current row, last selected row, page index, material code
    ''' and expected page count.
    ''' </summary>
    Public Sub SetIndexValue(ByVal oValue() As Object)
      Me.m_iCurSelIndex = CType(oValue(0), Integer)
      Me.m_iLastSelIndex = CType(oValue(1), Integer)
      Me.m_iCurSelPageIndex = CType(oValue(2), Integer)
      Me.m_strCurSelCLBH = CType(oValue(3), String)
      Me.m_iCurSelCLYS = CType(oValue(4), Integer)
    End Sub

    ''' <summary>
    ''' The scanner path shows the driver dialog only when tsbShowUI is checked and keeps the
    ''' viewer's error text as the detail. The camera path captures straight to strFileName. Either
    ''' failure is reported as a prompt-level message.
    ''' </summary>
    Private Function TakePhoto(ByVal strFileName As String, ByVal bScanner As Boolean) As Boolean
      If bScanner Then

        If Not MyViewer.Scan(0, Me.tsbShowUI.Checked, strFileName) Then
          m_sLastError.Type = DalteTia.LogModule.消息类型.提示
          m_sLastError.Message = "扫描失败!"
          m_sLastError.DetailMsg = MyViewer.LastError
          Return False
        End If
      Else
        If Not myCannon.Capture(strFileName) Then
          m_sLastError.Type = DalteTia.LogModule.消息类型.提示
          m_sLastError.Message = "拍照失败!"
          m_sLastError.DetailMsg = m_sLastError.Message
          Return False
        End If
      End If
      Return True
    End Function

    Public Function PerformScan() As Boolean
      Return AutoTakePhoto(True)
    End Function

    ''' <summary>
    ''' Sequential capture for the selected material, saving one page per call under page number
    ''' m_iCurSelPageIndex. When the material has an expected count and its last page is taken, the
    ''' grid moves to the next row. After the final row it switches to the browse tab on row 0.
    ''' Example: with a count of 3, the page goes 1, 2, 3, and the third shot moves on.
    ''' </summary>
    Private Function AutoTakePhoto(ByVal bScanner As Boolean) As Boolean
      If m_iCurSelIndex = -1 Then
        m_sLastError = Nothing
        Return False
      End If
      If String.IsNullOrEmpty(m_strCurSelCLBH) Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.警告
        m_sLastError.Message = String.Format("第[{0}]条材料没有保存!", m_iCurSelIndex.ToString)
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLBH)
      Dim blMaterialHasPhotos As Boolean
      blMaterialHasPhotos = m_iCurSelCLYS > 0
      ' Only the first page can trigger an overwrite. If the panel already shows images, the user
      ' either wipes the folder or skips. Declining on a material with no expected count returns
      ' True without capturing.
      If m_iCurSelPageIndex = 1 Then
        If pnlNavigate.CellsCount > 0 Then
          If DalteTia.MessageShow.ShowMsg("当前文件已经进行过拍照,是否覆盖继续拍照?", DalteTia.MessageShow.MsgStyle.YesNo) = MsgBoxResult.No Then
            If blMaterialHasPhotos Then
              If DalteTia.MessageShow.ShowMsg("是否跳到下一个材料继续拍照?", DalteTia.MessageShow.MsgStyle.YesNo) = MsgBoxResult.No Then
                Return True
              End If
              ' The recursive call reads the same index fields, so it targets the next material
              ' only if SetIndexValue has been called during the row change.
              m_dgSJCL.UnSelect(m_iLastSelIndex)
              m_dgSJCL.CurrentRowIndex = m_iCurSelIndex + 1
              m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
              Return AutoTakePhoto(bScanner)
            Else
              Return True
            End If
          Else
            ' Overwrite confirmed: every file in the material's folder is deleted before page 1 is
            ' taken again.
            DalteTia.FileLib.DelDirectoryFiles(strLocalFileDir)
          End If
        End If
      End If
      Dim strFileName As String
      strFileName = m_LocalPathFileManage.GetFilePath(strLocalFileDir, m_iCurSelPageIndex)
      DalteTia.FileLib.CreateDirectory(strFileName)
      If Not TakePhoto(strFileName, bScanner) Then
        Return False
      End If
      ' Shows pages done against the expected count; for example, page 2 of 3 gives 2/3. With no
      ' expected count the second number is 0.
      lblStatus.Text = String.Format("已完成{0}/{1}张图片!", m_iCurSelPageIndex, m_iCurSelCLYS)
      If blMaterialHasPhotos Then

        If m_iCurSelPageIndex = m_iCurSelCLYS Then
          ' The current row is the last row of the dataset's default view, so the whole list is
          ' finished.
          If m_iCurSelIndex = m_dsData.Tables(0).DefaultView.Count - 1 Then
            DalteTia.MessageShow.ShowMsg("拍照完成!", DalteTia.MessageShow.MsgStyle.Informaiton)
            tbcMain.SelectedTab = Me.tpBrow
            m_dgSJCL.UnSelect(m_iLastSelIndex)
            m_dgSJCL.CurrentRowIndex = 0
            m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
            OpenPic()
          Else

            m_dgSJCL.UnSelect(m_iLastSelIndex)
            m_dgSJCL.CurrentRowIndex = m_iCurSelIndex + 1
            m_dgSJCL.Select(m_dgSJCL.CurrentRowIndex)
          End If

        Else
          ' More pages are expected for this material.
          m_iCurSelPageIndex += 1
        End If
      Else
        ' No expected count, so pages keep being numbered for the same material.
        m_iCurSelPageIndex += 1
      End If
      Return True
    End Function
    ''' <summary>
    ''' On every grid cell change, writes into each row's YS column the number of files in that
    ''' material's local folder. Deleted rows, rows without a material code, and materials whose
    ''' folder does not exist are skipped and keep their old YS. The grid's DataSource must be a
    ''' DataView; any exception is logged rather than shown.
    ''' </summary>
    Private Sub GenYS(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_dgSJCL.CurrentCellChanged
      Try
        Dim dg As DataGrid = CType(sender, DataGrid)
        Dim dtData As DataTable = CType(dg.DataSource, DataView).Table

        For Each dr As DataRow In dtData.Rows
          If dr.RowState = DataRowState.Deleted Then
            Continue For
          End If
          If IsDBNull(dr("CLBH")) Then
            Continue For
          End If
          Dim sCLBH As String = dr("CLBH").ToString
          Dim sLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(sCLBH)
          If IO.Directory.Exists(sLocalFileDir) Then
            Dim iYS As Integer = IO.Directory.GetFiles(sLocalFileDir).Length
            dr("YS") = iYS.ToString
          End If
        Next
      Catch ex As Exception
        m_sLastError.Type = DalteTia.LogModule.消息类型.出错
        m_sLastError.Message = ("计算页数出现异常!")
        m_sLastError.DetailMsg = ex
        DalteTia.MessageShow.WriteLog(m_sLastError)
      End Try
    End Sub
    ''' <summary>
    ''' Captures one image and inserts it before the selected thumbnail, then renumbers the
    ''' material's files in the new order. Example: files a, b, c with b selected become a, new, b,
    ''' c. At least one image and a selection are required.
    ''' </summary>
    Private Function InsertTakePhoto(ByVal bScanner As Boolean) As Boolean
      If pnlNavigate.FileNames Is Nothing OrElse pnlNavigate.FileNames.Length = 0 Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.提示
        m_sLastError.Message = ("当前视图里没有图片!")
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      Dim iCurIdx As Integer = pnlNavigate.SelectedIndex
      If iCurIdx = -1 Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.提示
        m_sLastError.Message = ("请先选择要追加的图片!")
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      Dim arrList As New ArrayList
      arrList.AddRange(pnlNavigate.FileNames)
      Dim strNewFile As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
      If Not TakePhoto(strNewFile, bScanner) Then
        Return False
      End If
      arrList.Insert(iCurIdx, strNewFile)
      ' The panel is cleared before RenameLocalFile receives the new order. The temporary capture
      ' file is deleted afterwards and the panel is reloaded.
      pnlNavigate.ClearRange()
      m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, arrList)
      DalteTia.FileLib.DeleteFile(strNewFile)
      OpenPic()
      Return True
    End Function
    ''' <summary>
    ''' Captures to a temporary file and overwrites the selected image's file with it, so the order
    ''' and count of files stay the same.
    ''' </summary>
    Private Function ReplaceTakePhoto(ByVal bScanner As Boolean) As Boolean
      If pnlNavigate.FileNames Is Nothing OrElse pnlNavigate.FileNames.Length = 0 Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.提示
        m_sLastError.Message = ("当前视图里没有图片!")
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      Dim iCurIdx As Integer = pnlNavigate.SelectedIndex
      If iCurIdx = -1 Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.提示
        m_sLastError.Message = ("请先选择要替换的图片!")
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      Dim strNewFile As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
      If Not TakePhoto(strNewFile, bScanner) Then
        Return False
      End If
      DalteTia.FileLib.CopyFile(strNewFile, pnlNavigate.FileNames(iCurIdx), True)
      DalteTia.FileLib.DeleteFile(strNewFile)
      Return OpenPic()
    End Function

    ''' <summary>
    ''' Adds one capture after the last existing image and renumbers the material's files.
    ''' </summary>
    Private Function AppendTakePhoto(ByVal bScanner As Boolean) As Boolean
      Dim aryOldFiles() As String = pnlNavigate.FileNames
      Dim arrList As New ArrayList
      arrList.AddRange(aryOldFiles)
      Dim strNewFile As String = m_LocalPathFileManage.GetTmpFilePath(m_strCurSelCLBH)
      If Not TakePhoto(strNewFile, bScanner) Then
        Return False
      End If
      arrList.Add(strNewFile)
      m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, arrList)
      DalteTia.FileLib.DeleteFile(strNewFile)
      OpenPic()
      Return True
    End Function

    ''' <summary>
    ''' Batch scan into the current material. The viewer is given a numbered file pattern, and each
    ''' scanned image i is expected at that pattern formatted with i. Example: 3 images give the
    ''' pattern filled with 0, 1 and 2. These are appended after the existing files and passed to
    ''' SelectLocalFile2.
    ''' </summary>
    Private Function ScanAll(ByVal bScanner As Boolean) As Boolean
      Dim aryOldFiles() As String = pnlNavigate.FileNames
      Dim arrList As New List(Of String)
      arrList.AddRange(aryOldFiles)
      Dim sPreFile As String = m_LocalPathFileManage.GetTmpFilePath3(String.Empty)
      MyViewer.SetScanAllSet(sPreFile)
      Dim strNewFile As String = m_LocalPathFileManage.GetTmpFilePath2(String.Empty)
      If Not TakePhoto(strNewFile, bScanner) Then
        Return False
      End If
      Dim iTmpFileCount As Integer = MyViewer.GetImageCount
      For i As Integer = 0 To iTmpFileCount - 1
        Dim sFile As String = String.Format(sPreFile, i.ToString)
        arrList.Add(sFile)
      Next
      m_LocalPathFileManage.SelectLocalFile2(m_strCurSelCLBH, arrList.ToArray)
      OpenPic()
      Return True
    End Function
    ''' <summary>
    ''' Batch scan split across consecutive materials by each material's expected page count. Pages
    ''' are collected until the count is reached or the scan ends, then committed to the current
    ''' material, and the grid moves to the next row. The loop rereads m_iCurSelCLYS and
    ''' m_strCurSelCLBH on every pass, so the split follows the grid only if SetIndexValue runs on
    ''' each row change. The first batch also includes the files already shown in the panel.
    ''' </summary>
    Private Function ScanAll2(ByVal bScanner As Boolean) As Boolean
      Dim aryOldFiles() As String = pnlNavigate.FileNames
      Dim arrList As New List(Of String)
      arrList.AddRange(aryOldFiles)
      Dim sPreFile As String = m_LocalPathFileManage.GetTmpFilePath3(String.Empty)
      MyViewer.SetScanAllSet(sPreFile)
      Dim strNewFile As String = m_LocalPathFileManage.GetTmpFilePath2(String.Empty)
      If Not TakePhoto(strNewFile, bScanner) Then
        Return False
      End If
      Dim iTmpFileCount As Integer = MyViewer.GetImageCount
      Dim addCount As Integer = 0

      For i As Integer = 0 To iTmpFileCount - 1
        ' A material expecting no pages is skipped by moving to the next row, without consuming an
        ' image.
        If m_iCurSelCLYS = 0 Then
          Me.m_dgSJCL.UnSelect(m_iLastSelIndex)
          Me.m_dgSJCL.CurrentRowIndex = m_iCurSelIndex + 1
          Me.m_dgSJCL.Select(Me.m_dgSJCL.CurrentRowIndex)
        End If
        If addCount < m_iCurSelCLYS Then
          Dim sFile As String = String.Format(sPreFile, i.ToString)
          arrList.Add(sFile)
          addCount += 1
          ' Example: with an expected count of 2 and 3 scanned images, images 0 and 1 are
          ' committed here, the grid moves on, and image 2 starts the next material's batch.
          If addCount = m_iCurSelCLYS OrElse i = iTmpFileCount - 1 Then
            m_LocalPathFileManage.SelectLocalFile2(m_strCurSelCLBH, arrList.ToArray)
            arrList.Clear()
            addCount = 0
            If m_dgSJCL.CurrentRowIndex <> m_dgSJCL.RowCount - 1 Then
              Me.m_dgSJCL.UnSelect(m_iLastSelIndex)
              Me.m_dgSJCL.CurrentRowIndex = m_iCurSelIndex + 1
              Me.m_dgSJCL.Select(Me.m_dgSJCL.CurrentRowIndex)
            ElseIf i <> iTmpFileCount - 1 Then
              DalteTia.MessageShow.ShowMsg("扫描结果页数比收件设置页数多,请检查各收件页数情况.", DalteTia.MessageShow.MsgStyle.Informaiton)
              Exit For
            End If

          End If

        End If

      Next

      OpenPic()
      ' The temporary scan folder is emptied after all batches are committed.
      DalteTia.FileLib.DelDirectoryFiles(IO.Path.GetDirectoryName(sPreFile))
      Return True
    End Function

    ''' <summary>
    ''' After confirmation, removes the selected images from the ordered list and renumbers the
    ''' remaining files. Answering No returns True, so no error is shown.
    ''' </summary>
    Private Function DelFile() As Boolean
      Dim aryOldFiles() As String = pnlNavigate.SelectedFileNames
      If aryOldFiles Is Nothing OrElse aryOldFiles.Length = 0 Then
        m_sLastError.Type = DalteTia.LogModule.消息类型.提示
        m_sLastError.Message = ("请选择要删除的文件!")
        m_sLastError.DetailMsg = m_sLastError.Message
        Return False
      End If
      If DalteTia.MessageShow.ShowMsg("确定要删除选中的文件吗?", DalteTia.MessageShow.MsgStyle.YesNo) = MsgBoxResult.Yes Then
        Dim aryAllFiles() As String = pnlNavigate.FileNames
        Dim arrList As New ArrayList
        arrList.AddRange(aryAllFiles)
        pnlNavigate.ClearRange()
        For Each sFile As String In aryOldFiles
          arrList.Remove(sFile)
        Next
        arrList.TrimToSize()
        m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, arrList)
        Return OpenPic()
      End If
      Return True

    End Function
    ''' <summary>
    ''' Reloads the material's thumbnails, closes the viewer's current file and clears the caption.
    ''' When images exist and none is selected, it selects the first one and returns ShowPic's
    ''' result.
    ''' </summary>
    Private Function OpenPic() As Boolean
      Dim strLocalFileDir As String = m_LocalPathFileManage.GetLocalFileDir(m_strCurSelCLBH)
      AddNavigate(strLocalFileDir)
      MyViewer.CloseCurFile()
      ClearPage()
      If pnlNavigate.CellsCount > 0 AndAlso pnlNavigate.SelectedItem Is Nothing Then
        pnlNavigate.SelectedIndex = 0
        Return ShowPic()
      End If
      Return True
    End Function

    ''' <summary>
    ''' Applies the panel layout before every load. Dragging is allowed only when writable, and each
    ''' cell's width is 80% of the fitted height; for example, 100 gives 80.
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

    Private Sub SetPreNextLab()
      Me.lblPre.Enabled = Not pnlNavigate.IsFirstPage
      Me.lblNext.Enabled = Not pnlNavigate.IsLastPage
    End Sub

    ''' <summary>
    ''' Opens the selected thumbnail's file only when it exists on disk. No selection or a missing
    ''' file still returns True.
    ''' </summary>
    Private Function ShowPic() As Boolean
      Dim index As Integer = pnlNavigate.SelectedIndex
      If index <> -1 Then
        Dim strFile As String = pnlNavigate.SelectedFileName
        If Not String.IsNullOrEmpty(strFile) AndAlso DalteTia.FileLib.IsFileExists(strFile, CType(0, DalteTia.FileLib.路径判断条件)) Then
          If Not MyViewer.OpenFile(strFile) Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.提示
            m_sLastError.Message = MyViewer.LastError
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
          End If
          ShowPageStau()
          MyViewer.FitView()
          MyViewer.Refresh()
        End If
      End If
      Return True
    End Function
    Private Sub ClearPage()
      Me.labPicName.Text = String.Empty
    End Sub
    Private Sub ShowPageStau()
      ' The caption uses column MC of the current row; for example, the first of four images reads
      ' page 1/4. m_iCurSelIndex must be a valid row of the default view.
      Dim strCLMC As String = Me.m_dsData.Tables(0).DefaultView.Item(Me.m_iCurSelIndex).Row("MC").ToString
      Me.labPicName.Text = String.Format("{0}——第{1}/{2}页", strCLMC, (pnlNavigate.SelectedIndex + 1).ToString, pnlNavigate.CellsCount.ToString)
    End Sub
    ''' <summary>
    ''' Switching to the browse tab reloads the images, so captures taken on the photo tab appear.
    ''' </summary>
    Private Sub TabChange()
      If Me.tbcMain.SelectedTab Is Me.tpBrow Then
        If Not OpenPic() Then
          DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Moves to the next image, or at the material's last image moves the grid to the next row. On
    ''' the last row it only shows a message.
    ''' </summary>
    Private Sub AutoGotoNextFile()
      Dim b As Boolean
      b = GotoNextPage()
      If Not b Then
        Dim Idx As Integer = m_dsData.Tables(0).DefaultView.Count
        If m_iCurSelIndex = Idx - 1 Then
          DalteTia.MessageShow.ShowMsg("已到最后一个文件!", DalteTia.MessageShow.MsgStyle.Informaiton)
        Else
          Me.m_dgSJCL.UnSelect(m_iLastSelIndex)
          Me.m_dgSJCL.CurrentRowIndex = m_iCurSelIndex + 1
          Me.m_dgSJCL.Select(Me.m_dgSJCL.CurrentRowIndex)
        End If
      End If

    End Sub
    ''' <summary>
    ''' Returns False at the last image without changing the selection; ShowPic's result is not
    ''' checked.
    ''' </summary>
    Private Function GotoNextPage() As Boolean
      Dim curIndex As Integer = pnlNavigate.SelectedIndex
      Dim cnt As Integer = pnlNavigate.CellsCount
      If curIndex < cnt - 1 Then
        curIndex += 1
        pnlNavigate.SelectedIndex = curIndex
        ShowPic()
        Return True
      End If
      Return False
    End Function
    Private Function GotoPrePage() As Boolean
      Dim curIndex As Integer = pnlNavigate.SelectedIndex
      Dim cnt As Integer = pnlNavigate.CellsCount
      If curIndex > 0 Then
        curIndex -= 1
        pnlNavigate.SelectedIndex = curIndex
        ShowPic()
        Return True
      End If
      Return False
    End Function
    Private Sub RefreshCell()
      pnlNavigate.RefreshCell(pnlNavigate.SelectedIndex)
    End Sub

    Private Sub SavePIC()
      If Not String.IsNullOrEmpty(MyViewer.CurFileName) Then
        MyViewer.SaveCurFile()
        RefreshCell()
      End If
    End Sub

    Private Sub SaveCutPIC(ByVal bRefresh As Boolean)
      MyViewer.CutSave()
      If bRefresh Then
        Call RefreshCell()
      End If
    End Sub

    ''' <summary>
    ''' Only drags carrying an Integer array are accepted; other dropped data is ignored.
    ''' </summary>
    Private Function IsPnlDataValidate(ByVal e As System.Windows.Forms.DragEventArgs) As Boolean   '拖放到图象浏览区控件上的数据对象的验证
      If e.Data.GetDataPresent(GetType(Integer())) Then
        Return True
      End If
      Return False


    End Function

    ''' <summary>
    ''' Moves one image: the selected file is removed and reinserted at the drop position. The
    ''' position is shifted down by one when the drop is after the source, because the removal
    ''' shortened the list. Example: a, b, c, d with a dropped at 3 gives b, c, a, d. Only
    ''' SelectedIndex moves, even with a multiple selection.
    ''' </summary>
    Private Sub PnlNavDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)        '验证完数据格式后将数据放到图像浏览区控件.
      If Not IsPnlDataValidate(e) Then
        Exit Sub
      End If
      Dim iDestPos As Integer = pnlNavigate.DragPos
      Dim iSourcePos As Integer
      Dim iNewPos As Integer
      If iDestPos = -1 Then
        Exit Sub
      End If
      Dim aryOldFiles() As String = pnlNavigate.FileNames
      Dim arrList As New ArrayList
      arrList.AddRange(aryOldFiles)
      iSourcePos = pnlNavigate.SelectedIndex
      Dim iTmp As String = CStr(arrList(iSourcePos))
      arrList.RemoveAt(iSourcePos)
      arrList.TrimToSize()
      iNewPos = iDestPos
      If iDestPos > iSourcePos Then
        iNewPos = iNewPos - 1
      End If
      ' A drop after the last item lands at Count and is appended; for example, a dropped at 4
      ' gives b, c, d, a.
      If iNewPos = arrList.Count Then
        arrList.Add(iTmp)
      Else
        arrList.Insert(iNewPos, iTmp)
      End If

      arrList.TrimToSize()
      pnlNavigate.ClearRange()
      m_LocalPathFileManage.RenameLocalFile(m_strCurSelCLBH, arrList)      '文件名称修改
      If Not OpenPic() Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
    End Sub



    Public Function RefreshPic() As Boolean
      Return OpenPic()
    End Function
    Private Sub btnSavePic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSavePic.Click
      SavePIC()
    End Sub

    ''' <summary>
    ''' These buttons move the thumbnail panel by display page, not by image, and then update which
    ''' arrows are enabled.
    ''' </summary>
    Private Sub lblPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPre.Click
      Me.pnlNavigate.GotoPrePage()
      SetPreNextLab()
    End Sub

    Private Sub lblNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblNext.Click
      Me.pnlNavigate.GotoNextPage()
      SetPreNextLab()
    End Sub

    Private Sub pnlNavigate_CellClick(ByVal sender As System.Object, ByVal parentcontrol As System.Object, ByVal e As System.EventArgs) Handles pnlNavigate.CellClick
      If Not ShowPic() Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
    End Sub

    Private Sub pnlNavigate_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlNavigate.DragDrop
      PnlNavDragDrop(e)
    End Sub

    Private Sub btnCancelCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelCut.Click
      Call MyViewer.CancelEdit()
    End Sub

    Private Sub btnCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCut.Click
      Call MyViewer.CutPIC()
    End Sub

    Private Sub btnPickUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPickUp.Click
      Call MyViewer.PickUpColor()
    End Sub

    Private Sub btnClearDirty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearDirty.Click
      Call MyViewer.CleanPIC()
    End Sub

    ''' <summary>
    ''' Rotates 90 degrees and saves at once. With SaveAfterRotate on, it also advances the way
    ''' Enter does.
    ''' </summary>
    Private Sub btnRotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate.Click
      MyViewer.Rotate(90)
      MyViewer.SaveRotate()
      If MyViewer.SaveAfterRotate Then
        AutoGotoNextFile()
      End If
    End Sub

    Private Sub btnDrag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDrag.Click
      MyViewer.DragPic()
    End Sub

    Private Sub btnCorrect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCorrect.Click
      Call MyViewer.CorrectPIC()
    End Sub
    ''' <summary>
    ''' Double-click saves the cut area without refreshing the thumbnail, then advances to the next
    ''' image or material.
    ''' </summary>
    Private Sub MyViewer_DblClickdotNet(ByVal classPtr As Integer, ByVal objID As Integer) Handles MyViewer.DblClickdotNet
      SaveCutPIC(False)
      AutoGotoNextFile()
    End Sub
    ''' <summary>
    ''' A Shift value of 2 is the Ctrl flag of ActiveX key events, so these are Ctrl+X, Ctrl+S and
    ''' Ctrl+Z. Enter advances across materials, while PageDown and PageUp stay within the current
    ''' material.
    ''' </summary>
    Private Sub MyViewer_KeyDowndotNet(ByVal classPtr As Integer, ByVal objID As Integer, ByVal KeyCode As Short, ByVal [Shift] As Short) Handles MyViewer.KeyDowndotNet
      Select Case KeyCode
        Case Keys.X
          If [Shift] = 2 Then
            SaveCutPIC(False)
            AutoGotoNextFile()
          End If
        Case Keys.S
          If [Shift] = 2 Then
            SavePIC()
          End If
        Case Keys.Enter
          AutoGotoNextFile()
        Case Keys.PageDown, Keys.Enter
          GotoNextPage()
        Case Keys.PageUp
          GotoPrePage()
        Case Keys.Z
          If [Shift] = 2 Then
            MyViewer.Undo()
          End If
      End Select
    End Sub

    Private Sub tbcMain_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcMain.SelectedIndexChanged
      Call TabChange()
    End Sub

    Private Sub btnDelPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPic.Click
      Try
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If Not DelFile() Then
          DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
      Catch ex As Exception
      End Try
    End Sub

    Private m_iLastSelValue As Integer = 0
    ''' <summary>
    ''' Zooms one step per change, with the direction taken from comparing to the previous value,
    ''' which starts at 0. A jump of several ticks still zooms only once.
    ''' </summary>
    Private Sub trbZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbZoom.ValueChanged
      If m_iLastSelValue < trbZoom.Value Then
        MyViewer.ZoomIn()
      Else
        MyViewer.ZoomOut()
      End If
      m_iLastSelValue = trbZoom.Value
    End Sub
    Private Sub SouthCameraScan_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub
    Private Sub SouthCameraScan_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    Private Sub btnFitView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFitView.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      MyViewer.FitView()
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnOri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOri.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      MyViewer.OrgZoom()
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhoto.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not AutoTakePhoto(False) Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not AppendTakePhoto(False) Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplace.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not ReplaceTakePhoto(False) Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not InsertTakePhoto(False) Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnDelPhoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelPhoto.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not DelFile() Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnPhotoSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPhotoSet.Click
      ' Sets the camera control's language ID before opening its property page.
      myCannon.LangID = 1033
      myCannon.ShowPropertyPage()
    End Sub

    Private Sub SouthCameraScan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
      ' Gives the viewer this control's window handle for scanning.
      Me.MyViewer.ScanHandle = Me.Handle.ToInt32
    End Sub

    ''' <summary>
    ''' One handler for the scanner toolbar buttons, chosen by the sender's Name. Any False result
    ''' shows m_sLastError. tsbShowUI is not in this list; it only acts as a toggle that TakePhoto
    ''' reads.
    ''' </summary>
    Private Sub tsbScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbAddScan.Click, tsbDel.Click, tsbReplaceScan.Click, tsbScan.Click, tsbSelScanner.Click, tsbScannerSet.Click, tspScanAll.Click, tsbScanOneList.Click, tsbInsertScan.Click
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      Dim bRslt As Boolean = False
      Dim sName As String = CType(sender, ToolStripButton).Name
      If sName = tsbScan.Name Then
        bRslt = AutoTakePhoto(True)
      ElseIf sName = tsbAddScan.Name Then
        bRslt = AppendTakePhoto(True)
      ElseIf sName = tsbScanOneList.Name Then
        bRslt = ScanAll(True)
      ElseIf sName = tspScanAll.Name Then
        bRslt = ScanAll2(True)
      ElseIf sName = tsbReplaceScan.Name Then
        bRslt = ReplaceTakePhoto(True)
      ElseIf sName = tsbDel.Name Then
        bRslt = DelFile()
      ElseIf sName = tsbSelScanner.Name Then
        bRslt = MyViewer.SelectScanner()
        If Not bRslt Then
          m_sLastError.Type = DalteTia.LogModule.消息类型.提示
          m_sLastError.Message = "选择扫描仪出现异常!"
          m_sLastError.DetailMsg = MyViewer.LastError
        End If
      ElseIf sName = tsbScannerSet.Name Then
        bRslt = MyViewer.SetScanParam()
        If Not bRslt Then
          m_sLastError.Type = DalteTia.LogModule.消息类型.提示
          m_sLastError.Message = "选择扫描仪出现异常!"
          m_sLastError.DetailMsg = MyViewer.LastError
        End If
      ElseIf sName = tsbInsertScan.Name Then
        bRslt = InsertTakePhoto(True)
      End If
      If Not bRslt Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
      End If
      Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keyboard entry point for the host. F2 takes a single capture, F3 appends, F4 replaces, F5
    ''' batch-scans into one material, F6 splits a batch across materials, F11 deletes and F10
    ''' saves. Any other key does nothing and returns True.
    ''' </summary>
    Public Function PerformScan(ByVal key As Keys) As Boolean
      Dim bRslt As Boolean = False
      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      Select Case key

        Case Keys.F2
          '单拍
          bRslt = AutoTakePhoto(True)
        Case Keys.F3
          '增拍
          bRslt = AppendTakePhoto(True)
        Case Keys.F4
          '替换拍照
          bRslt = ReplaceTakePhoto(True)
        Case Keys.F5
          '全部扫描
          bRslt = ScanAll(True)
        Case Keys.F6
          '全部扫描
          bRslt = ScanAll2(True)
        Case Keys.F11
          '删除图片 
          bRslt = DelFile()
        Case Keys.F10
          Me.SavePIC()
          bRslt = True
        Case Else
          bRslt = True
      End Select
      Windows.Forms.Cursor.Current = Cursors.Default
      If Not bRslt Then
        DalteTia.MessageShow.ShowMsg(m_sLastError)
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Assigned in SetArgs from TopLevelControl. It is Nothing, and the shortcuts are inactive, if
    ''' the control had no top-level parent at that point.
    ''' </summary>
    Private WithEvents m_frmParent As Form
    ''' <summary>
    ''' Function keys reach the toolbar through PerformClick, so they share tsbScan_Click, and they
    ''' act only when writable. Ctrl and Shift states are always passed to the panel for
    ''' multi-selection and are cleared on key up.
    ''' </summary>
    Private Sub m_frmParent_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_frmParent.KeyDown
      If Me.m_CanWrite Then
        Select Case e.KeyCode

          Case Keys.F2
            '单拍
            Me.tsbScan.PerformClick()
          Case Keys.F3
            '增拍
            Me.tsbAddScan.PerformClick()
          Case Keys.F4
            '替换拍照
            Me.tsbReplaceScan.PerformClick()
          Case Keys.F5
            '全部扫描
            Me.tsbScanOneList.PerformClick()
          Case Keys.F6
            '全部扫描
            Me.tspScanAll.PerformClick()
          Case Keys.F11
            '删除图片 
            Me.tsbDel.PerformClick()

        End Select
      End If
      Me.pnlNavigate.CtrlKey = e.Control
      Me.pnlNavigate.ShiftKey = e.Shift
    End Sub
    Private Sub m_frmParent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_frmParent.KeyUp
      Me.pnlNavigate.CtrlKey = False
      Me.pnlNavigate.ShiftKey = False
    End Sub

  End Class
End Namespace
