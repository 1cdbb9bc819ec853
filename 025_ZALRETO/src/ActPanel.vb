''' <summary>
''' Hosts ActNode controls as an editable chain diagram whose behavior depends on CurActOperation. A
''' mouse-down records the point that the following Click uses. In AddNode mode that click places a
''' new numbered node there; in SelectNode mode it selects the link nearest the point. Paint draws a
''' green arrow from each node's center to the border of its NextActNode, using GetEndPoint, and
''' marks the ends of the selected link with red circles. GetStartAct returns the first node that no
''' other node links to.
''' </summary>
Public Class ActPanel
    Inherits Panel

    Enum ActOperation As Integer
        SelectNode
        AddNode
        JoinNode
    End Enum

    ''' <summary>
    ''' New node captions are this prefix followed by m_iNodeCount. The count only increases, so
    ''' captions stay distinct even after nodes are removed.
    ''' </summary>
    Private Const ActName As String = "节点"
    Private m_iActOperation As ActOperation
    ''' <summary>
    ''' This is the last mouse-down position in panel coordinates. ActPanel_MouseDown sets it before
    ''' the Click handler reads it.
    ''' </summary>
    Private m_pMDPoint As New Point
    Private m_iNodeCount As Integer = 0
    Public NodeDBClickFun As ActNode.NodeDBClick = Nothing

    Private m_strLCTFileName As String = Application.StartupPath & "\LCT.tmp"

    Public Property CurActOperation() As ActOperation
        Get
            Return m_iActOperation
        End Get
        Set(ByVal value As ActOperation)
            m_iActOperation = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the point where the segment between the two centers crosses clsEnd's border. The
    ''' slope |dy|/|dx| is compared with height/width: a steeper slope hits the top or bottom edge,
    ''' a flatter one hits a side. Example: the 66x36 end node is at (200,200) with center
    ''' (233,218), and the start center is at (33,18). The slope is 1, which is above 36/66, so the
    ''' line hits the top edge at x = 233 - 36*200/400 = 215, giving (215,200).
    ''' </summary>
    Private Function GetEndPoint(ByVal clsStart As ActNode, ByVal clsEnd As ActNode) As Point
        Dim iYPointX As Double
        Dim pPoint As Point
        Dim x1 As Integer = clsStart.CenterX
        Dim y1 As Integer = clsStart.CenterY
        Dim x2 As Integer = clsEnd.CenterX
        Dim y2 As Integer = clsEnd.CenterY
        If y1 < y2 Then
            If x1 < x2 Then
                ' x1 < x2 here, so the divisor is not zero; the x1 = x2 case is handled
                ' separately.
                If Math.Abs(y1 - y2) / Math.Abs(x1 - x2) > clsStart.Height / clsStart.Width Then
                    iYPointX = clsEnd.Location.X + clsEnd.Width / 2 - (clsEnd.Height * Math.Abs(x1 - x2)) / (2 * Math.Abs(y1 - y2))
                    pPoint = New Point(iYPointX, clsEnd.Location.Y)
                ElseIf Math.Abs(y1 - y2) / Math.Abs(x1 - x2) = clsEnd.Height / clsEnd.Width Then
                    pPoint = New Point(clsEnd.Location.X, clsEnd.Location.Y)
                Else
                    ' For the side case, y is the end center's y moved by width*|dy|/(2|dx|). With
                    ' dx 200 and dy 50, 66*50/400 gives 8.25 above the center.
                    iYPointX = clsEnd.Location.Y + clsEnd.Height / 2 - (clsEnd.Width * Math.Abs(y1 - y2)) / (2 * Math.Abs(x1 - x2))
                    pPoint = New Point(clsEnd.Location.X, iYPointX)
                End If
            ElseIf x1 = x2 Then
                pPoint = New Point(clsEnd.Location.X + clsEnd.Width / 2, clsEnd.Location.Y)
            Else
                If Math.Abs(y1 - y2) / Math.Abs(x1 - x2) > clsStart.Height / clsStart.Width Then
                    iYPointX = clsEnd.Location.X + clsEnd.Width / 2 + (clsEnd.Height * Math.Abs(x1 - x2)) / (2 * Math.Abs(y1 - y2))
                    pPoint = New Point(iYPointX, clsEnd.Location.Y)
                ElseIf Math.Abs(y1 - y2) / Math.Abs(x1 - x2) = clsEnd.Height / clsEnd.Width Then
                    pPoint = New Point(clsEnd.Location.X + clsEnd.Width, clsEnd.Location.Y)
                Else
                    iYPointX = clsEnd.Location.Y + clsEnd.Height / 2 - (clsEnd.Width * Math.Abs(y1 - y2)) / (2 * Math.Abs(x1 - x2))
                    pPoint = New Point(clsEnd.Location.X + clsEnd.Width, iYPointX)
                End If
            End If
        ElseIf y1 > y2 Then
            If x1 < x2 Then
                If Math.Abs(y1 - y2) / Math.Abs(x1 - x2) > clsStart.Height / clsStart.Width Then
                    iYPointX = clsEnd.Location.X + clsEnd.Width / 2 - (clsEnd.Height * Math.Abs(x1 - x2)) / (2 * Math.Abs(y1 - y2))
                    pPoint = New Point(iYPointX, clsEnd.Location.Y + clsEnd.Height)
                ElseIf Math.Abs(y1 - y2) / Math.Abs(x1 - x2) = clsEnd.Height / clsEnd.Width Then
                    pPoint = New Point(clsEnd.Location.X, clsEnd.Location.Y + clsEnd.Height)
                Else
                    iYPointX = clsEnd.Location.Y + clsEnd.Height / 2 + (clsEnd.Width * Math.Abs(y1 - y2)) / (2 * Math.Abs(x1 - x2))
                    pPoint = New Point(clsEnd.Location.X, iYPointX)
                End If
            ElseIf x1 = x2 Then
                pPoint = New Point(clsEnd.Location.X + clsEnd.Width / 2, clsEnd.Location.Y + clsEnd.Height)
            Else
                If Math.Abs(x1 - x2) / Math.Abs(y1 - y2) < clsStart.Width / clsStart.Height Then
                    iYPointX = clsEnd.Location.X + clsEnd.Width / 2 + (clsEnd.Height * Math.Abs(x1 - x2)) / (2 * Math.Abs(y1 - y2))
                    pPoint = New Point(iYPointX, clsEnd.Location.Y + clsEnd.Height)
                ElseIf Math.Abs(y1 - y2) / Math.Abs(x1 - x2) = clsEnd.Height / clsEnd.Width Then
                    pPoint = New Point(clsEnd.Location.X + clsEnd.Width, clsEnd.Location.Y + clsEnd.Height)
                ElseIf Math.Abs(y1 - y2) / Math.Abs(x1 - x2) < clsStart.Height / clsStart.Width Then
                    iYPointX = clsEnd.Location.Y + clsEnd.Height / 2 + (clsEnd.Width * Math.Abs(y1 - y2)) / (2 * Math.Abs(x1 - x2))
                    pPoint = New Point(clsEnd.Location.X + clsEnd.Width, iYPointX)
                End If
            End If
        Else
            ' When the centers share a y value, the arrow meets the middle of the left or right
            ' side. If both centers coincide, no branch assigns pPoint, and (0,0) is returned.
            If x1 < x2 Then
                pPoint = New Point(clsEnd.Location.X, clsEnd.Location.Y + clsEnd.Height / 2)
            ElseIf x1 > x2 Then
                pPoint = New Point(clsEnd.Location.X + clsEnd.Width, clsEnd.Location.Y + clsEnd.Height / 2)
            End If
        End If
        Return pPoint
    End Function

    Private Sub ClearSelectedAct()
        Dim pNode As ActNode
        For Each pNode In Controls
            pNode.Selected = False
        Next
    End Sub

    Private Sub ClearSelectedLine()
        Dim pNode As ActNode
        For Each pNode In Controls
            pNode.LineSelected = False
        Next
    End Sub

    ''' <summary>
    ''' Marks at most one link: the first one, in Controls order, whose line passes within 10 pixels
    ''' of (x,y). ActPanel_Click clears earlier marks before calling this.
    ''' </summary>
    Private Sub SetSelectedLine(ByVal x As Integer, ByVal y As Integer)
        Dim pNextAct As ActNode
        Dim leftSide As Double
        Dim rightSide As Double
        Dim bottomSide As Double
        Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double
        For Each pNextAct In Me.Controls
            If Not pNextAct.NextActNode Is Nothing Then
                x1 = pNextAct.CenterX
                y1 = pNextAct.CenterY
                x2 = pNextAct.NextActNode.CenterX
                y2 = pNextAct.NextActNode.CenterY
                ' Only links for which the click lies strictly between the endpoints on the x axis
                ' or the y axis are tested. This skips links that are far past either end.
                If (x - x1) * (x - x2) < 0 OrElse (y - y1) * (y - y2) < 0 Then
                    leftSide = Math.Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2)
                    rightSide = Math.Sqrt((x - x2) ^ 2 + (y - y2) ^ 2)
                    bottomSide = Math.Sqrt((x1 - x) ^ 2 + (y1 - y) ^ 2)
                    ' This takes the angle at the start point by the law of cosines, and x3 is
                    ' bottomSide times its sine. Example: link (0,0)-(100,0), click (50,5):
                    ' bottomSide is 50.25, the sine is 0.0995, and x3 = 5, under the limit of
                    ' 10.
                    y3 = Math.Sin(Math.Acos((leftSide ^ 2 + bottomSide ^ 2 - rightSide ^ 2) / (2 * leftSide * bottomSide)))
                    x3 = bottomSide * y3
                    If x3 < 10 Then
                        pNextAct.LineSelected = True
                        Exit Sub
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares every node with every other node. Returns Nothing when the panel is empty or when
    ''' every node has a predecessor. With several chains, the first start node in Controls order
    ''' wins.
    ''' </summary>
    Public Function GetStartAct() As ActNode
        Dim blIsStart As Boolean = True
        Dim pStartActNode As ActNode = Nothing
        Dim pActNode As ActNode
        Dim pOther As ActNode
        For Each pActNode In Me.Controls
            For Each pOther In Controls
                If pOther.NextActNode Is pActNode Then
                    blIsStart = False
                    Exit For
                End If
            Next
            If blIsStart Then
                pStartActNode = pActNode
                Exit For
            End If
            ' Reset for the next candidate, because a previous node may have cleared it.
            blIsStart = True
        Next
        Return pStartActNode
    End Function

    ''' <summary>
    ''' Node selection is cleared after every click on the panel, whatever the mode. A click on a
    ''' node reaches ActNode_Click instead of this handler.
    ''' </summary>
    Private Sub ActPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Select Case Me.CurActOperation
            Case ActOperation.AddNode
                Dim pNewNode As New ActNode
                Dim pPoint As New Point
                pPoint = Me.m_pMDPoint
                m_iNodeCount = m_iNodeCount + 1
                With pNewNode
                    .Location = pPoint
                    .Text = String.Format(ActName & "{0}", m_iNodeCount)
                    ' The callback is copied when the node is created, so setting NodeDBClickFun
                    ' later does not affect nodes that already exist.
                    .NodeDBClickFun = Me.NodeDBClickFun
                End With
                Me.Controls.Add(pNewNode)
                ' Repaints so the link set and the selection marks stay in step with the controls.
                Me.Invalidate()
            Case ActOperation.SelectNode
                ClearSelectedLine()
                SetSelectedLine(Me.m_pMDPoint.X, Me.m_pMDPoint.Y)
        End Select
        ClearSelectedAct()
        Me.Invalidate()
    End Sub

    Private Sub ActPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        m_pMDPoint.X = e.X
        m_pMDPoint.Y = e.Y
    End Sub

    Private Sub ActPanel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

    End Sub

    Private Sub ActPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim pChildNode As ActNode = Nothing
        Dim pStartActNode As ActNode = Nothing
        Dim pSelLineStart As ActNode = Nothing
        Dim pEndPoint As Point = New Point
        Dim g As Graphics = e.Graphics
        Dim myPen As Pen = New Pen(Color.Green, 5)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim pControl As Control
        Dim pPlane As Rectangle
        With myPen
            .StartCap = Drawing2D.LineCap.Flat
            .EndCap = Drawing2D.LineCap.ArrowAnchor
        End With
        ' Here, unlike in the other loops, non-ActNode controls are skipped explicitly. Each link
        ' ends on the target's border rather than at its center, so the arrowhead stays visible
        ' outside the label.
        For Each pControl In Me.Controls
            If TypeOf pControl Is ActNode AndAlso CType(pControl, ActNode).NextActNode IsNot Nothing Then
                pStartActNode = pControl
                pChildNode = pStartActNode.NextActNode
                pEndPoint = GetEndPoint(pStartActNode, pChildNode)
                g.DrawLine(myPen, pStartActNode.CenterX, pStartActNode.CenterY, pEndPoint.X, pEndPoint.Y)
                If pStartActNode.LineSelected Then
                    pSelLineStart = pStartActNode
                End If
            End If
        Next
        ' Draws 11x11 circles centered on the target's border point and, by swapping the
        ' arguments, on the source's border point.
        If pSelLineStart IsNot Nothing Then
            myPen.Dispose()
            myPen = New Pen(Color.Red, 3)
            '绘制目标点
            pEndPoint = GetEndPoint(pSelLineStart, pSelLineStart.NextActNode)
            pPlane = New Rectangle(pEndPoint.X - 5, pEndPoint.Y - 5, 11, 11)
            g.DrawEllipse(myPen, pPlane)
            '绘制起点
            pEndPoint = GetEndPoint(pSelLineStart.NextActNode, pSelLineStart)
            pPlane = New Rectangle(pEndPoint.X - 5, pEndPoint.Y - 5, 11, 11)
            g.DrawEllipse(myPen, pPlane)
        End If
        myPen.Dispose()
    End Sub
End Class
