' Lists the .cll form files found under a directory in a tree and hosts an embedded SolvaBexInner
' form whose CellOperation opens, saves, prints and deletes the selected file. Beloaded must run
' first: it fills the tree, drops top-level nodes that have no children, and creates the embedded
' form and m_pCellOperation that the other methods use. Selecting a leaf by mouse or keyboard
' opens its file. Toolbar buttons call private operations that return False and fill m_sLastError
' on failure, and the click handler then shows that message. GetSelNodeFileName is the shared gate
' that checks the selection and the file's existence before open, save or delete.
Imports ZALRETO

''' <summary>
''' 本地表单管理器
''' </summary>
Public Class FrmLocalCellManage

    Private m_strDir As String
    Private m_frmCellIn As SolvaBexInner
    ''' <summary>
    ''' Operation object taken from the embedded form once; open, save and delete all act through
    ''' its MyCell, so they work on the same loaded file.
    ''' </summary>
    Private m_pCellOperation As CellOperation
    ''' <summary>
    ''' Filled on each failing path just before False is returned; the click handlers read it right
    ''' after the call, so it describes only the most recent failure.
    ''' </summary>
    Private m_sLastError As DalteTia.LogModule.YWMessage
    Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' Returns False with a serious-error message if anything throws. A repeated call keeps the
    ''' existing embedded form, because it is created only while m_frmCellIn is Nothing.
    ''' </summary>
    Public Function Beloaded(ByVal strDir As String) As Boolean
        Try
            m_strDir = strDir

            Dim trvRoot As FCTreeView
            trvRoot = Me.tvFile
            trvRoot.InitialFileList(trvRoot.Nodes, strDir, ".cll")
            Dim objTempFile As System.Windows.Forms.TreeNode = Nothing
            Dim i As Integer
            ' Walks backwards so that removing a node does not shift indices still to be visited;
            ' e.g. with 3 nodes, removing index 2 leaves indices 0 and 1 unchanged.
            For i = trvRoot.Nodes.Count - 1 To 0 Step -1
                objTempFile = trvRoot.Nodes(i)
                If objTempFile.Nodes.Count = 0 Then
                    trvRoot.Nodes.Remove(objTempFile)
                End If
            Next
            trvRoot.ExpandAll2()
            trvRoot = Nothing

            If m_frmCellIn Is Nothing Then
                m_frmCellIn = New SolvaBexInner()
                With m_frmCellIn
                    .ShowBYSJY = False
                End With

                ' Cached here; it must be set before any tree selection tries to open a file.
                m_pCellOperation = m_frmCellIn.CellOperation
                UICommon.CtrlFun.AddFormToPanel(m_frmCellIn, Me.pnlCell)
            End If

            Return True
        Catch ex As Exception
            m_sLastError.Type = DalteTia.LogModule.消息类型.严重错误
            m_sLastError.Message = "初始化出现异常!"
            m_sLastError.DetailMsg = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only a node the tree reports as a leaf counts as a form node; anything else records a basic
    ''' error and yields Nothing.
    ''' </summary>
    Private Function GetSelNode() As TreeNode
        Dim FileNode As System.Windows.Forms.TreeNode = Me.tvFile.SelectedNode
        If Not tvFile.IsLeafNode(FileNode) Then
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.基本错误
            Me.m_sLastError.Message = "请选择表单节点!"
            Me.m_sLastError.DetailMsg = Me.m_sLastError.Message

            Return Nothing
        End If

        Return FileNode
    End Function

    Private Function GetSelNodeFileName() As String
        Dim slctFileNode As System.Windows.Forms.TreeNode = GetSelNode()
        If slctFileNode Is Nothing Then
            Return String.Empty
        End If

        Dim strCellName As String = slctFileNode.Text
        ' Tag is expected to be an object array whose second element holds the full file path; the
        ' node text is only the display name used in the error message.
        Dim strCellFilePath As String = CType(slctFileNode.Tag, Object())(1).ToString()
        ' Checking existence up front means callers receive either an existing path or an empty
        ' string, with m_sLastError already set in the empty case.
        If Not DalteTia.FileLib.IsFileExists(strCellFilePath, DalteTia.FileLib.路径判断条件.文件) Then
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.基本错误
            Me.m_sLastError.Message = String.Format("表单名[{0}]对应的文件不存在!", strCellName)
            Me.m_sLastError.DetailMsg = String.Format("文件地址为[{0}].", strCellFilePath)

            Return String.Empty
        End If

        Return strCellFilePath
    End Function

    Private Function OpenCell() As Boolean
        Try
            Dim strFilePath As String = Me.GetSelNodeFileName()
            If String.IsNullOrEmpty(strFilePath) Then
                Return False
            End If

            ' OpenFile reports success as 1; any other value is kept as the error code in the
            ' detail text.
            Dim iRet As Integer = m_pCellOperation.MyCell.OpenFile(strFilePath, String.Empty)
            If (iRet <> 1) Then
                Me.m_sLastError.Type = DalteTia.LogModule.消息类型.提示错误
                Me.m_sLastError.Message = "打开表单文件失败!"
                Me.m_sLastError.DetailMsg = String.Format("错误代码:{0}", iRet)

                Return False
            End If

            Return True
        Catch ex As Exception
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.严重错误
            Me.m_sLastError.Message = "打开表单文件出现异常!"
            Me.m_sLastError.DetailMsg = ex

            Return False
        End Try
    End Function

    ''' <summary>
    ''' With bSaveAs the selected file is still validated first, but the content is written to the
    ''' path chosen in the save dialog, and the tree is not updated for that new file.
    ''' </summary>
    Private Function SaveCell(ByVal bSaveAs As Boolean) As Boolean
        Try
            Dim strFilePath As String = Me.GetSelNodeFileName()
            If String.IsNullOrEmpty(strFilePath) Then
                Return False
            End If

            If bSaveAs Then
                Dim strDestFile As String = UICommon.LocalSel.SaveFile("cll文件", "*.cll")
                If String.IsNullOrEmpty(strDestFile) Then
                    ' A fresh message replaces any earlier error, so a cancelled dialog carries no
                    ' stale error text back to the handler.
                    m_sLastError = New DalteTia.LogModule.YWMessage
                    Return False
                End If

                strFilePath = strDestFile
            End If

            ' Confirmation comes after the path is chosen, so cancelling here also discards a path
            ' picked for Save As.
            If DalteTia.MessageShow.ShowMsg("确定要保存表单吗?", DalteTia.MessageShow.MsgStyle.OKCancel) = MsgBoxResult.Cancel Then
                m_sLastError = New DalteTia.LogModule.YWMessage
                Return False
            End If

            ' As with OpenFile, 1 means success and any other return is reported as the error
            ' code.
            Dim iRet As Integer = m_pCellOperation.MyCell.SaveFile(strFilePath, 0)
            If (iRet <> 1) Then
                Me.m_sLastError.Type = DalteTia.LogModule.消息类型.提示错误
                Me.m_sLastError.Message = "保存表单文件失败!"
                Me.m_sLastError.DetailMsg = String.Format("错误代码:{0}", iRet)

                Return False
            End If

            Return True
        Catch ex As Exception
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.严重错误
            Me.m_sLastError.Message = "保存表单文件出现异常!"
            Me.m_sLastError.DetailMsg = ex

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Forwards straight to the embedded form's operation and always reports success, so
    ''' m_sLastError is not touched.
    ''' </summary>
    Private Function PageSet() As Boolean
        m_frmCellIn.CellOperation.FilePrintPageSet()
        Return True
    End Function

    Private Function PrintPreview() As Boolean
        m_frmCellIn.CellOperation.FilePrintPreview()
        Return True
    End Function

    Private Function DeleteCell() As Boolean
        Try
            Dim strFilePath As String = Me.GetSelNodeFileName()
            If String.IsNullOrEmpty(strFilePath) Then
                Return False
            End If

            If DalteTia.MessageShow.ShowMsg("确定要删除表单文件吗?", DalteTia.MessageShow.MsgStyle.OKCancel) = MsgBoxResult.Cancel Then
                m_sLastError = New DalteTia.LogModule.YWMessage
                Return False
            End If

            ' The loaded file is closed before deletion, so the control no longer shows a file
            ' that is about to be removed from disk.
            m_pCellOperation.MyCell.closefile()
            If Not DalteTia.FileLib.DeleteFile(strFilePath) Then
                Me.m_sLastError.Type = DalteTia.LogModule.消息类型.提示错误
                Me.m_sLastError.Message = "删除表单文件失败!"
                Me.m_sLastError.DetailMsg = String.Format("删除失败原因[{0}],表单文件地址为[{1}].", DalteTia.FileLib.LastError, strFilePath)

                Return False
            End If

            ' The selected node is fetched again after the file is gone and then removed, so the
            ' tree matches the disk.
            Dim trnDelete As TreeNode = Me.GetSelNode()
            If Not trnDelete Is Nothing Then
                Me.tvFile.Nodes.Remove(trnDelete)
            End If

            Return True
        Catch ex As Exception
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.严重错误
            Me.m_sLastError.Message = "删除表单文件出现异常!"
            Me.m_sLastError.DetailMsg = ex

            Return False
        End Try
    End Function

    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click
        If Not Me.SaveCell(False) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        Else
            DalteTia.MessageShow.ShowMsg("保存表单成功!", DalteTia.MessageShow.MsgStyle.Information)
        End If
    End Sub

    Private Sub tsbSaveAs_Click(sender As Object, e As EventArgs) Handles tsbSaveAs.Click
        If Not Me.SaveCell(True) Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        Else
            DalteTia.MessageShow.ShowMsg("另存表单成功!", DalteTia.MessageShow.MsgStyle.Information)
        End If
    End Sub

    Private Sub tsbPageSet_Click(sender As Object, e As EventArgs) Handles tsbPageSet.Click
        If Not Me.PageSet() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub

    Private Sub tsbPrintPreview_Click(sender As Object, e As EventArgs) Handles tsbPrintPreview.Click
        If Not Me.PrintPreview() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub

    Private Sub tsbDelete_Click(sender As Object, e As EventArgs) Handles tsbDelete.Click
        If Not Me.DeleteCell() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub

    Private Sub tvFile_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvFile.AfterSelect
        ' Only user-driven selections open a file; selections made in code report another action
        ' and do not call OpenCell.
        If e.Action = TreeViewAction.ByKeyboard OrElse e.Action = TreeViewAction.ByMouse Then
            If Not Me.OpenCell() Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
        End If
    End Sub
End Class
