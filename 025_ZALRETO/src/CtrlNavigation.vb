' Lays out a panel of cell controls in one horizontal row, either paged or on one scrolling page,
' and tracks which cells are selected and where a dragged selection would be dropped. AddRange
' stores the cells and works out the page count, cell size and first-cell origin. It then calls
' GotoFirstPage, which goes through GotoPage to ShowCell; ShowCell positions one page of cells,
' hooks their mouse events and records the blank gaps between them. Selection lives in m_arySels
' and m_ctlSel, is changed by SelControl and the Selected* properties, and its look is left to
' derived classes through SetSelControlStyle and SetUnSelControlStyle. During a drag, OnDragOver
' maps the pointer to a gap with BlankContainPoint, keeps the absolute insert index in m_iDragPos
' and draws a red vertical marker, which ClearLine erases.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports CommonFun
Imports UICommon.CtrlFun
Partial Public MustInherit Class CtrlNavigation
Inherits Panel                                 '定义可视对象容器基类
#Region "属性"   '定义属性
    
    ''' <summary>
    ''' Only GotoPage sets this, when the page number is out of range; a later successful call does
    ''' not clear it.
    ''' </summary>
    Private m_strLastError As String           '最后错误
#Region "容器显示属性"
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    Public Property PageShow() As Boolean
        Get
            Return m_bPageShow
        End Get
        Set(ByVal value As Boolean)
            m_bPageShow = value
        End Set
    End Property
    ''' <summary>
    ''' Read by AddRange: True pages the cells with AutoScroll off, False puts every cell on one
    ''' page with AutoScroll on. A change takes effect only at the next AddRange.
    ''' </summary>
    Dim m_bPageShow As Boolean = True           '是否显示页码
    Public Property FixPerPageCount() As Boolean
        Get
            Return m_bFixPerPageCount
        End Get
        Set(ByVal value As Boolean)
            m_bFixPerPageCount = value
        End Set
    End Property
    Dim m_bFixPerPageCount As Boolean = True     '固定每页的个数  
    ''' <summary>
    ''' Values of zero or less are ignored, so GetPageCount never divides by zero. AddRange can
    ''' overwrite this: with paging off it becomes the total count, and with fixed width and a
    ''' non-fixed per-page count it becomes the number of cells that fit.
    ''' </summary>
    Public Property PerPageCount() As Int32
        Get
            Return m_iPerPageCount
        End Get
        Set(ByVal value As Int32)
            If value > 0 Then m_iPerPageCount = value
        End Set
    End Property
    Public ReadOnly Property PageCount() As Int32
        Get
            Return m_iPageCount
        End Get
    End Property
    Public ReadOnly Property CurPage() As Int32
        Get
            Return m_iCurPage
        End Get
    End Property
    ''' <summary>
    ''' False before the first AddRange, because the current page is still -1 then.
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
    ''' <summary>
    ''' Non-positive gaps are rejected here, while CellVSep accepts any value.
    ''' </summary>
    Public Property CellSep() As Int32
        Get
            Return m_iCellSep
        End Get
        Set(ByVal value As Int32)
            If value > 0 Then m_iCellSep = value
        End Set
    End Property
    Public Property CellVSep() As Int32
        Get
            Return m_iCellVSep
        End Get
        Set(ByVal value As Int32)
            m_iCellVSep = value
        End Set
    End Property
    Public Property FixWidth() As Boolean
        Get
            Return m_bFixWidth
        End Get
        Set(ByVal value As Boolean)
            m_bFixWidth = value
        End Set
    End Property
    Dim m_bFixWidth As Boolean = False            '固定宽度
    Public Property CellWidth() As Int32
        Get
            Return m_iCellWidth
        End Get
        Set(ByVal value As Int32)
            If value > 0 Then m_iCellWidth = value
        End Set
    End Property
    Public Property FixHeight() As Boolean
        Get
            Return m_bFixHeight
        End Get
        Set(ByVal value As Boolean)
            m_bFixHeight = value
        End Set
    End Property
    Dim m_bFixHeight As Boolean = False            '固定高度
    ''' <summary>
    ''' Recomputed from the panel's current height on every read.
    ''' </summary>
    Public ReadOnly Property FitHeight() As Int32
        Get
            Return GetFitHeight()
        End Get
    End Property
    Public Property CellHeight() As Int32
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal value As Int32)
            If value > 0 Then m_iCellHeight = value
        End Set
    End Property
    Private m_iCount As Int32             '设置的总个数
    Private m_iPerPageCount As Int32 = 5   '设置的每页显示的个数
    Private m_iPageCount As Int32         '总页数
    ''' <summary>
    ''' Stays -1 until AddRange has run, and is -1 again after ClearRange.
    ''' </summary>
    Private m_iCurPage As Int32 = -1       '当前页号
    Private m_iCellSep As Int32 = 5       '元素间的左右间距
    Private m_iCellVSep As Int32 = 5      '元素间的上下间距
    ''' <summary>
    ''' Left and right margin of the row; no property exposes it, so it stays 5.
    ''' </summary>
    Private m_iCellHSep As Int32 = 5      '元素距容器的左右间距
    Private m_iCellWidth As Int32 = 30    '元素宽度
    Private m_iCellHeight As Int32 = 20   '元素高度
    Private m_aryCells As New ArrayList   '存放元素的集合
    Private m_dblFirstCellX As Double    '第一个元素的X坐标
    Private m_dblFirstCellY As Double    '第一个元素的Y坐标

#End Region
#Region "选择显示属性"
    Private m_bMultiSelect As Boolean = True       '是否多选
    Private m_bCtrl As Boolean = False             '是否按控制键
    Private m_bShift As Boolean = False            '是否按移位键
    ''' <summary>
    ''' Anchor cell: plain clicks and single-select mode set it, but Ctrl and Shift clicks leave it
    ''' unchanged.
    ''' </summary>
    Private m_ctlSel As Control                       '被选择的元素
    Private m_arySels As New ArrayList          '选择的元素列表
    Public Property MultiSelect() As Boolean
        Get
            Return m_bMultiSelect
        End Get
        Set(ByVal value As Boolean)
            m_bMultiSelect = value
        End Set
    End Property
    ''' <summary>
    ''' Read by SelControl to choose toggle (Ctrl) or range (Shift) selection. CtlKeyDown and
    ''' CtlKeyUp also write it.
    ''' </summary>
    Public Property CtrlKey() As Boolean
        Get
            Return m_bCtrl
        End Get
        Set(ByVal value As Boolean)
            m_bCtrl = value
        End Set
    End Property
    Public Property ShiftKey() As Boolean
        Get
            Return m_bShift
        End Get
        Set(ByVal value As Boolean)
            m_bShift = value
        End Set
    End Property
#End Region
#Region "拖动属性"
    Private m_bAllowDrag As Boolean = False          ' 是否允许拖动
    Private m_aryBlankRec As New ArrayList        ' 空白区域列表
#End Region
#End Region
#Region "事件"   '定义事件
    Public Event CellDoubleClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    Public Event CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    Public Event CellMouseEnter(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    Public Event CellMouseLeave(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    Public Event CellMouseDown(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellMouseMove(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellMouseUp(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

#End Region
#Region "内部方法"
    ''' <summary>
    ''' Restyles every selected cell and empties the list. m_ctlSel is kept, so SelectedIndex and
    ''' SelectedItem still report the old anchor.
    ''' </summary>
    Private Sub UnSelControl()
        For Each targetCtl As Control In m_arySels
            SetUnSelControlStyle(targetCtl)
        Next
        m_arySels.Clear()
    End Sub
    ''' <summary>
    ''' With MultiSelect off, only m_ctlSel changes and m_arySels is not touched. With it on, Ctrl
    ''' toggles one cell, Shift selects a range and a plain click selects just this cell.
    ''' </summary>
    Private Sub SelControl(ByVal ctl As Control)
        If Me.MultiSelect Then
            If Me.CtrlKey Then   '按住Ctrl键
                If m_arySels.Contains(ctl) Then
                    SetUnSelControlStyle(ctl)
                    m_arySels.Remove(ctl)
                Else
                    SetSelControlStyle(ctl)
                    m_arySels.Add(ctl)
                End If
            ElseIf Me.ShiftKey Then '按住shift
                ' With no prior selection, Shift behaves like a plain click, except that the
                ' anchor is not set.
                If m_arySels.Count = 0 Then
                    SetSelControlStyle(ctl)
                    m_arySels.Add(ctl)
                Else
                    ' The range runs from the first cell in m_arySels to the clicked cell,
                    ' inclusive. For example, if the first entry is at index 5 and index 2 is
                    ' clicked, cells 2 to 5 are selected in ascending order, so index 2 becomes
                    ' the new first entry.
                    Dim iFirst, iSecond, iSmall, iBig As Integer
                    iFirst = m_aryCells.IndexOf(m_arySels.Item(0))
                    iSecond = m_aryCells.IndexOf(ctl)
                    iSmall = Math.Min(iFirst, iSecond)
                    iBig = Math.Max(iFirst, iSecond)
                    UnSelControl()
                    For i As Integer = iSmall To iBig

                        SetSelControlStyle(m_aryCells.Item(i))
                        m_arySels.Add(m_aryCells.Item(i))
                    Next
                End If
            Else   '直接选择
                Call UnSelControl()
                SetSelControlStyle(ctl)
                m_arySels.Add(ctl)
                m_ctlSel = ctl
            End If
        Else   '单选
            If m_ctlSel Is Nothing = False Then     '如果原先控件不为空则取消选择
                ' Restyle only when the selection moves, so clicking the selected cell again does
                ' nothing visible.
                If m_ctlSel Is ctl = False Then
                    SetUnSelControlStyle(m_ctlSel)
                    SetSelControlStyle(ctl)
                End If

            Else      '如果原先控件为空则设置选中样式
                SetSelControlStyle(ctl)
            End If
            m_ctlSel = ctl
        End If
    End Sub
    ''' <summary>
    ''' These forwarders re-raise each cell event with the cell as sender and this container as
    ''' parentcontrol.
    ''' </summary>
    Protected Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellDoubleClick(sender, Me, e)
    End Sub
    Protected Sub FCCellClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellClick(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseEnter(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent CellMouseLeave(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        '处理拖动
        If Me.AllowDrag Then
            ' 如果鼠标左键在移动，开始拖动过程.
            If (e.Button = Windows.Forms.MouseButtons.Left) Then
                ' 移动的距离大于空的未移动。
                If (Me.m_pDragBoxFromMouseDown <> Rectangle.Empty) AndAlso (Not Me.m_pDragBoxFromMouseDown.Contains(e.X, e.Y)) Then
                    ' Reset the marker state before the drag begins, so that ClearLine does not
                    ' erase a line at a stale point and a drop with no valid gap reports -1.
                    Me.m_pLastPoint = Point.Empty
                    Me.m_iDragPos = -1
                    ' Kept for OnQueryContinueDrag, which subtracts it from the mouse position
                    ' when checking the form's bounds.
                    Me.m_pScreenOffset = System.Windows.Forms.SystemInformation.WorkingArea.Location
                    ' The payload is the Integer() of selected indexes, which is the type
                    ' OnDragOver and OnDragDrop test for. DoDragDrop returns only when the drag
                    ' has ended.
                    Dim dropEffect As DragDropEffects = Me.DoDragDrop(SelectedIndexs(), DragDropEffects.All)
                End If
            End If
        End If

        '处理其他鼠标的移动事件
        RaiseEvent CellMouseMove(sender, Me, e)

    End Sub
    ''' <summary>
    ''' Clearing the drag box means the next mouse move will not start a new drag until the box is
    ''' set again.
    ''' </summary>
    Protected Sub FCCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '处理拖动的鼠标事件
        If (Me.AllowDrag) Then
            ' 鼠标按键是正常的。
            Me.m_pDragBoxFromMouseDown = Rectangle.Empty
            ' 取消拖动线
            Me.ClearLine()
            ' 设置鼠标指针样式
            Cursor.Current = Cursors.Default
        End If
        '处理其他鼠标的点击事件
        RaiseEvent CellMouseUp(sender, Me, e)
    End Sub
#End Region
#Region "页面方法"
    Private Function GetFitWidth(ByVal iCount As Int32) As Int32
        ' Splits the width left after both margins and the gaps between cells. For example, width
        ' 200, margin 5, gap 5 and 5 cells gives (200-10-20)/5 = 34. AddRange only passes counts
        ' of at least 1.
        Return Math.Floor((Me.Width - m_iCellHSep * 2 - (iCount - 1) * m_iCellSep) / iCount)
    End Function
    Private Function GetFitHeight() As Int32
        Dim iFitHeight As Int32 = 0
        If m_bPageShow Then
            ' For example, height 40 with a vertical gap of 5 gives 30 when paging, and 15 when
            ' not paging, because of the extra 15 subtracted.
            iFitHeight = Me.Height - m_iCellVSep * 2
        Else
            iFitHeight = Me.Height - m_iCellVSep * 2 - 15
        End If
        Return iFitHeight
    End Function
    Private Function GetFitPerPageCount() As Int32
        ' n cells need n*W+(n-1)*Sep, so n = floor((space+Sep)/(W+Sep)). For example, width 200,
        ' margin 5, W 30 and Sep 5 gives floor(195/35) = 5, and 5*30+4*5 = 170 fits within 190.
        Return Math.Floor((Me.Width - 2 * m_iCellHSep + m_iCellSep) / (m_iCellWidth + m_iCellSep))
    End Function
    Private Function GetPageCount() As Int32
        ' The / here divides as Double, so 12 cells at 5 per page gives Ceiling(2.4) = 3 pages.
        Return Math.Ceiling(m_iCount / m_iPerPageCount)
    End Function
    ''' <summary>
    ''' Cells, selection, counts and pages are cleared. Cell sizes keep their values.
    ''' </summary>
    Public Sub ClearRange()
        ' Controls.Clear removes the cells from the panel without disposing them. AutoScroll and
        ' the blank-gap list are left as they are.
        Controls.Clear()
        m_aryCells.Clear()
        m_arySels.Clear()
        m_ctlSel = Nothing
        m_iCount = 0
        m_iPageCount = 0
        m_iCurPage = -1
    End Sub
    Public Sub AddRange(ByVal pCells As Control())
        ' Empty input returns before anything else, so the previous cells, selection and page stay
        ' as they were.
        If pCells.Length = 0 Then Return
        m_iCount = pCells.Length
        ' Replaces the previous cells rather than appending to them. The list keeps references to
        ' the caller's controls.
        m_aryCells.Clear()
        m_aryCells.AddRange(pCells)
        Dim dFirstX As Double = Double.Epsilon
        Dim dFirstY As Double = Double.Epsilon
        If m_bPageShow Then   '如果显示页码
            '设置滚动
            Me.AutoScroll = False
            '计算总页数
            m_iPageCount = GetPageCount()
        Else        '如果不显示页码
            '设置滚动
            Me.AutoScroll = True
            ' With paging off, everything is one page, and later width calculations use the full
            ' count.
            m_iPerPageCount = m_iCount
            m_iPageCount = 1
        End If
        '计算边距
        If m_bFixWidth = False Then      '如果是不固定宽度
            '计算每个元素的宽度
            m_iCellWidth = GetFitWidth(m_iPerPageCount)
            ' A stretched row always starts at the left margin.
            dFirstX = m_iCellHSep
        Else      '如果是固定宽度
            If m_bPageShow = True Then     '如果显示翻页控件
                If m_bFixPerPageCount = False Then   '如果不固定一页显示的个数，则计算出一页显示几个
                    ' Fits as many fixed-width cells as the width allows, at least one per page,
                    ' and then recounts the pages for the new page size.
                    m_iPerPageCount = GetFitPerPageCount()
                    If m_iPerPageCount < 1 Then m_iPerPageCount = 1
                    '计算总页数
                    m_iPageCount = GetPageCount()
                    dFirstX = m_iCellHSep
                Else                                                  '如果固定一页显示的个数
                    ' Centres the fixed row. For example, width 200 with 5 cells of 30 and a gap
                    ' of 5 gives (200-150-20)/2 = 15.
                    dFirstX = (Me.Width - m_iPerPageCount * m_iCellWidth - (m_iPerPageCount - 1) * m_iCellSep) / 2
                    ' Double.Epsilon is the smallest positive Double, so this means the row is too
                    ' wide to centre. The cells then shrink to fit and the row starts at the
                    ' margin.
                    If dFirstX < Double.Epsilon Then
                        If m_bFixPerPageCount Then    '如果是每页个数固定的
                            '计算每个元素的宽度
                            m_iCellWidth = GetFitWidth(m_iPerPageCount)
                            dFirstX = m_iCellHSep
                        End If
                    End If
                End If
            Else      '如果不显示翻页控件
                dFirstX = m_iCellHSep
            End If
        End If
        If Me.m_bFixHeight = False Then
            ' 如果是不固定高度
            ' 则计算每个元素的高度
            Me.m_iCellHeight = GetFitHeight()
            dFirstY = Me.m_iCellVSep
        Else
            ' 如果是固定高度的
            dFirstY = (Me.Height - Me.m_iCellHeight) / 2
            ' A cell taller than the panel is shrunk to the fit height and placed at the top gap.
            If dFirstY < Double.Epsilon Then
                ' 如果超出了区域，则将重新计算高度，并设置第一个元素的高度为m_iCellVSep
                Me.m_iCellHeight = Me.GetFitHeight()
                dFirstY = Me.m_iCellVSep
            End If
        End If
        Me.m_dblFirstCellX = dFirstX
        Me.m_dblFirstCellY = dFirstY

        '设置当前页
        Me.m_iCurPage = 1
        '转到第一页
        Me.GotoFirstPage()
    End Sub
    ''' <summary>
    ''' Indexes are 1-based and inclusive into m_aryCells, which is why index-1 is used. Every cell
    ''' on the page shares the same Y and steps right by width plus gap.
    ''' </summary>
    Private Function ShowCell(ByVal iStartIndex As Int32, ByVal iEndIndex As Int32) As Boolean
        ' Removes the previous page's cells before this page's are positioned.
        Controls.Clear()
        Dim dX As Double = m_dblFirstCellX
        Dim dY As Double = m_dblFirstCellY
        Dim iRowCol As Integer = 0
        Dim cCurCell, ccCell As Control
        cCurCell = Nothing
        ccCell = Nothing
        Dim listctrl As New List(Of Control)  '定义一个控件集合
        m_aryBlankRec.Clear()          '清空空白区域列表
        iRowCol = 0
        For index As Integer = iStartIndex To iEndIndex
            dX = m_dblFirstCellX + (m_iCellWidth + m_iCellSep) * iRowCol
            iRowCol = iRowCol + 1
            cCurCell = m_aryCells(index - 1)
            With cCurCell
                .Location = New Point(dX, dY)
                .Size = New Size(m_iCellWidth, m_iCellHeight)
            End With
            ' Removing the handlers before adding them keeps one subscription per event, even
            ' though a cell is shown again each time its page is revisited or the layout is rerun.
            RemoveHandler cCurCell.Click, AddressOf Me.FCCellClick
            RemoveHandler cCurCell.DoubleClick, AddressOf Me.FCCellDoubleClick
            RemoveHandler cCurCell.MouseDown, AddressOf Me.FCCellMouseDown
            RemoveHandler cCurCell.MouseMove, AddressOf Me.FCCellMouseMove
            RemoveHandler cCurCell.MouseUp, AddressOf Me.FCCellMouseUp
            AddHandler cCurCell.Click, AddressOf Me.FCCellClick
            AddHandler cCurCell.DoubleClick, AddressOf Me.FCCellDoubleClick
            AddHandler cCurCell.MouseDown, AddressOf Me.FCCellMouseDown
            AddHandler cCurCell.MouseMove, AddressOf Me.FCCellMouseMove
            AddHandler cCurCell.MouseUp, AddressOf Me.FCCellMouseUp
            ' PictureBox cells have their Image rebuilt from their Tag each time they are shown.
            If TypeOf cCurCell Is PictureBox Then
                Dim PictureB As PictureBox = CType(cCurCell, PictureBox)
                PictureB.Image = DalteTia.ImageClass.StaticGetReducedImage(32, 48, PictureB.Tag)
            End If

            listctrl.Add(cCurCell)            '添加元素到集合
            '添加空白区域
            If index = iStartIndex Then      '如果当前为第一个
                Me.m_aryBlankRec.Add(New Rectangle(0, 0, cCurCell.Location.X, Me.Height))
            Else          '如果不是第一个，则增加两元素之间的空白区域
                ' This is the previous cell, already placed earlier in this loop.
                ccCell = m_aryCells(index - 1 - 1)
                Me.m_aryBlankRec.Add(New Rectangle(ccCell.Location.X + ccCell.Width, 0, cCurCell.Location.X - ccCell.Location.X - ccCell.Width, Me.Height))
            End If
        Next
        '添加每一个控件到容器
        AddControls(Me, listctrl.ToArray())

        '添加最后一个空白区域
        Me.m_aryBlankRec.Add(New Rectangle(cCurCell.Location.X + cCurCell.Width, 0, Me.Width - cCurCell.Location.X, Me.Height))

        Return True
    End Function
