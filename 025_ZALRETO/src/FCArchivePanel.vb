''' <summary>
''' Lays out a caller-supplied array of controls in a single horizontal row inside the panel and
''' shows one page of cells at a time. AddRange stores the cells, works out the start point, the
''' cells per page and the page count from the panel's current size, and then shows page 1. Every
''' Goto method ends in GotoPage, which turns a 1-based page number into a 1-based cell range, and
''' then in ShowCell, which replaces the panel's children with that range and wires their Click. A
''' click moves the highlight to the clicked cell, restores the cell highlighted before, and is
''' re-raised as CellClick together with the panel itself.
''' </summary>
Public Class FCArchivePanel
    Inherits System.Windows.Forms.Panel

    ''' <summary>
    ''' Set only by GotoPage when the requested page is out of range; a later successful call does
    ''' not clear it.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' Number of cells passed to the last AddRange; GotoPage uses it as the end index of the last
    ''' page.
    ''' </summary>
    Private m_iCount As Integer
    Private m_iPerPageCount As Integer = 5 '默认每页5个Cell
    ''' <summary>
    ''' Pages needed for m_iCount cells at m_iPerPageCount per page; it stays 0 until AddRange, so
    ''' GotoPage rejects every page number before then.
    ''' </summary>
    Private m_iPageCount As Integer
    ''' <summary>
    ''' -1 until AddRange, so before it GotoNextPage asks for page 0 and GotoPrePage for page -2,
    ''' and both fail.
    ''' </summary>
    Private m_iCurPage As Integer = -1
    ''' <summary>
    ''' Horizontal gap between neighbouring cells in a page row.
    ''' </summary>
    Private m_iCellSep As Integer = 5
    ''' <summary>
    ''' Top and bottom margin, used only when the panel is too short for m_iCellHeight.
    ''' </summary>
    Private m_iCellDis As Integer = 5
    ''' <summary>
    ''' Left margin, used only when the default number of cells per page does not fit the panel
    ''' width.
    ''' </summary>
    Private m_iCellSideSep As Integer = 5
    Private m_iCellWidth As Integer = 30
    Private m_iCellHeight As Integer = 20
    ''' <summary>
    ''' Cells from the last non-empty AddRange, indexed from 0 while page ranges count from 1.
    ''' </summary>
    Private m_pCells() As System.Windows.Forms.Control
    ''' <summary>
    ''' Top-left position of the first cell on every page, fixed by AddRange from the panel size at
    ''' that moment.
    ''' </summary>
    Private m_dblFirstCellX As Double
    Private m_dblFirstCellY As Double
    ''' <summary>
    ''' The control currently highlighted as clicked, or Nothing.
    ''' </summary>
    Private m_labLastClickLable As Control
    ''' <summary>
    ''' BackColor saved from a plain control before it is highlighted and written back when the
    ''' highlight moves; the three archive cell types restore themselves and do not use it.
    ''' </summary>
    Private m_clrLastClickColor As System.Drawing.Color
    Private m_clrClickFillColor As System.Drawing.Color = Drawing.Color.White
    '可用事件
    '双击CELL事件
    Public Event CellDoubleClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '单击CELL事件
    Public Event CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标进入CELL事件
    Public Event CellMouseEnter(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标离开CELL事件
    Public Event CellMouseLeave(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    '鼠标弹起按钮事件
    Public Event CellMouseUp(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    '获取和设置每页Cell个数
    Public Property PerPageCount() As Integer
        Get
            Return m_iPerPageCount
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative values are ignored, and AddRange may overwrite this value when the
            ' row does not fit the panel.
            If Value > 0 Then m_iPerPageCount = Value
        End Set
    End Property
    Public ReadOnly Property PageCount() As Integer
        Get
            Return m_iPageCount
        End Get
    End Property
    Public ReadOnly Property CurPage() As Integer
        Get
            Return m_iCurPage
        End Get
    End Property
    ''' <summary>
    ''' Both this and IsLastPage are False before AddRange, because the current page is -1 and the
    ''' page count is 0; with a single page both are True.
    ''' </summary>
    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            Return m_iCurPage = 1
        End Get
    End Property
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            Return m_iCurPage = m_iPageCount
        End Get
    End Property
    Public Property CellSep() As Integer
        Get
            Return m_iCellSep
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_iCellSep = Value
            End If
        End Set
    End Property
    Public Property CellDis() As Integer
        Get
            Return m_iCellDis
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other size setters, this one accepts any value, including zero or
            ' negative.
            m_iCellDis = Value
        End Set
    End Property
    Public Property CellWidth() As Integer
        Get
            Return m_iCellWidth
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_iCellWidth = Value
            End If
        End Set
    End Property
    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal Value As Integer)
            ' AddRange may shrink this value to fit the panel height, and the smaller value stays.
            If Value > 0 Then
                m_iCellHeight = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The first click only highlights. A repeat click on the same control does nothing. A click on
    ''' another control restores the previous one before highlighting the new one.
    ''' </summary>
    Private Sub SetLabelClickStyle(ByVal ctl As Control)
        If m_labLastClickLable Is Nothing Then
            SetLabClickStyle(ctl)
        ElseIf m_labLastClickLable Is ctl Then
        ElseIf m_labLastClickLable IsNot ctl Then
            Call SetLastLabStyle()
            Call SetLabClickStyle(ctl)
        End If
    End Sub
    ''' <summary>
    ''' Callers only reach this when m_labLastClickLable is set. The ark, box and page types undo
    ''' their own highlight, and any other control gets its saved BackColor back.
    ''' </summary>
    Private Sub SetLastLabStyle()
        If TypeOf m_labLastClickLable Is FCArchiveArk Then
            Dim ark As FCArchiveArk = CType(m_labLastClickLable, FCArchiveArk)
            ark.ResetArkClick()
            ark = Nothing
        ElseIf TypeOf m_labLastClickLable Is FCArchiveBox Then
            Dim box As FCArchiveBox = CType(m_labLastClickLable, FCArchiveBox)
            box.ResetBoxImage()
            box = Nothing
        ElseIf TypeOf m_labLastClickLable Is FCArchivePage Then
            Dim page As FCArchivePage = CType(m_labLastClickLable, FCArchivePage)
            page.ResetBoxClick()
            page = Nothing
        Else
            With m_labLastClickLable
                .BackColor = m_clrLastClickColor
            End With
        End If
    End Sub
    ''' <summary>
    ''' Highlights ctl and records it as the last clicked control; a plain control has its own
    ''' BackColor saved before it is filled with m_clrClickFillColor.
    ''' </summary>
    Private Sub SetLabClickStyle(ByVal ctl As Control)
        If TypeOf ctl Is FCArchiveArk Then
            Dim ark As FCArchiveArk = CType(ctl, FCArchiveArk)
            ark.SetArkClick()
            ark = Nothing
        ElseIf TypeOf ctl Is FCArchiveBox Then
            Dim box As FCArchiveBox = CType(ctl, FCArchiveBox)
            box.SetBoxClickImage()
            box = Nothing
        ElseIf TypeOf ctl Is FCArchivePage Then
            Dim page As FCArchivePage = CType(ctl, FCArchivePage)
            page.SetBoxClick()
            page = Nothing
        Else
            With ctl
                m_clrLastClickColor = .BackColor
                .BackColor = m_clrClickFillColor
            End With
        End If
        m_labLastClickLable = ctl
    End Sub
    ''' <summary>
    ''' Removes the highlight without raising any event and forgets the control, so the next click
    ''' is handled as a first click.
    ''' </summary>
    Public Sub ResetClickLabel()
        If m_labLastClickLable IsNot Nothing Then
            SetLastLabStyle()
            m_labLastClickLable = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Each Cell event passes the cell as sender and this panel as parentcontrol.
    ''' </summary>
    Protected Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellDoubleClick(sender, Me, e)
    End Sub

    ''' <summary>
    ''' The highlight moves before CellClick is raised, so handlers already see the clicked cell
    ''' styled; sender is converted to Control implicitly.
    ''' </summary>
    Protected Sub FCCellClick(ByVal sender As Object, ByVal e As System.EventArgs)
        SetLabelClickStyle(sender)
        RaiseEvent CellClick(sender, Me, e)
    End Sub

    Protected Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseEnter(sender, Me, e)
    End Sub

    Protected Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseLeave(sender, Me, e)
    End Sub

    Protected Sub FCCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent CellMouseUp(sender, Me, e)
    End Sub

    ''' <summary>
    ''' Layout uses the panel's Width and Height at the time of this call. Example with Width 200, 5
    ''' per page, width 30 and gap 5: (200 - 5*30 - 4*5)/2 = 15, so the row starts at x 15 and is
    ''' centred.
    ''' </summary>
    Public Sub AddRange(ByVal pCells() As Control)
        m_iCount = pCells.Length
        If m_iCount = 0 Then Exit Sub
        m_pCells = pCells
        '计算每页Cell个数
        Dim dblFristCellX As Double = Double.Epsilon
        Dim dblFirstCellY As Double = Double.Epsilon
        dblFristCellX = (Me.Width - m_iPerPageCount * m_iCellWidth - (m_iPerPageCount - 1) * m_iCellSep) / 2
        ' A start of zero or below means the row does not fit. With Width 150: (150-150-20)/2 =
        ' -10, so the count becomes Floor((150-10+5)/35) = 4, and the row starts at margin 5 and
        ' ends at 5+4*30+3*5 = 140. At least one cell per page is kept.
        If dblFristCellX < Double.Epsilon Then
            'cell宽度已经大于等于此面板默认宽度，取一行能显示的所有Cell为一页
            m_iPerPageCount = Math.Max(1.0, Math.Floor((Me.Width - 2 * m_iCellSideSep + m_iCellSep) / (m_iCellWidth + m_iCellSep)))
            dblFristCellX = m_iCellSideSep
        End If
        dblFirstCellY = (Me.Height - m_iCellHeight) / 2
        ' Height 30 with cell height 20 gives y 5. Height 15 gives -2.5, so the cell height
        ' becomes 15-2*5 = 5 and y becomes the margin 5.
        If dblFirstCellY < Double.Epsilon Then
            '设置CELL的高度为面板默认高度，并且与上下的距离都为默认距离
            m_iCellHeight = Math.Floor(Me.Height - 2 * m_iCellDis)
            dblFirstCellY = m_iCellDis
        End If
        '计算总页数
        m_iPageCount = Math.Ceiling(m_iCount / m_iPerPageCount)
        '第一个Cell的起始坐标
        m_dblFirstCellX = dblFristCellX
        m_dblFirstCellY = dblFirstCellY
        ' The page count above rounds up: 12 cells at 5 per page give Ceiling(12/5) = 3 pages, and
        ' the last page holds 2 cells.
        m_iCurPage = 1
        GotoFirstPage()
    End Sub

    ''' <summary>
    ''' Shows cells iStartIndex to iEndIndex (1-based, inclusive) left to right from the stored
    ''' start point, stepping by cell width plus gap, in array order. Always returns True.
    ''' </summary>
    Private Function ShowCell(ByVal iStartIndex As Integer, ByVal iEndIndex As Integer) As Boolean
        ' Clearing first removes the previous page's cells, so only one page is shown.
        Me.Controls.Clear()
        Dim dblFirstCellX As Double = m_dblFirstCellX
        Dim dblFirstCellY As Double = m_dblFirstCellY
        Dim i As Integer
        Dim ctl As Control = Nothing
        Dim j As Integer = 0
        For i = iStartIndex To iEndIndex
            dblFirstCellX = m_dblFirstCellX + (m_iCellWidth + m_iCellSep) * j
            j = j + 1
            ctl = m_pCells(i - 1)
            With ctl
                ' The Double coordinates are converted to integers for Point.
                .Location = New Drawing.Point(dblFirstCellX, dblFirstCellY)
                .Size = New Drawing.Size(m_iCellWidth, m_iCellHeight)
            End With
            Me.Controls.Add(ctl)
            ' Removing before adding keeps one Click subscription per cell, even when a page is
            ' shown again.
            RemoveHandler ctl.Click, AddressOf FCCellClick
            AddHandler ctl.Click, AddressOf FCCellClick
        Next
        Return True
    End Function

    Public Function GotoPage(ByVal iPageNum As Integer) As Boolean
        ' Pages are 1-based; an out-of-range number leaves the current page and the shown cells
        ' unchanged.
        If iPageNum > m_iPageCount OrElse iPageNum <= 0 Then
            m_strLastError = "页号超出总页数范围!"
            Return False
        End If
        ' The current page must be set before IsLastPage is read below. With 12 cells at 5 per
        ' page, page 2 shows cells 6 to 10, while page 3 starts at 11 and ends at m_iCount, 12.
        m_iCurPage = iPageNum
        Dim iStartIndex As Integer = (iPageNum - 1) * m_iPerPageCount + 1
        Dim iEndIndex As Integer = 0
        If IsLastPage Then
            iEndIndex = m_iCount
        Else
            iEndIndex = iStartIndex + m_iPerPageCount - 1
        End If
        Return ShowCell(iStartIndex, iEndIndex)
    End Function

    Public Function GotoLastPage() As Boolean
        Return GotoPage(m_iPageCount)
    End Function

    Public Function GotoFirstPage() As Boolean
        Return GotoPage(1)
    End Function

    ''' <summary>
    ''' On the last page this asks for a page past the end, which GotoPage rejects with False.
    ''' </summary>
    Public Function GotoNextPage() As Boolean
        Return GotoPage(m_iCurPage + 1)
    End Function

    ''' <summary>
    ''' On page 1 this asks for page 0, which GotoPage rejects with False.
    ''' </summary>
    Public Function GotoPrePage() As Boolean
        Return GotoPage(m_iCurPage - 1)
    End Function

End Class
