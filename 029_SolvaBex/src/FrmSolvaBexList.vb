' Lists the .cll files found under a directory in a checkable tree, shows the selected one in an
' embedded SolvaBexInner panel, and prints one or many of them. Beloaded must run first: it builds
' the tree, creates the inner form, takes its CellOperation and loads the first child of the root.
' Loading and printing all go through that shared m_pCellOperation. Failing methods return False
' and leave details in m_sLastError, which the event handlers display. PrintAll reloads each
' chosen node through LoadCell and prints every sheet of it.
Imports UICommon.CtrlFun

Public Class FrmSolvaBexList
    Inherits ZALRETO.FCBaseForm
    ''' <summary>
    ''' Failure details filled in before a load or print method returns False, so the handlers can
    ''' show them.
    ''' </summary>
    Protected m_sLastError As DalteTia.LogModule.YWMessage
    Protected m_strCellDir As String
    ''' <summary>
    ''' Handed to CellOperation.CellParamValue before each file is opened.
    ''' </summary>
    Protected m_objParamValues() As Object
    Protected m_frmCellInner As SolvaBexInner
    ''' <summary>
    ''' Nothing until Beloaded assigns the inner form's CellOperation, so every load and print path
    ''' depends on Beloaded having run.
    ''' </summary>
    Protected m_pCellOperation As Global.SolvaBex.CellOperation
    ''' <summary>
    ''' Title captured in Beloaded; LoadCell rebuilds the caption from it, so it never accumulates
    ''' node names.
    ''' </summary>
    Protected m_strFormTitle As String

#Region "属性"
    Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    Public Property CellDir() As String
        Get
            Return m_strCellDir
        End Get
        Set(ByVal value As String)
            m_strCellDir = value
        End Set
    End Property
    ''' <summary>
    ''' 调用参数数组
    ''' </summary>
    Public Property ParamValues() As Object()
        Get
            Return m_objParamValues
        End Get
        Set(ByVal value() As Object)
            m_objParamValues = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' With no directory set the tree is left as it is and True is still returned, so Beloaded
    ''' decides emptiness from the node count.
    ''' </summary>
    Protected Overridable Function LoadCellTree() As Boolean
        If Not String.IsNullOrEmpty(m_strCellDir) Then
            With tvList
                .CheckBoxes = True
                .FilePath = m_strCellDir
                .FilterExtend = ".cll"
                .InitialFileList()
                .ExpandAll()
            End With
        End If
        Return True
    End Function
    ''' <summary>
    ''' Expects the node's Tag to be an Object array whose element at index 1 is the file path;
    ''' LoadCell only calls this for leaf nodes.
    ''' </summary>
    Protected Overridable Function GetCellFileName(ByVal pNode As TreeNode) As String
        Dim aryTag As Object() = pNode.Tag
        Return aryTag(1)
    End Function
    ''' <summary>
    ''' Open comes before filling the sheets; if either step fails, CellOperation's error is copied
    ''' into m_sLastError.
    ''' </summary>
    Protected Overridable Function LoadCell(ByVal strFileName As String) As Boolean

        If Not m_pCellOperation.FileOpen(strFileName) Then
            m_sLastError = m_pCellOperation.LastError1
            Return False
        End If

        If Not m_pCellOperation.FillAllSheetData Then
            m_sLastError = m_pCellOperation.LastError1
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Prints only the currently active sheet with no print dialog.
    ''' </summary>
    Protected Overridable Function DoPrintCur() As Boolean
        m_pCellOperation.FilePrintPageWithoutAsk()
        Return True
    End Function


    ''' <summary>
    ''' Closes whatever file is open before checking the node, so choosing a folder node leaves the
    ''' panel empty. A leaf named "A" under the title "Forms" gives the caption "Forms[A]".
    ''' </summary>
    Protected Function LoadCell() As Boolean
        Dim pNode As TreeNode = tvList.SelectedNode
        If pNode Is Nothing Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.信息
            m_sLastError.Message = "没有选择树节点!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        m_pCellOperation.FileClose()
        If Not tvList.IsLeafNode(pNode) Then
            Me.Text = m_strFormTitle
            Return True
        End If

        Me.Text = String.Format("{1}[{0}]", pNode.Text, m_strFormTitle)
        Dim strFileName As String = GetCellFileName(pNode)
        With m_pCellOperation
            ' Parameters must be in place before the file is opened and filled.
            .CellParamValue = m_objParamValues
        End With

        If Not LoadCell(strFileName) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Checks every leaf, so PrintAll works on the whole tree; it still asks for confirmation when
    ''' more than one form is checked.
    ''' </summary>
    Public Function PrintAllWithoutPreview() As Boolean
        tvList.SelectAllLeaf()
        Return PrintAll()
    End Function
    Public Overridable Function Beloaded() As Boolean

        Try

            SetFormZoom(Me, 窗体缩放.全屏)
            m_strFormTitle = Me.Text
            If Not LoadCellTree() Then
                Return False
            End If
            ' A root node with no children counts as empty, because forms are taken from the
            ' root's children.
            If tvList.Nodes.Count = 0 OrElse tvList.Nodes(0).Nodes.Count = 0 Then
                m_sLastError.Type = DalteTia.LogModule.消息类型.提示
                m_sLastError.Message = "表单树为空!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
            ' The inner form is created only after the tree passes the check above.
            m_frmCellInner = New SolvaBexInner
            m_pCellOperation = m_frmCellInner.CellOperation
            m_pCellOperation.IsAskSave = False
            AddFormToPanel(m_frmCellInner, pnlCell)
            If tvList.Nodes(0).Nodes.Count > 0 Then
                ' Setting SelectedNode in code raises AfterSelect with a non-user action, which
                ' the handler ignores, so the first form is loaded explicitly here.
                tvList.SelectedNode = tvList.Nodes(0).Nodes(0)
                If Not LoadCell() Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            m_sLastError.Type = DalteTia.LogModule.消息类型.错误
            m_sLastError.Message = "加载窗体出现异常!"
            m_sLastError.DetailMsg = ex
            Return False
        End Try
    End Function


    Private Function PrintCur() As Boolean

        Dim pNode As TreeNode = tvList.SelectedNode
        If pNode Is Nothing Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.信息
            m_sLastError.Message = "没有选择任何表单!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End If

        Return DoPrintCur()
    End Function
    ''' <summary>
    ''' 获取选择的表单树节点
    ''' </summary>
    Private Function GetSelectedCells() As ArrayList
        ' Checked nodes win over the highlighted node. With no checked node, the highlighted one
        ' is used. With neither, Nothing is returned.
        Dim pReturnList As New ArrayList
        Dim aryChecked As ArrayList = tvList.CheckNodes
        If aryChecked Is Nothing OrElse aryChecked.Count = 0 Then
            '没有选择,校验选择的节点
            Dim pNode As TreeNode = tvList.SelectedNode
            If pNode Is Nothing Then
                m_sLastError.Type = DalteTia.LogModule.消息类型.信息
                m_sLastError.Message = "没有选择任何表单!"
                m_sLastError.DetailMsg = m_sLastError.Message
                pReturnList = Nothing
            Else
                pReturnList.Add(pNode)
            End If

        Else
            pReturnList.AddRange(aryChecked)
        End If
        Return pReturnList

    End Function

    Private Function PrintAll() As Boolean

        Dim aryNodes As ArrayList = GetSelectedCells()
        If aryNodes Is Nothing Then
            Return False
        End If
        Dim i As Integer
        Dim intCount As Integer = aryNodes.Count
        ' With three checked forms, the prompt lists all three names and printing goes ahead only
        ' on Yes.
        If intCount > 1 Then
            Dim strMsg As String = String.Format("您选择了[{0}]个表单:", intCount) & vbCrLf & vbCrLf
            For Each pItem As TreeNode In aryNodes
                strMsg &= String.Format("   {0}", pItem.Text) & vbCrLf
            Next
            strMsg &= vbCrLf & "是否全部打印?"
            If DalteTia.MessageShow.ShowMsg(strMsg, DalteTia.MessageShow.MsgStyle.QuestionYesNo) = MsgBoxResult.No Then
                m_sLastError = Nothing
                Return False
            End If
        End If
        ' The node whose form is loaded now; it is printed without loading it again.
        Dim pCurNode As TreeNode = tvList.SelectedNode
        '遍历树节点
        Dim intTotalSheets As Integer = -1
        For Each pItem As TreeNode In aryNodes
            '加载表单

            If pItem Is pCurNode Then
            Else
                tvList.SelectedNode = pItem
                ' A failed load stops the batch, and forms printed before it stay printed.
                If Not LoadCell() Then
                    Return False
                End If
                pCurNode = pItem
            End If

            '逐页打印
            intTotalSheets = m_pCellOperation.MyCell.GetTotalSheets
            ' DoPrintCur prints only the active sheet, so each sheet is activated by going to A1
            ' on it first. A form with 3 sheets goes through indexes 0, 1 and 2.
            For i = 0 To intTotalSheets - 1
                m_pCellOperation.MyCell.GoTo("A1", i)
                DoPrintCur()
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only keyboard or mouse selection loads a form, so selections made in code by Beloaded and
    ''' PrintAll do not load twice.
    ''' </summary>
    Private Sub tvList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvList.AfterSelect
        If e.Action = TreeViewAction.ByKeyboard OrElse _
           e.Action = TreeViewAction.ByMouse Then
            If Not LoadCell() Then
                DalteTia.MessageShow.ShowMsg(m_sLastError)
            End If
        End If
    End Sub

    Private Sub llblSelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llblSelAll.Click
        tvList.SelectAllLeaf()
    End Sub

    Private Sub llblUnSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llblUnSel.Click
        tvList.UnSelectAllLeaf()
    End Sub

    Private Sub btnPrintCur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintCur.Click
        ' The wait cursor is reset after the message box, so it covers the whole print.
        Cursor.Current = Cursors.WaitCursor
        If Not PrintCur() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnPrintAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintAll.Click
        Cursor.Current = Cursors.WaitCursor
        If Not PrintAll() Then
            DalteTia.MessageShow.ShowMsg(m_sLastError)
        Else
            DalteTia.MessageShow.ShowMsg("打印完成!", DalteTia.MessageShow.MsgStyle.Information)
        End If
        Cursor.Current = Cursors.Default
    End Sub
End Class