#End Region
#Region "翻页方法"
    ''' <summary>
    ''' Valid pages are 1 to PageCount. Before AddRange the page count is 0, so every call fails,
    ''' and a failure leaves the current page as it was.
    ''' </summary>
    Public Function GotoPage(ByVal iPageNum As Int32) As Boolean
        If iPageNum > m_iPageCount Or iPageNum <= 0 Then
            m_strLastError = "页号超出总页数范围!"
            Return False
        Else
            Dim iEndIndex, iStartIndex As Int32
            Me.m_iCurPage = iPageNum
            ' For example, with 12 cells at 5 per page, page 2 shows 6 to 10, and page 3, the
            ' last, shows 11 to 12 because the end is clamped to the count.
            iStartIndex = (iPageNum - 1) * m_iPerPageCount + 1
            iEndIndex = 0
            If Me.IsLastPage Then
                iEndIndex = m_iCount
            Else
                iEndIndex = iStartIndex + m_iPerPageCount - 1
            End If
            Return ShowCell(iStartIndex, iEndIndex)
        End If
    End Function
    Public Function GotoLastPage() As Boolean
        Return Me.GotoPage(m_iPageCount)
    End Function
    Public Function GotoFirstPage() As Boolean
        Return Me.GotoPage(1)
    End Function
    Public Function GotoNextPage() As Boolean
        ' On the last page this asks for a page past the end, so it returns False and sets
        ' LastError; GotoPrePage does the same on page 1.
        Return Me.GotoPage(m_iCurPage + 1)

    End Function
    Public Function GotoPrePage() As Boolean
        Return Me.GotoPage(Me.m_iCurPage - 1)
    End Function
