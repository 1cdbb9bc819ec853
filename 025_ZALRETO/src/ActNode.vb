' Implements a label that serves as one draggable node of a chain drawn on an ActPanel. Each node
' links to at most one successor through NextActNode. The mouse handlers check the parent panel's
' CurActOperation. In SelectNode mode a click selects the node and a drag moves it. In JoinNode
' mode a drag draws a temporary line, and releasing the button links this node to the node under
' the pointer. Double-clicking a selected node sends its ActNodeInfo to NodeDBClickFun, which
' returns the new info and caption.
Imports DalteTia

<Serializable()> _
Partial Public Class ActNode
    Inherits Label

    ''' <summary>
    ''' 节点数据库操作，操作后返回按照规定排列的数组。返回数组长度大于等于2。第一个为节点信息，第二个为标识，第3-N个保留
    ''' </summary>
    Public Delegate Function NodeDBClick(ByRef objActNodeInfo As Object) As Object()
    ''' <summary>
    ''' ActPanel copies its own callback here when it creates the node; while this is Nothing, a
    ''' double-click does nothing.
    ''' </summary>
    Public NodeDBClickFun As NodeDBClick = Nothing
    ''' <summary>
    ''' The Selected setter switches BackColor between these two colors, and m_clrBgColor matches
    ''' the constructor's DarkGray, so deselecting restores the starting look.
    ''' </summary>
    Private m_clrSelColor As Color = Color.Yellow
    Private m_clrBgColor As Color = Color.DarkGray
    Private m_pNextActNode As ActNode
    Private m_bSelected As Boolean = False
    Private m_bLineSelected As Boolean = False
    Private m_objActNode As Object
    Private m_iMDPointX As Integer
    Private m_iMDPointY As Integer
    ''' <summary>
    ''' These are the ends of the temporary join line, in panel coordinates; each JoinNode mouse
    ''' move erases the old segment and redraws it up to m_pEndPoint.
    ''' </summary>
    Private m_pBeginPoint As Point
    Private m_pEndPoint As Point
    Public Sub New()
        Me.BackColor = Color.DarkGray
        Me.Size = New Size(66, 36)
        Me.TextAlign = ContentAlignment.MiddleCenter
        AddHandler Me.MouseDown, AddressOf ActNode_MouseDown
    End Sub

    ''' <summary>
    ''' The division gives a Double that is rounded back to Integer; a default 66x36 node at (10,20)
    ''' has its center at (43,38). ActPanel uses these centers as link start points and for
    ''' hit-testing links.
    ''' </summary>
    Public ReadOnly Property CenterX() As Integer
        Get
            Return Me.Location.X + Me.Size.Width / 2
        End Get
    End Property

    Public ReadOnly Property CenterY() As Integer
        Get
            Return Me.Location.Y + Me.Size.Height / 2
        End Get
    End Property

    Public Property NextActNode() As ActNode
        Get
            Return m_pNextActNode
        End Get
        Set(ByVal value As ActNode)
            m_pNextActNode = value
        End Set
    End Property

    Public Property ActNodeInfo() As Object
        Get
            Return m_objActNode
        End Get
        Set(ByVal value As Object)
            m_objActNode = value
        End Set
    End Property

    Public Property Selected() As Boolean
        Get
            Return m_bSelected
        End Get
        Set(ByVal value As Boolean)
            m_bSelected = value
            If Me.m_bSelected Then
                Me.BackColor = Me.m_clrSelColor
            Else
                Me.BackColor = Me.m_clrBgColor
            End If
        End Set
    End Property

    Public Property LineSelected() As Boolean
        Get
            Return m_bLineSelected
        End Get
        Set(ByVal value As Boolean)
            m_bLineSelected = value
        End Set
    End Property

    ''' <summary>
    ''' Parent is converted implicitly to ActPanel, and every control on it is treated as an
    ''' ActNode, so the node must sit directly on an ActPanel.
    ''' </summary>
    Private ReadOnly Property ParentPanel() As ActPanel
        Get
            Return Me.Parent
        End Get
    End Property

    Private Function IsPointInRectangle(ByVal p As Point, ByVal r As Rectangle) As Boolean
        Return r.Contains(p.X, p.Y)
    End Function

    ''' <summary>
    ''' The point is in panel coordinates. The method returns the first control in Controls order
    ''' whose bounds contain it, which may be the node itself, or Nothing over empty space.
    ''' </summary>
    Private Function GetActNodeByPoint(ByVal p As Point) As ActNode
        Dim pNode As ActNode
        For Each pNode In ParentPanel.Controls
            If IsPointInRectangle(p, New Rectangle(pNode.Location.X, pNode.Location.Y, pNode.Width, pNode.Height)) Then
                Return pNode
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' When no node links to pActNode, the loop ends and the function returns the Boolean default,
    ''' False.
    ''' </summary>
    Private Function IsActNodeHasParent(ByVal pActNode As ActNode) As Boolean
        Dim pNode As ActNode
        For Each pNode In ParentPanel.Controls
            If pNode.NextActNode IsNot Nothing AndAlso pNode.NextActNode Is pActNode Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Follows NextActNode from pStart for at most Controls.Count + 1 steps, so the walk ends even
    ''' if the links form a loop. Linking Me to itself is refused here because the walk from Me
    ''' finds Me at once.
    ''' </summary>
    Private Function IsActNodeInChain(ByVal pStart As ActNode, ByVal pActNode As ActNode) As Boolean
        Dim pNode As ActNode = pStart
        Dim i As Integer
        For i = 0 To ParentPanel.Controls.Count
            If pNode Is Nothing Then
                Return False
            End If
            If pNode Is pActNode Then
                Return True
            End If
            pNode = pNode.NextActNode
        Next
        Return False
    End Function

    Private Function IsActNodeHasChild(ByVal pActNode As ActNode) As Boolean
        If pActNode.NextActNode Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub ActNode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        If ParentPanel.CurActOperation = ActPanel.ActOperation.SelectNode Then
            Dim pNode As ActNode
            For Each pNode In ParentPanel.Controls
                pNode.Selected = pNode Is Me
            Next
        End If
    End Sub

    Private Sub ActNode_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        If Me.m_bSelected Then
            If Not NodeDBClickFun Is Nothing Then
                Dim strRetText As String
                ' The second array element must not be Nothing, because ToString is called on it;
                ' an empty caption keeps the current text.
                Dim arObj As Object() = NodeDBClickFun(m_objActNode)
                m_objActNode = arObj(0)
                strRetText = arObj(1).ToString
                If strRetText <> String.Empty Then
                    Me.Text = strRetText
                End If
            End If
        End If
    End Sub

    Private Sub ActNode_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If
        Select Case ParentPanel.CurActOperation
            Case ActPanel.ActOperation.SelectNode
                Dim pPoint As Point
                ' This keeps the grab offset under the cursor. At X 100, pressed 20 pixels in,
                ' with the pointer now 30 pixels in, the node moves to X 110. Moves that would put
                ' X or Y at zero or below are ignored.
                pPoint.X = Me.Location.X + e.X - m_iMDPointX
                pPoint.Y = Me.Location.Y + e.Y - m_iMDPointY
                If pPoint.X > 0 AndAlso pPoint.Y > 0 Then
                    Me.Location = pPoint
                    Me.Parent.Invalidate()
                End If
            Case ActPanel.ActOperation.JoinNode
                Dim pGraphics As Graphics = ParentPanel.CreateGraphics
                ' The old segment is overdrawn in the control color before the new one is drawn.
                ' e.X and e.Y are offset by Location because they are relative to the node, while
                ' the line is drawn on the panel.
                pGraphics.DrawLine(SystemPens.Control, m_pBeginPoint, m_pEndPoint)
                m_pEndPoint.X = e.X + Me.Location.X
                m_pEndPoint.Y = e.Y + Me.Location.Y
                pGraphics.DrawLine(SystemPens.Highlight, m_pBeginPoint, m_pEndPoint)
                pGraphics.Dispose()
        End Select
    End Sub

    Private Sub ActNode_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If ParentPanel.CurActOperation = ActPanel.ActOperation.JoinNode Then
            Dim pPoint As Point = New Point(Me.Location.X + e.X, Me.Location.Y + e.Y)
            Dim pActNode As ActNode
            pActNode = GetActNodeByPoint(pPoint)
            If pActNode IsNot Nothing Then
                ' A link is made only if the target has no predecessor, this node has no
                ' successor, and the target's chain does not lead back to this node. This keeps
                ' the links as loop-free chains.
                If IsActNodeHasParent(pActNode) Then
                    MessageShow.ShowMsg(String.Format("节点[{0}]已经包含了一个前驱!", pActNode.Text), MessageShow.MsgStyle.ERROR)
                Else
                    If IsActNodeHasChild(Me) Then
                        MessageShow.ShowMsg(String.Format("节点[{0}]已经包含了一个后继!", Me.Text), MessageShow.MsgStyle.ERROR)
                    ElseIf Not IsActNodeInChain(pActNode, Me) Then
                        Me.NextActNode = pActNode
                    End If

                End If
            End If
        End If
        ' Runs in every mode; it removes the temporary line and lets ActPanel_Paint redraw the
        ' current links.
        ParentPanel.Refresh()
    End Sub

End Class
