' Lets the user pick a new parent for the node selected in the tree given through TreeDocument,
' then moves that node there. On load, guard checks reject a missing or empty tree, no selection,
' or a selected sole root. CreateTree then fills tvMove with a pruned copy of that tree. Confirm
' or a left double-click runs MoveNode, which maps the tvMove choice back to the document tree and
' moves the node there.
Imports DalteTia
Imports DalteTia.MessageShow

Public Class Frm移动节点

    ''' <summary>
    ''' Holds the real tree. tvMove only holds clones, so every move must be applied to this tree.
    ''' </summary>
    Private m_tvDoc As FCTreeView

    Public Property TreeDocument() As FCTreeView
        Get
            Return Me.m_tvDoc
        End Get
        Set(ByVal Value As FCTreeView)
            Me.m_tvDoc = Value
        End Set
    End Property

    Private Sub CreateTree()
        Try
            Dim tnTar As Windows.Forms.TreeNode
            Dim tnT As Windows.Forms.TreeNode
            Dim tnTarget As Windows.Forms.TreeNode

            ' 隐藏更新
            tvMove.BeginUpdate()

            tvMove.ImageList = m_tvDoc.ImageList
            ' 复制树
            Dim tn As Windows.Forms.TreeNode
            For Each tn In Me.m_tvDoc.Nodes
                ' Cloning copies each top-level node with its subtree, so pruning tvMove leaves
                ' the document tree untouched.
                tnT = tn.Clone
                tvMove.Nodes.Add(tnT)
            Next

            ' 选择节点
            tnTarget = tvMove.FindNodeAtAnotherTree(Me.m_tvDoc.SelectedNode, tvMove.Nodes)

            ' 删除树中不移动的节点
            If Not tnTarget Is Nothing Then
                ' Dropping the moving node's clone, with its subtree, keeps it and its descendants
                ' out of the destination choices.
                tnTarget.Remove()
            End If

            ' The leaves are listed once, then any leaf whose Tag's first element is not "0" is
            ' removed. A parent left bare by this is not checked again.
            Dim tnList As ArrayList = tvMove.GetAllLeafNode
            For Each tnTar In tnList
                If tnTar.Tag(0) <> "0" Then
                    tnTar.Remove()
                End If
            Next

            ' 展开树的所有节点
            tvMove.ExpandAll()
            ' 选择节点
            tvMove.SelectedNode = tvMove.Nodes(0)

            '恢复目录树视图
            tvMove.EndUpdate()
        Catch exp As Exception
            MessageShow.ShowMsg("加载目录出错. ", MsgStyle.Information)
            OutputLog(exp, Nothing)
            Me.Close()
        End Try
    End Sub

    Private Sub MoveNode()
        Dim tnTarNode As Windows.Forms.TreeNode
        Try
            ' 如果没有节点被选中, 当然不能移动
            If tvMove.SelectedNode Is Nothing Then
                MessageShow.ShowMsg("请选择需要移动到的目录. ", MsgStyle.Critical)
                Return
            End If

            ' 目标父节点
            tnTarNode = tvMove.FindNodeAtAnotherTree(tvMove.SelectedNode, m_tvDoc.Nodes)

            If tnTarNode Is Nothing Then
                MessageShow.ShowMsg("定位目标节点出错. ", MsgStyle.Information)
                Me.Close()
                Me.Dispose()
                Return
            End If

            ' 检查目标节点下是否有同名的子节点
            If Not tvMove.CheckSameName(Me.m_tvDoc.SelectedNode, tnTarNode.Nodes) Is Nothing Then
                MessageShow.ShowMsg("目标节点下有跟移动节点同名的子节点, 无法进行移动操作. ", MsgStyle.Critical)
                Return
            End If

            ' 移动节点到目标节点中
            With Me.m_tvDoc
                ' Both arguments are document-tree nodes, so the move changes m_tvDoc even though
                ' it is called through tvMove.
                Me.tvMove.MoveTo(.SelectedNode, tnTarNode)
            End With

            ' 关闭窗口
            Me.Close()
            Me.Dispose()
            Return
        Catch exp As Exception
            MessageShow.ShowMsg("移动节点出错. ", MsgStyle.Information)
            OutputLog(exp, Nothing)
        End Try
    End Sub

    Private Sub Frm移动节点_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '树中无节点
        If m_tvDoc Is Nothing OrElse m_tvDoc.Nodes.Count = 0 Then
            MessageShow.ShowMsg("无法对没有内容的树进行移动节点操作. ", MsgStyle.Critical)
            Me.Close()
            Return
        End If

        '没有指定需要移动的节点
        If m_tvDoc.SelectedNode Is Nothing Then
            MessageShow.ShowMsg("请先选择需要移动的叶结点. ", MsgStyle.Critical)
            Me.Close()
            Return
        End If

        Dim intFlag As Integer


        ' With one root that is selected, intFlag becomes 1. Two roots, or a selected child, leave
        ' it at 0.
        If (m_tvDoc.SelectedNode Is m_tvDoc.Nodes(0)) AndAlso (m_tvDoc.Nodes.Count = 1) Then
            intFlag = 1
        Else
            intFlag = 0
        End If

        '只有一个根节点
        If intFlag <> 0 Then
            MessageShow.ShowMsg("无法对树的唯一一个根节点进行移动节点操作. ", MsgStyle.Critical)
            Me.Close()
            Return
        End If

        CreateTree()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirm.Click
        MoveNode()
    End Sub

    Private Sub tvMove_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvMove.NodeMouseDoubleClick
        If (e.Button = Windows.Forms.MouseButtons.Left) Then
            MoveNode()
        End If
    End Sub


End Class