#End Region
#Region "重载容器方法"
    ''' <summary>
    ''' Copies the cells into an array first, because AddRange clears m_aryCells before reading its
    ''' input. Rerunning AddRange resets the view to page 1.
    ''' </summary>
    Private Sub SizeChange()
        Dim alMove As Control()
        If (Not Me.m_aryCells Is Nothing) Then
            alMove = New Control(Me.m_aryCells.Count - 1) {}
            Me.m_aryCells.CopyTo(alMove)
            If Me.m_bPageShow Then
                ' With a fixed per-page count, resizing changes nothing here.
                If Not Me.m_bFixPerPageCount Then
                    '显示新的分页
                    Me.AddRange(alMove)
                End If
            ElseIf Not Me.m_bFixWidth Then
                ' 显示新的分页
                AddControls(Me, alMove)
            End If
        End If
    End Sub
#End Region
#Region "控件键盘事件"
    ' 按下键
    Private Sub CtlKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Records both modifiers from the key event; KeyUp below clears both, whichever key was
        ' released.
        Me.m_bCtrl = e.Control
        Me.m_bShift = e.Shift
    End Sub
    ' 放开键
    Private Sub CtlKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        Me.m_bCtrl = False
        Me.m_bShift = False
    End Sub
    ' 大小改变处理
    Private Sub CtrlNavigation_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        Me.SizeChange()
    End Sub
