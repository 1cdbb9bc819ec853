' Members the classes of this part call and the first commit does not hold (handlers, set-up routines, enums).

Partial Class ActNode
    ''' <summary>
    ''' Records the grab offset for a move and the start of the join line, both read by MouseMove.
    ''' </summary>
    Private Sub ActNode_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        m_iMDPointX = e.X
        m_iMDPointY = e.Y
        m_pBeginPoint = New Point(CenterX, CenterY)
        m_pEndPoint = m_pBeginPoint
    End Sub
End Class

Partial Class CalendarControl
    ''' <summary>
    ''' Lays out header, week line, day grid (six rows of iPad) and legend, and shows the current month.
    ''' </summary>
    Private Sub iniRecs()
        HeaderRec = New Rectangle(0, 0, Me.Width, 36)
        WeekRec = New Rectangle(1, 38, iPad * 7, 16)
        DayRec = New Rectangle(1, 56, iPad * 7, iPad * 6)
        LegendRec = New Rectangle(1, Me.Height - 28, iPad * 2 + 2, 23)
        m_currentDate = Date.Today
        m_selectedDate = Date.Today
        LblToday.Text = m_currentDate.ToString("yyyy-MM-dd")
        SetToday()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' OnDoubleClick hit-tests the point saved here.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_mouseLocation = e.Location
        MyBase.OnMouseDown(e)
    End Sub
End Class

Partial Class CtrlNavigation
    Protected Sub FCCellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.AllowDrag AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            ' A drag begins once the pointer leaves this box (FCCellMouseMove).
            Dim dragSize As Size = SystemInformation.DragSize
            Me.m_pDragBoxFromMouseDown = New Rectangle(New Point(e.X - dragSize.Width \ 2, e.Y - dragSize.Height \ 2), dragSize)
        End If
        RaiseEvent CellMouseDown(sender, Me, e)
    End Sub
End Class

Partial Class CtrlNavigationV
    Protected Sub FCCellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_bAllowDrag AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            Dim dragSize As Size = SystemInformation.DragSize
            m_pDragBoxFromMouseDown = New Rectangle(New Point(e.X - dragSize.Width \ 2, e.Y - dragSize.Height \ 2), dragSize)
        End If
        RaiseEvent CellMouseDown(sender, Me, e)
    End Sub
End Class

Partial Class Frm批替代值dgv
    ''' <summary>Values of ReplaceType: 1 all rows, 2 the selected rows.</summary>
    Public Enum eReplaceType
        AllRows = 1
        SelectedRows = 2
    End Enum
End Class
