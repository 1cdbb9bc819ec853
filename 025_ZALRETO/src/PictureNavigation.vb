' Holds a row of cell controls on a Panel, shows one page of them at a time, and passes on each
' cell's mouse events with the panel as an extra argument. AddRange works out the margins, the
' number of cells per page and the cell height from the panel's current size, then shows page 1.
' All the Goto functions go through GotoPage, which turns a page number into a 1-based range of
' cells and passes it to ShowCell to rebuild the panel's child controls. Clicks keep track of the
' last clicked cell, so at most one PictureSmallViewer shows the click border, and failed
' navigation returns False with a message in LastError.
Imports UICommon

Public Class PictureNavigation
    Inherits Panel

    '导航器错误信息
    Dim m_strLastError As String
    '单元个数
    Dim m_iCount As Int32
    '每页单元个数
    Dim m_iPerPageCount As Int32 = 5
    '页面数
    Dim m_iPageCount As Int32
    '当前页
    Dim m_iCurPage As Int32 = -1
    '单元间距
    Dim m_iCellSep As Int32 = 5
    '单元与调整区的距离
    Dim m_iCellDis As Int32 = 5
    '两边的间距
    Dim m_iCellSideSep As Int32 = 5
    '单元宽度
    Dim m_iCellWidth As Int32 = 30
    '单元高度
    Dim m_iCellHeight As Int32 = 20
    '单元控件列表
    Dim m_pCells() As Control
    '第一个单元坐标起始横坐标
    Dim m_dblFirstCellX As Double
    '第一个单元控件起始纵坐标
    Dim m_dblFirstCellY As Double
    '最后点击的单元控件
    Dim m_ctlLastClickedCell As Control
    '最后点击的单元控件的原始颜色
    Dim m_clrLastClickColor As Color
    '单击时的填充色
    Dim m_clrClickFillColor As Color = Color.White
    '双击事件
    Public Event CellDoubleClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '单击事件
    Public Event CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标进入单元格事件
    Public Event CellMouseEnter(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标离开单元格事件
    Public Event CellMouseLeave(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标弹起单元格事件
    Public Event CellMouseUp(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    '设置点击式样
    Private Sub SetLabelClickStyle(ByVal ctl As Control)
        ' On the first click there is no earlier cell to reset, so only the new cell is marked.
        If m_ctlLastClickedCell Is Nothing Then
            SetLabClickStyle(ctl)
            Return
        End If

        If m_ctlLastClickedCell Is ctl Then
            '点击同一个不做处理
            Return
        End If
        ' A different cell loses the old border before the new one gets it, which keeps at most
        ' one cell styled.
        If m_ctlLastClickedCell IsNot ctl Then
            SetLastLabStyle()
            SetLabClickStyle(ctl)
        End If
    End Sub

    '设置前一个点击的控件的样式
    Private Sub SetLastLabStyle()
        ' Only PictureSmallViewer cells have a click style, so other control types are left as
        ' they are.
        If TypeOf (m_ctlLastClickedCell) Is PictureSmallViewer Then
            Dim plabel As PictureSmallViewer = CType(m_ctlLastClickedCell, PictureSmallViewer)
            plabel.ResetClickStyle()
        End If
    End Sub

    '设置当前点击的控件的样式
    Private Sub SetLabClickStyle(ByVal ctl As Control)
        If TypeOf (ctl) Is PictureSmallViewer Then
            Dim plabel As PictureSmallViewer = CType(ctl, PictureSmallViewer)
            plabel.SetClickStyle()
        End If
        ' The reference is stored for any control type, so the same-cell check in
        ' SetLabelClickStyle works for every cell.
        m_ctlLastClickedCell = ctl
    End Sub

    '重置点击控件
    Public Sub ResetClickLabel()
        If m_ctlLastClickedCell IsNot Nothing Then
            SetLastLabStyle()
            ' Clearing the reference makes the next click count as a first click.
            m_ctlLastClickedCell = Nothing
        End If
    End Sub

    '触发事件
    Protected Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellDoubleClick(sender, Me, e)
    End Sub

    '触发事件
    Protected Sub FCCellClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The border is updated before subscribers run, so CellClick handlers see the new
        ' selection already applied.
        SetLabelClickStyle(sender)
        RaiseEvent CellClick(sender, Me, e)
    End Sub

    '触发事件
    Protected Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseEnter(sender, Me, e)
    End Sub

    '触发事件
    Protected Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseLeave(sender, Me, e)
    End Sub

    '触发事件
    Protected Sub FCCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent CellMouseUp(sender, Me, e)
    End Sub

    '添加单元
    Public Sub AddRange(ByVal pCells() As Control)
        ' The count is stored before the empty check, so an empty array leaves the earlier cells,
        ' page count and current page in place while m_iCount reads 0.
        m_iCount = pCells.Length
        If m_iCount = 0 Then Return

        m_pCells = pCells
        '计算第一个单元格左上角横坐标、纵坐标

        Dim dblMargin As Double = 0
        Dim dblMarginY As Double = 0

        ' Centres the row. For example, Width 200 with 5 cells of 30 and 4 gaps of 5 gives (200 -
        ' 150 - 20) / 2 = 15 px on each side.
        dblMargin = (Me.Width - m_iPerPageCount * m_iCellWidth - (m_iPerPageCount - 1) * m_iCellSep) / 2
        If dblMargin < 0 Then
            ' When the row does not fit, the per-page count shrinks to the number of cells that
            ' fit between the side gaps. Width 120 gives (120 - 10 + 5) / 35 = 3.28, so 3 cells
            ' starting at x = 5. The reduced count is kept for later calls.
            m_iPerPageCount = Math.Floor((Me.Width - 2 * m_iCellSideSep + m_iCellSep) / (m_iCellWidth + m_iCellSep))
            If m_iPerPageCount < 1 Then m_iPerPageCount = 1
            dblMargin = m_iCellSideSep
        End If

        ' Centres the cells vertically. If the panel is shorter than a cell, the height is cut to
        ' leave m_iCellDis above and below, so Height 16 with CellDis 5 gives cells 6 high at y =
        ' 5.
        dblMarginY = (Me.Height - m_iCellHeight) / 2
        If dblMarginY < 0 Then
            m_iCellHeight = Math.Floor(Me.Height - 2 * m_iCellDis)
            dblMarginY = m_iCellDis
        End If

        ' For example, 12 cells at 5 per page gives Ceiling(2.4) = 3 pages, and the last page
        ' holds 2 cells.
        m_iPageCount = Math.Ceiling(m_iCount / m_iPerPageCount)

        m_dblFirstCellX = dblMargin
        m_dblFirstCellY = dblMarginY
        m_iCurPage = 1
        GotoFirstPage()

    End Sub

    '显示单元
    Private Function ShowCell(ByVal iStartIndex As Int32, ByVal iEndIndex As Int32) As Boolean
        ' Removes the previous page's cells from the panel. They stay in m_pCells, so they can be
        ' shown again on another page.
        Me.Controls.Clear()
        Dim dblLabX As Double = m_dblFirstCellX
        Dim dblLabY As Double = m_dblFirstCellY
        Dim i As Int32 = 0
        Dim ctl As Control = Nothing
        For index As Int32 = iStartIndex To iEndIndex
            ' The slot counter i starts at 0 for each page, so every page begins at
            ' m_dblFirstCellX whatever its start index.
            dblLabX = m_dblFirstCellX + (m_iCellWidth + m_iCellSep) * i
            i = i + 1
            ' Page indexes are 1-based, so 1 is subtracted to read the 0-based array.
            ctl = m_pCells(index - 1)
            With ctl
                .Location = New Point(dblLabX, dblLabY)
                .Size = New Size(m_iCellWidth, m_iCellHeight)
            End With

            Me.Controls.Add(ctl)

            ' Removing the handler first means a cell shown again gets only one handler of each kind.
            RemoveHandler ctl.Click, AddressOf FCCellClick
            AddHandler ctl.Click, AddressOf FCCellClick
            RemoveHandler ctl.DoubleClick, AddressOf FCCellDoubleClick
            AddHandler ctl.DoubleClick, AddressOf FCCellDoubleClick
            RemoveHandler ctl.MouseEnter, AddressOf FCCellMouseEnter
            AddHandler ctl.MouseEnter, AddressOf FCCellMouseEnter
            RemoveHandler ctl.MouseLeave, AddressOf FCCellMouseLeave
            AddHandler ctl.MouseLeave, AddressOf FCCellMouseLeave
            RemoveHandler ctl.MouseUp, AddressOf FCCellMouseUp
            AddHandler ctl.MouseUp, AddressOf FCCellMouseUp
        Next

        Return True
    End Function

    '转到第几页
    Public Function GotoPage(ByVal iPageNum As Int32) As Boolean
        ' This check rejects any page before AddRange, while the page count is still 0. It also
        ' makes GotoNextPage on the last page and GotoPrePage on page 1 return False without
        ' changing the current page.
        If iPageNum > m_iPageCount OrElse iPageNum <= 0 Then
            m_strLastError = "页号超出总页数范围!"
            Return False
        End If

        m_iCurPage = iPageNum
        Dim iStartIndex As Int32 = (iPageNum - 1) * m_iPerPageCount + 1 '起始索引
        Dim iEndIndex As Int32 = 0 '终止索引

        ' IsLastPage reads m_iCurPage, so the assignment above must come first. For example, page
        ' 3 of 12 cells at 5 per page covers indexes 11 to 12.
        If IsLastPage = True Then
            iEndIndex = m_iCount
        Else
            iEndIndex = iStartIndex + m_iPerPageCount - 1
        End If

        Return ShowCell(iStartIndex, iEndIndex)

    End Function

    '转到尾页
    Public Function GotoLastPage() As Boolean
        Return GotoPage(m_iPageCount)
    End Function

    '转到首页
    Public Function GotoFirstPage() As Boolean
        Return GotoPage(1)
    End Function

    '转到下一页
    Public Function GotoNextPage() As Boolean
        Return GotoPage(m_iCurPage + 1)
    End Function

    '转到上一页
    Public Function GotoPrePage() As Boolean
        Return GotoPage(m_iCurPage - 1)
    End Function

    '属性

    '导航器错误信息
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    '每页个数
    Public Property PerPageCount() As Int32
        Get
            Return m_iPerPageCount
        End Get
        Set(ByVal value As Integer)
            ' Values of zero or below are ignored. PageCount is recomputed from the cell count.
            If value > 0 Then
                m_iPerPageCount = value
                ' The current page is not redrawn, and m_iCurPage is kept even if it now exceeds
                ' the page count, so call GotoPage to show the new layout.
                If m_iCount > 0 Then m_iPageCount = Math.Ceiling(m_iCount / m_iPerPageCount)
            End If
        End Set
    End Property

    '总页数
    Public ReadOnly Property PageCount() As Int32
        Get
            Return m_iPageCount
        End Get
    End Property

    '当前页
    Public ReadOnly Property CurPage() As Int32
        Get
            Return m_iCurPage
        End Get
    End Property

    '首页
    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            Return m_iCurPage = 1
        End Get
    End Property

    '尾页
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            Return m_iCurPage = m_iPageCount
        End Get
    End Property

    '单元格分隔
    Public Property CellSep() As Int32
        Get
            Return m_iCellSep
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then
                m_iCellSep = value
            End If
        End Set
    End Property

    '单元格与按钮分隔
    Public Property CellDis() As Int32
        Get
            Return m_iCellDis
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one accepts zero or negative values. AddRange uses it
            ' only when the panel is shorter than a cell.
            m_iCellDis = value
        End Set
    End Property

    '单元格宽度
    Public Property CellWidth() As Int32
        Get
            Return m_iCellWidth
        End Get
        Set(ByVal value As Integer)
            ' ShowCell reads the width and gap again for each page, but the left margin stays as
            ' AddRange worked it out.
            If value > 0 Then
                m_iCellWidth = value
            End If
        End Set
    End Property

    '单元格高度
    Public Property CellHeight() As Int32
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then
                m_iCellHeight = value
            End If
        End Set
    End Property
End Class