#End Region
#Region "拖动方法"
    ''' <summary>
    ''' Absolute insert index across all pages, or -1 when there is no usable gap; handlers of the
    ''' DragDrop event read it through DragPos.
    ''' </summary>
    Dim m_iDragPos As Int32 = -1         '拖动位置
    Public ReadOnly Property DragPos() As Int32
        Get
            Return Me.m_iDragPos
        End Get
    End Property

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim iDragPos As Integer        '设置拖动位置
        Dim CurPos As Integer              '当前光标在的索引
        ' Only the Integer() payload from FCCellMouseMove is accepted; for other data the effect
        ' is left unchanged.
        If (e.Data.GetDataPresent(GetType(Integer()))) Then
            e.Effect = DragDropEffects.Move
            Dim pCurPoint As Point = Me.PointToClient(Control.MousePosition)
            CurPos = BlankContainPoint(pCurPoint)
            ' Converts a gap index on the page into an absolute position. For example, with 5 per
            ' page on page 2, gap 0 becomes 5, which is before the sixth cell.
            If CurPos <> -1 Then CurPos += (Me.m_iCurPage - 1) * Me.m_iPerPageCount
            ' Compares against the anchor cell's index only, not the whole selection.
            iDragPos = Me.SelectedIndex
            ' 等于原先的位置和原先的位置后面的索引
            If (CurPos = -1 Or (CurPos >= iDragPos AndAlso CurPos <= iDragPos + 1)) Then
                Me.ClearLine()
                Me.m_pLastPoint = Point.Empty
                Me.m_iDragPos = -1
            Else
                Dim bOK As Boolean = True
                ' Point.Empty means no marker is drawn, so there is nothing to erase. An unchanged
                ' point skips redrawing the same line.
                If Not Me.m_pLastPoint.IsEmpty Then
                    If Me.m_pLastPoint <> pCurPoint Then
                        Me.ClearLine()
                    Else
                        bOK = False
                    End If
                End If
                If bOK Then    '更新拖动线的当前位置
                    Me.DrawLine(pCurPoint)
                End If
                Me.m_pLastPoint = pCurPoint
                Me.m_iDragPos = CurPos
            End If
        End If
        MyBase.OnDragOver(e)
    End Sub
    ''' <summary>
    ''' Only the marker is erased here. The base call raises DragDrop while m_iDragPos still holds
    ''' the drop position.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(GetType(Integer())) Then
            Me.ClearLine()
        End If
        MyBase.OnDragDrop(e)
    End Sub
    ''' <summary>
    ''' The custom move cursor is loaded once and cached. While loading keeps throwing, SizeAll is
    ''' used and the load is tried again on the next call. Any effect other than Move shows the No
    ''' cursor.
    ''' </summary>
    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)
        If (Me.AllowDrag) Then
            gfbevent.UseDefaultCursors = False
            Dim c As Cursor = Cursors.No
            If gfbevent.Effect = DragDropEffects.Move Then
                Try
                    If m_curMove Is Nothing Then m_curMove = New Cursor("3dwarro.cur")
                    c = m_curMove
                Catch ex As Exception
                    c = Cursors.SizeAll
                End Try
            End If
            Cursor.Current = c
        Else
            MyBase.OnGiveFeedback(gfbevent)
        End If
    End Sub

    ' 响应拖动的过程
    Protected Overrides Sub OnQueryContinueDrag(ByVal qcdevent As System.Windows.Forms.QueryContinueDragEventArgs)
        If Me.AllowDrag Then
            ' 如果鼠标过了屏幕范围，则取消拖动
            Dim form As Form = Me.FindForm()
            ' The mouse position, shifted by the working-area origin captured at drag start, is
            ' compared against the form's desktop bounds; leaving them cancels the drag and erases
            ' the marker.
            If (((Control.MousePosition.X - Me.m_pScreenOffset.X) < form.DesktopBounds.Left) OrElse ((Control.MousePosition.X - Me.m_pScreenOffset.X) > form.DesktopBounds.Right)) OrElse ((Control.MousePosition.Y - Me.m_pScreenOffset.Y) < form.DesktopBounds.Top) OrElse ((Control.MousePosition.Y - Me.m_pScreenOffset.Y) > form.DesktopBounds.Bottom) Then
                qcdevent.Action = DragAction.Cancel
                Me.ClearLine()
            End If
        Else
            MyBase.OnQueryContinueDrag(qcdevent)
        End If
    End Sub
    ''' <summary>
    ''' Returns the index of the first gap whose rectangle contains the client point, or -1. Gaps
    ''' follow the cell order of the page shown last.
    ''' </summary>
    Public Function BlankContainPoint(ByVal p As Point) As Int32
        Dim idx As Integer = 0
        Dim blankrec As New Rectangle
        For idx = 0 To Me.m_aryBlankRec.Count - 1
            blankrec = CType(Me.m_aryBlankRec.Item(idx), Rectangle)
            If blankrec.Contains(p) Then
                Return idx
            End If
        Next
        Return -1
    End Function
    Private m_pScreenOffset As Point
    Private m_curMove As Cursor
    Dim m_pDragBoxFromMouseDown As Rectangle
    Dim m_pLastPoint As Point                          '上一个位置
    '清除最后一条线
    Private Sub ClearLine()
        If Not m_pLastPoint.IsEmpty Then
            ' Drawing a line in BackColor at the last X erases the red marker. This draws straight
            ' onto the window rather than through painting.
            Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
            Using pnClear As New Pen(Me.BackColor)
                g.DrawLine(pnClear, m_pLastPoint.X, 0, m_pLastPoint.X, Me.Height)
            End Using
            g.Dispose()
        End If
    End Sub
    ' 绘制一条当前移动的线
    Private Sub DrawLine(ByVal p As Point)
        Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
        g.DrawLine(Pens.Red, p.X, 0, p.X, Me.Height)
        g.Dispose()
    End Sub
