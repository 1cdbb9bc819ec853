''' <summary>
''' Searches the tree view held in SearchCtl for the next node whose text contains the typed value,
''' then selects and highlights each match in turn. The button handler checks the input and passes
''' the control to SearchTV only when it is a TreeView. SearchTV keeps the last match and a restart
''' flag in fields, so each click continues from the previous hit and, after the end message, starts
''' over from the first root node. GetNexNode supplies the depth-first, pre-order walk and expands
''' nodes that have children as it enters them.
''' </summary>
Public Class FrmTV查询定位
    Inherits FCBaseForm

#Region "成员变量"
    ''' <summary>
    ''' The control to search; it must be set through SearchCtl before searching, otherwise clicks
    ''' do nothing.
    ''' </summary>
    Private m_ctl As Control
#End Region

#Region "属性"
    Public Property SearchCtl() As Control
        Get
            Return m_ctl
        End Get
        Set(ByVal Value As Control)
            m_ctl = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Last matched node; its highlight is removed before each search and applied again afterward.
    ''' </summary>
    Private m_pCurNode As TreeNode
    ''' <summary>
    ''' Set when a walk runs past the last node, so that the next click begins at tv.Nodes(0).
    ''' </summary>
    Private m_bRestart As Boolean
    Private Sub SearchTV(ByRef tv As TreeView, ByVal strVal As String)
        If tv.Nodes Is Nothing OrElse tv.Nodes.Count = 0 Then
            Return
        End If
        Try
            ' Kept between clicks, so each search resumes after the previous match until the end
            ' of the tree is reached. The start node is tested only when starting at the first root node.
            Dim bTestStart As Boolean = False
            If m_bRestart Then
                ZALRETOCommon.SetUnSelectedColor(m_pCurNode)
                m_pCurNode = tv.Nodes(0)
                bTestStart = True
                m_bRestart = False
            ElseIf m_pCurNode Is Nothing Then
                If tv.SelectedNode Is Nothing Then
                    m_pCurNode = tv.Nodes(0)
                    bTestStart = True
                Else
                    m_pCurNode = tv.SelectedNode
                End If
            End If
            ZALRETOCommon.SetUnSelectedColor(m_pCurNode)
            Dim pNode As TreeNode = m_pCurNode
            ' Unless bTestStart is set, the first step moves off the start node, so a selected
            ' node or the previous match is not matched again.
            While True
                If bTestStart Then
                    bTestStart = False
                Else
                    pNode = Me.GetNexNode(pNode, True)
                End If
                If pNode Is Nothing Then
                    m_bRestart = True
                    Call DalteTia.MessageShow.ShowMsg("查找完毕!", DalteTia.MessageShow.MsgStyle.OK)
                    Exit While
                End If
                Dim str As String = pNode.Text
                If DalteTia.clsString.IsStrContains(str, strVal) = True Then
                    tv.SelectedNode = pNode
                    Me.m_pCurNode = pNode
                    Exit While
                End If
            End While
            ZALRETOCommon.SetSelectedColor(m_pCurNode)
        Catch ex As Exception
            DalteTia.MessageShow.ShowMsg(ex.Message, DalteTia.MessageShow.MsgStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' 其我的意思是先找他的子结点，然后是他的兄弟结点，最后再回到兄弟结点
    ''' </summary>
    Public Function GetNexNode(ByVal pNode As TreeNode, ByVal bFindNode As Boolean) As TreeNode
        If pNode Is Nothing Then
            Return Nothing
        End If
        Dim pTmpNode As TreeNode
        ' When bFindNode is False, pTmpNode stays Nothing by VB default, so an already visited
        ' parent's children are skipped.
        If bFindNode Then
            pTmpNode = pNode.FirstNode()
        End If
        If pTmpNode Is Nothing = False Then
            If pTmpNode.FirstNode() Is Nothing = False Then
                ' Expanding makes the child nodes visible as the walk reaches them.
                pTmpNode.Expand()
            End If
            Return pTmpNode
        Else
            pTmpNode = pNode.NextNode()
            If pTmpNode Is Nothing Then
                Dim pTmpParNode As TreeNode = pNode.Parent
                If pTmpParNode Is Nothing Then
                    Return Nothing
                Else
                    Return GetNexNode(pTmpParNode, False)
                End If
            Else
                If pTmpNode.FirstNode() Is Nothing = False Then
                    pTmpNode.Expand()
                End If
                Return pTmpNode
            End If
        End If
    End Function
    Private Sub btn查询_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn查询.Click
        Cursor.Current = Cursors.WaitCursor

        Dim strVal As String = Me.txtValue.Text
        ' Empty input is rejected before any search state changes.
        If strVal = String.Empty Then
            Call DalteTia.MessageShow.ShowMsg("查询值为空!", DalteTia.MessageShow.MsgStyle.Exclamation)
        Else
            If TypeOf m_ctl Is TreeView Then
                Me.SearchTV(m_ctl, strVal)
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

End Class