#End Region
#Region "定义虚拟方法"
    '设置控件的选中样式
    Protected MustOverride Sub SetSelControlStyle(ByRef ctl As Control)
    '设置控件的取消选中样式
    Protected MustOverride Sub SetUnSelControlStyle(ByRef ctl As Control)
    Public MustOverride Sub RefreshCell(ByVal index As Integer)
#End Region
#Region "导航属性"

    '选中的项索引
    Public Property SelectedIndex() As Integer
        Get
            ' Returns -1 without an anchor. After Ctrl or Shift selections this reports the
            ' anchor, not the whole selection.
            If Not m_ctlSel Is Nothing AndAlso Not m_aryCells Is Nothing Then
                Return m_aryCells.IndexOf(m_ctlSel)
            End If
            Return -1
        End Get
        Set(ByVal Value As Integer)
            If Not m_aryCells Is Nothing Then
                ' Out-of-range values are ignored silently; a valid value replaces the selection
                ' with that single cell.
                If Value < m_aryCells.Count AndAlso Value >= 0 Then
                    UnSelControl()
                    SetSelControlStyle(m_aryCells(Value))
                    m_arySels.Add(m_aryCells(Value))
                    m_ctlSel = CType(m_aryCells(Value), Control)
                End If
            End If
        End Set
    End Property
    '选中的所有项索引数组
    Public Property SelectedIndexs() As Integer()
        Get
            ' In multi-select, or without an anchor, returns the selected indexes in the order
            ' they were added, which can be an empty array. In single-select mode it returns just
            ' the anchor's index.
            If Me.MultiSelect OrElse m_ctlSel Is Nothing Then
                Dim myIndex As New ArrayList
                ' 将所有选中项的索引加入到列表
                For Each ssl As Object In m_arySels
                    myIndex.Add(m_aryCells.IndexOf(ssl))
                Next
                ' 生成数组
                myIndex.TrimToSize()
                Dim iInt(myIndex.Count - 1) As Integer
                myIndex.CopyTo(iInt)
                Return iInt
            Else
                If Not m_ctlSel Is Nothing Then
                    Dim myIndex(0) As Integer
                    myIndex(0) = m_aryCells.IndexOf(m_ctlSel)
                    Return myIndex
                End If
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Integer())
            If Not Me.m_aryCells Is Nothing Then
                ' Indexes outside the cell list are skipped. The anchor is not changed.
                UnSelControl()
                Dim tmpIndex As Integer
                For Each tmpIndex In Value
                    ' 加入选中列表
                    If tmpIndex < Me.m_aryCells.Count AndAlso tmpIndex >= 0 Then
                        SetSelControlStyle(m_aryCells(tmpIndex))
                        Me.m_arySels.Add(Me.m_aryCells(tmpIndex))
                    End If
                Next
            End If
        End Set
    End Property
    '所有项的集合
    Public ReadOnly Property Items() As ArrayList
        Get
            ' Returns the internal list itself, so the caller's changes affect the control
            ' directly; page counts update only at the next AddRange.
            Return Me.m_aryCells
        End Get
    End Property
    '所有项的个数
    Public ReadOnly Property CellsCount() As Integer
        Get
            Return Me.m_aryCells.Count
        End Get
    End Property
    '选中的项  
    Public Property SelectedItem() As Control
        Get
            Return m_ctlSel

        End Get
        Set(ByVal Value As Control)
            ' Controls that are not among the cells are ignored.
            If m_aryCells.Contains(Value) Then
                UnSelControl()
                SetSelControlStyle(Value)
                m_arySels.Add(Value)
                m_ctlSel = Value
            End If
        End Set
    End Property
    '选中的多个项　不能进行添加
    Public Property SelectedItems() As ArrayList
        Get
            ' Reading this can add the anchor to the list, so a single-select caller sees one
            ' item. The internal list itself is returned.
            If m_arySels.Count = 0 AndAlso Not m_ctlSel Is Nothing Then
                m_arySels.Add(m_ctlSel)
            End If
            Return m_arySels
        End Get
        Set(ByVal Value As ArrayList)
            If Not m_aryCells Is Nothing Then
                UnSelControl()
                For Each ssl As Object In Value
                    ' 加入到选择列表中
                    If m_aryCells.Contains(ssl) Then
                        SetSelControlStyle(ssl)
                        m_arySels.Add(ssl)
                    End If
                Next
            End If
        End Set
    End Property
    '设置移动属性  
    Public Property AllowDrag() As Boolean
        Get
            ' Gates drag start, the custom cursor and the out-of-form cancel; OnDragOver and
            ' OnDragDrop do not check it.
            Return (m_bAllowDrag)
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDrag = Value
        End Set
    End Property
#End Region
End Class
