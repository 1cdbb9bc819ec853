' Lays out a list of child controls as one vertical column inside a panel, and tracks which of
' them are selected and where a drag would drop them. It either shows one page of cells at a time
' or shows all of them on a scrolling page. AddRange takes the cells, works out cell size, start
' position and page count from the panel size and the fixed or fit flags, then shows page 1.
' GotoPage and ShowCell place one page of cells and rebuild the gap rectangles that the drag code
' uses to find an insertion slot. Selection lives in the last selected control plus a list of
' selected controls, and a derived class supplies their look through SetSelControlStyle and
' SetUnSelControlStyle. Layout flags are read only by AddRange, FitWidth and a resize, so a change
' to them shows after the next AddRange or resize.
Imports UICommon

Partial Public MustInherit Class CtrlNavigationV
    Inherits System.Windows.Forms.Panel

#Region "属性"
    ''' <summary>
    ''' Set only by GotoPage when the page number is out of range, and never cleared on success.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' 错误信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' When True, AddRange turns AutoScroll off and splits the cells into pages. When False, every
    ''' cell goes on one scrolling page and the fit width leaves room for the scroll bar.
    ''' </summary>
    Private m_bPageShow As Boolean = True     '开启分页功能
    ''' <summary>
    ''' 开启分页功能
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PageShow() As Boolean
        Get
            Return m_bPageShow
        End Get
        Set(ByVal Value As Boolean)
            m_bPageShow = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when paging is on. With False, AddRange derives the per-page count from the panel
    ''' height when the height is fixed, and a resize reruns AddRange.
    ''' </summary>
    Private m_bFixPerPageCount As Boolean = True '是否每页数量固定
    ''' <summary>
    ''' 是否每页数量固定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FixPerPageCount() As Boolean
        Get
            Return m_bFixPerPageCount
        End Get
        Set(ByVal Value As Boolean)
            m_bFixPerPageCount = Value
        End Set
    End Property

    Private m_bFixWidth As Boolean = False '是否固定宽度
    Private m_bFixHeight As Boolean = False '是否固定高度
    Private m_iCount As Integer  '数量
    ''' <summary>
    ''' AddRange overwrites this with the total count when paging is off, and with the
    ''' height-derived count when the height is fixed and the count is not. The setter ignores zero
    ''' and negative values, so the value stays at least 1 for GetPageCount.
    ''' </summary>
    Private m_iPerPageCount As Integer = 5 '每页数量
    ''' <summary>
    ''' 每页数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PerPageCount() As Integer
        Get
            Return m_iPerPageCount
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_iPerPageCount = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Zero before any AddRange and after ClearRange; 1 when paging is off.
    ''' </summary>
    Private m_iPageCount As Integer '总页数
    ''' <summary>
    ''' 总页数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return m_iPageCount
        End Get
    End Property

    ''' <summary>
    ''' 1-based page shown now. It is -1 until AddRange shows the first page, and -1 again after
    ''' ClearRange.
    ''' </summary>
    Private m_iCurPage As Integer = -1 '跳转页号
    ''' <summary>
    ''' 当前页号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurPage() As Integer
        Get
            Return m_iCurPage
        End Get
    End Property
    ''' <summary>
    ''' 是否首页
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            Return m_iCurPage = 1
        End Get
    End Property
    ''' <summary>
    ''' 是否最后一页
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            ' GotoPage reads this only after it has stored the new page number.
            Return m_iCurPage = m_iPageCount
        End Get
    End Property

    Private m_iCellSep As Integer = 5 '水平间隔
    ''' <summary>
    ''' 水平间隔
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CellSep() As Integer
        Get
            Return m_iCellSep
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative spacing is ignored here, while CellVSep accepts any value.
            If Value > 0 Then
                m_iCellSep = Value
            End If
        End Set
    End Property

    Private m_iCellVSep As Integer = 5 '顶端间隔
    ''' <summary>
    ''' 顶端间隔
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CellVSep() As Integer
        Get
            Return m_iCellVSep
        End Get
        Set(ByVal Value As Integer)
            m_iCellVSep = Value
        End Set
    End Property

    ''' <summary>
    ''' Margin used by GetFitWidth on both sides and as the starting X of the column.
    ''' </summary>
    Private m_iCellHSep As Integer = 5 '左端间隔

    ''' <summary>
    ''' 单元宽度是否固定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FixWidth() As Boolean
        Get
            Return m_bFixWidth
        End Get
        Set(ByVal Value As Boolean)
            m_bFixWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' AddRange replaces this with the fit width unless FixWidth is set.
    ''' </summary>
    Private m_iCellWidth As Integer = 30 '单元宽度
    ''' <summary>
    ''' 单元宽
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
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

    ''' <summary>
    ''' 单元高度是否固定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FixHeight() As Boolean
        Get
            Return m_bFixHeight
        End Get
        Set(ByVal Value As Boolean)
            m_bFixHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' 单元合适宽对
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FitWidth() As Integer
        Get
            ' Worked out again on each read from the current panel width.
            Return GetFitWidth()
        End Get

    End Property
    ''' <summary>
    ''' AddRange replaces this with GetFitHeight unless FixHeight is set.
    ''' </summary>
    Private m_iCellHeight As Integer = 20 '单元高度
    ''' <summary>
    ''' 单元高
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                m_iCellHeight = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every cell in the order given to AddRange. Indices here are 0-based, while GotoPage and
    ''' ShowCell use 1-based positions and subtract 1.
    ''' </summary>
    Private m_aryCells As New ArrayList
    ''' <summary>
    ''' Top-left corner of the first cell, set by AddRange and read by ShowCell, so every page
    ''' starts at the same spot.
    ''' </summary>
    Private m_dblFirstCellX As Double
    Private m_dblFirstCellY As Double
    Private m_bMultiSelect As Boolean = True '是否多选
    ''' <summary>
    ''' 是否多选
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MultiSelect() As Boolean
        Get
            Return m_bMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            m_bMultiSelect = Value
        End Set
    End Property

    ''' <summary>
    ''' Modifier flags that SelControl reads to choose toggle or range selection. They are set by
    ''' the key handlers or through CtrlKey and ShiftKey.
    ''' </summary>
    Private m_bCtrl As Boolean = False '是否按下Ctrl键
    Private m_bShift As Boolean = False '是否按下Shift键
    ''' <summary>
    ''' 是否同时按下Ctrl键
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CtrlKey() As Boolean
        Get
            Return m_bCtrl
        End Get
        Set(ByVal iValue As Boolean)
            m_bCtrl = iValue
        End Set
    End Property

    ''' <summary>
    ''' 是否同时按下Shift键
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShiftKey() As Boolean
        Get
            Return m_bShift
        End Get
        Set(ByVal iValue As Boolean)
            m_bShift = iValue
        End Set
    End Property

    ''' <summary>
    ''' In multi-select mode only a plain click or the SelectedItem and SelectedIndex setters update
    ''' this; Ctrl and Shift clicks leave it as it was.
    ''' </summary>
    Private m_ctlSel As System.Windows.Forms.Control ' 最后选中项
    ''' <summary>
    ''' 取得最后选中项
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedItem() As System.Windows.Forms.Control
        Get
            Return m_ctlSel
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            ' A control not in Items is ignored; otherwise the whole selection is replaced by this
            ' one control.
            If m_aryCells.Contains(Value) Then
                UnSelControl()
                SetSelControlStyle(Value)
                m_arySels.Add(Value)
                m_ctlSel = Value
            End If
        End Set
    End Property

    Private m_arySels As New ArrayList ' 选中项集合
    ''' <summary>
    ''' 选中项集合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedItems() As ArrayList
        Get
            ' In single-select mode SelControl never fills m_arySels, so on the first read the
            ' last selected control is added here to keep the list from being empty.
            If (m_arySels.Count = 0) And (Not m_ctlSel Is Nothing) Then
                m_arySels.Add(m_ctlSel)
            End If
            Return m_arySels
        End Get
        Set(ByVal Value As ArrayList)
            ' Replaces the whole selection. Entries not among Items are skipped, and m_ctlSel is
            ' left unchanged.
            If Not m_aryCells Is Nothing Then
                UnSelControl()

                Dim obj As Object
                For Each obj In Value
                    If m_aryCells.Contains(obj) Then
                        SetSelControlStyle(obj)
                        m_arySels.Add(obj)
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' 取最后选中项索引
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedIndex() As Integer
        Get
            ' The index is into the whole Items list, not relative to the current page.
            If Not m_ctlSel Is Nothing AndAlso Not m_aryCells Is Nothing Then
                Return m_aryCells.IndexOf(m_ctlSel)
            Else
                Return -1
            End If
        End Get
        Set(ByVal Value As Integer)
            If Not m_aryCells Is Nothing Then
                ' An out-of-range value leaves the current selection untouched.
                If Value < m_aryCells.Count AndAlso Value >= 0 Then
                    UnSelControl()

                    SetSelControlStyle(m_aryCells.Item(Value))
                    m_arySels.Add(m_aryCells(Value))
                    m_ctlSel = m_aryCells(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' 取选中项索引集
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedIndexs() As Integer()
        Get
            ' Indices come out in the order the controls were selected, not sorted. This array is
            ' also the payload of a drag.
            If m_bMultiSelect OrElse m_ctlSel Is Nothing Then
                Dim arylst As New ArrayList
                Dim obj As Object
                For Each obj In m_arySels
                    arylst.Add(Me.m_aryCells.IndexOf(obj))
                Next
                arylst.TrimToSize()
                ' With a count of 0 the upper bound is -1, which gives an empty array rather than
                ' Nothing.
                Dim aryVal(arylst.Count - 1) As Integer
                arylst.CopyTo(aryVal)

                Return aryVal
            ElseIf Not m_ctlSel Is Nothing Then
                Dim aryReturn(0) As Integer
                aryReturn(0) = Me.m_aryCells.IndexOf(m_ctlSel)
                Return aryReturn
            Else
                Return Nothing
            End If
        End Get

        Set(ByVal Value As Integer())
            If Not m_aryCells Is Nothing Then
                UnSelControl()
                Dim iIndex As Integer

                For Each iIndex In Value

                    ' Invalid indices are skipped without notice, and the rest are selected.
                    If iIndex < m_aryCells.Count AndAlso iIndex >= 0 Then
                        SetSelControlStyle(m_aryCells(iIndex))
                        m_arySels.Add(m_aryCells(iIndex))
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' 取容器集合
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Items() As ArrayList
        Get
            ' The live list is returned. m_iCount and the page count are recomputed only by
            ' AddRange.
            Return m_aryCells
        End Get
    End Property
#End Region

#Region "方法"
    Public ReadOnly Property CellsCount() As Integer
        Get
            Return m_aryCells.Count
        End Get


    End Property
    Private m_bAllowDrag As Boolean = False
    Public Property AllowDrag() As Boolean
        Get
            Return m_bAllowDrag
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDrag = Value
        End Set
    End Property

    ''' <summary>
    ''' Each Cell event passes the cell as sender and this panel as parentcontrol.
    ''' </summary>
    Public Event CellDoubleClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)
    Public Event CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)

    Public Event CellMouseEnter(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)

    Public Event CellMouseLeave(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.EventArgs)

    Public Event CellMouseDown(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellMouseMove(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellMouseUp(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    ''' <summary>
    ''' ShowCell calls this for each PictureBox cell on the shown page. It is empty here, so a
    ''' derived class can decorate the cell.
    ''' </summary>
    Protected Overridable Sub SetFlag(ByVal pBox As System.Windows.Forms.PictureBox)
    End Sub

    ''' <summary>
    ''' The base class calls these to restyle cells, and keeps the selection lists itself.
    ''' </summary>
    Protected MustOverride Sub SetSelControlStyle(ByRef ctl As System.Windows.Forms.Control) '设置选择形式
    Protected MustOverride Sub SetUnSelControlStyle(ByRef ctl As System.Windows.Forms.Control) '设置单击形式

    ''' <summary>
    ''' Restyles every selected control as unselected and empties the list, but leaves m_ctlSel set.
    ''' </summary>
    Private Sub UnSelControl() '取消以前的选中
        Dim obj As Object
        For Each obj In m_arySels
            SetUnSelControlStyle(obj)
        Next
        m_arySels.Clear()
    End Sub

    ''' <summary>
    ''' 选中某一个单元
    ''' </summary>
    ''' <param name="ctl">单元</param>
    ''' <remarks></remarks>
    Private Sub SelControl(ByVal ctl As System.Windows.Forms.Control)
        ' Multi-select: Ctrl toggles one cell, Shift selects a contiguous range, and a plain click
        ' selects one cell alone.
        If m_bMultiSelect Then
            If CtrlKey Then
                If m_arySels.Contains(ctl) Then
                    SetUnSelControlStyle(ctl)
                    m_arySels.Remove(ctl)
                Else
                    SetSelControlStyle(ctl)
                    m_arySels.Add(ctl)
                End If
            ElseIf ShiftKey Then
                If m_arySels.Count = 0 Then
                    SetSelControlStyle(ctl)
                    m_arySels.Add(ctl)
                Else
                    ' The range anchor is the first entry in m_arySels. Example: with {7}
                    ' selected, a Shift-click on index 3 gives min 3 and max 7, so cells 3 to 7
                    ' are selected. Cell 3, added first, becomes the next anchor.
                    Dim iPreIndex = m_aryCells.IndexOf(m_arySels(0))
                    Dim iPreCurIndex = m_aryCells.IndexOf(ctl)
                    Dim iStartIndex = Math.Min(iPreIndex, iPreCurIndex)
                    Dim iEndIndex = Math.Max(iPreIndex, iPreCurIndex)
                    UnSelControl()
                    Dim i As Integer
                    For i = iStartIndex To iEndIndex
                        SetSelControlStyle(m_aryCells(i))
                        m_arySels.Add(m_aryCells(i))
                    Next
                End If
            Else
                UnSelControl()
                SetSelControlStyle(ctl)
                m_arySels.Add(ctl)
                m_ctlSel = ctl
            End If
        Else
            ' Single-select keeps only m_ctlSel. Styles change only when a different cell is
            ' chosen, so clicking the current cell changes nothing.
            If Not m_ctlSel Is Nothing Then
                If m_ctlSel IsNot ctl Then
                    SetUnSelControlStyle(m_ctlSel)
                    SetSelControlStyle(ctl)
                End If
            Else
                SetSelControlStyle(ctl)
            End If
            m_ctlSel = ctl
        End If

    End Sub

    ''' <summary>
    ''' ShowCell attaches these forwarders to each cell it shows.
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

    ''' <summary>
    ''' A drag starts only once the mouse leaves this box; Rectangle.Empty means no drag is pending.
    ''' </summary>
    Private m_pDragBoxFromMouseDown As System.Drawing.Rectangle
    ''' <summary>
    ''' Working-area origin captured when a drag starts, for OnQueryContinueDrag.
    ''' </summary>
    Private m_pScreenOffset As System.Drawing.Point
    ''' <summary>
    ''' Move cursor cached by OnGiveFeedback after its first successful load.
    ''' </summary>
    Private m_curMove As System.Windows.Forms.Cursor
    ''' <summary>
    ''' Client point of the last insertion line drawn; Point.Empty when no line is on screen.
    ''' </summary>
    Private m_pLastPoint As System.Drawing.Point
    ''' <summary>
    ''' Page-relative gap slot under the mouse during a drag, or -1.
    ''' </summary>
    Private m_iDragPos As Integer = -1
    Protected Sub FCCellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.m_bAllowDrag Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' A drag needs a non-empty press box and a mouse that has moved outside it, so
                ' small jitters during a click stay clicks.
                If (Not m_pDragBoxFromMouseDown = System.Drawing.Rectangle.Empty) AndAlso (Not m_pDragBoxFromMouseDown.Contains(e.X, e.Y)) Then
                    m_pLastPoint = New Point
                    m_iDragPos = -1
                    ' OnQueryContinueDrag subtracts this offset before comparing the mouse with
                    ' the form's desktop bounds.
                    m_pScreenOffset = System.Windows.Forms.SystemInformation.WorkingArea.Location

                    ' DoDragDrop runs the drag loop and returns only when the drag ends. The
                    ' payload is Integer(), the type OnDragOver and OnDragDrop look for.
                    Dim dropEffect As DragDropEffects = Me.DoDragDrop(Me.SelectedIndexs, DragDropEffects.All)
                End If
            End If
        End If
        RaiseEvent CellMouseMove(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_bAllowDrag Then
            ' Resetting the box stops a later move without a new press from starting another drag.
            m_pDragBoxFromMouseDown = Rectangle.Empty
            ClearLine()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
        RaiseEvent CellMouseUp(sender, Me, e)
    End Sub

    Private Function GetFitHeight(ByVal iCount As Integer) As Integer
        ' Splits the height left after the top and bottom margins and the gaps between cells
        ' evenly. Example: Height 200, margins 5, gap 5 and 5 cells gives (200 - 10 - 20) / 5 =
        ' 34.
        Return Math.Floor((Me.Height - m_iCellVSep * 2 - (iCount - 1) * m_iCellSep) / iCount)
    End Function

    Private Function GetFitWidth() As Integer
        Dim iReturn As Integer = 0
        If m_bPageShow Then
            ' Example: Width 100 and margin 5 give 90 with paging, and 75 without, because 15
            ' pixels are kept for the vertical scroll bar.
            iReturn = Me.Width - m_iCellHSep * 2
        Else
            iReturn = Me.Width - m_iCellHSep * 2 - 15 ' 滚动条宽
        End If
        Return iReturn
    End Function

    Private Function GetFitPerPageCount() As Integer
        ' Counts how many fixed-height cells fit. The extra gap in the numerator accounts for n
        ' cells needing only n - 1 gaps. Example: Height 200, margins 5, gap 5 and cell height 20
        ' give (200 - 10 + 5) / 25 = 7.8, floored to 7.
        Return Math.Floor((Me.Height - 2 * m_iCellVSep + m_iCellSep) / (m_iCellHeight + m_iCellSep))
    End Function

    Private Function GetPageCount() As Integer
        ' "/" divides as Double, so the ceiling counts a partial last page: 12 cells at 5 per page
        ' gives 2.4, rounded up to 3.
        Return Math.Ceiling(m_iCount / m_iPerPageCount)
    End Function

    ''' <summary>
    ''' Removes the shown controls and forgets every cell and the selection, returning the paging
    ''' state to what it is before any AddRange.
    ''' </summary>
    Public Sub ClearRange()
        Me.Controls.Clear()
        m_aryCells.Clear()
        m_arySels.Clear()
        m_ctlSel = Nothing
        m_iCount = 0
        m_iPageCount = 0
        m_iCurPage = -1
    End Sub

    Public Sub AddRange(ByVal pCells() As System.Windows.Forms.Control)
        ' An empty array returns early and leaves the previous cells and layout in place.
        If pCells.Length = 0 Then
            Return
        End If
        m_iCount = pCells.Length
        m_aryCells.Clear()
        m_aryCells.AddRange(pCells)
        Dim xSep As Double '水平始位置
        Dim ySep As Double '垂直始位置
        xSep = Double.Epsilon
        ' The fixed-height branch never assigns ySep, so those cells start at the top:
        ' Double.Epsilon rounds to 0 when it is converted into a Point.
        ySep = Double.Epsilon
        If m_bPageShow Then '存在分页时
            Me.AutoScroll = False
            m_iPageCount = GetPageCount()
        Else
            Me.AutoScroll = True
            ' Without paging every cell lands on one page, and AutoScroll lets the panel scroll to
            ' cells below the bottom edge.
            m_iPerPageCount = m_iCount
            m_iPageCount = 1
        End If
        If Not m_bFixWidth Then
            m_iCellWidth = GetFitWidth()
            xSep = m_iCellHSep
        Else
            xSep = m_iCellHSep
            ' A zero or negative left margin switches the cell to the fit width and centres it.
            If xSep < Double.Epsilon Then
                m_iCellWidth = GetFitWidth()
                xSep = (Me.Width - m_iCellWidth) / 2
            End If
        End If
        If Not m_bFixHeight Then
            ' Height is fitted to the per-page count. When paging is off that is the total count,
            ' so all cells then share the panel height.
            m_iCellHeight = GetFitHeight(m_iPerPageCount)
            ySep = m_iCellVSep
        Else
            If m_bPageShow Then
                If Not m_bFixPerPageCount Then
                    ' Per-page count comes from the panel height, clamped at 1 so a panel shorter
                    ' than one cell still shows a page. The page count is then worked out again
                    ' with it.
                    m_iPerPageCount = GetFitPerPageCount()
                    If m_iPerPageCount < 1 Then m_iPerPageCount = 1
                    m_iPageCount = GetPageCount()
                    xSep = (Me.Width - m_iCellWidth) / 2
                Else
                    ' Centres a run of m_iPerPageCount cells and gaps across the width. When that
                    ' leaves no positive margin, the cell width falls back to the fit width at the
                    ' left margin.
                    xSep = (Me.Width - m_iPerPageCount * m_iCellWidth - (m_iPerPageCount - 1) * m_iCellSep) / 2
                    If xSep < Double.Epsilon Then
                        If m_bFixPerPageCount Then
                            m_iCellWidth = GetFitWidth()
                            xSep = m_iCellHSep
                        End If
                    End If
                End If
            Else
                xSep = m_iCellHSep
            End If
        End If
        m_dblFirstCellX = xSep '第一个单元起始
        m_dblFirstCellY = ySep
        m_iCurPage = 1
        ' Shows page 1 using the page count computed above.
        GotoFirstPage()
    End Sub
    ''' <summary>
    ''' iStartIndex and iEndIndex are 1-based and inclusive. Cells stack downward from
    ''' m_dblFirstCellY, all at the same X.
    ''' </summary>
    Private Function ShowCell(ByVal iStartIndex As Integer, ByVal iEndIndex As Integer) As Boolean
        ' Clearing first takes the previous page's cells off the panel; they stay in m_aryCells.
        Me.Controls.Clear()
        Dim iTempX As Double = m_dblFirstCellX
        Dim iTempY As Double = m_dblFirstCellY
        Dim i As Integer '行数
        Dim ctl As System.Windows.Forms.Control = Nothing
        Dim preCtl As System.Windows.Forms.Control = Nothing
        Dim listControl As New List(Of System.Windows.Forms.Control)
        m_aryBlankRec.Clear()
        i = 0
        For j As Integer = iStartIndex To iEndIndex
            ' Y of the i-th cell on the page. Example: start Y 5, height 20 and gap 5 put the
            ' third cell at 5 + 25 * 2 = 55.
            iTempY = m_dblFirstCellY + (m_iCellHeight + m_iCellSep) * (i)
            i = i + 1
            ctl = m_aryCells(j - 1)
            With ctl
                .Location = New System.Drawing.Point(iTempX, iTempY)
                .Size = New System.Drawing.Size(m_iCellWidth, m_iCellHeight)
            End With
            With ctl
                ' Removing before adding keeps each handler attached once, even when a cell is
                ' shown again on a later visit to its page. RemoveHandler on a handler that is not
                ' attached does nothing.
                RemoveHandler .Click, AddressOf FCCellClick
                RemoveHandler .DoubleClick, AddressOf FCCellDoubleClick
                RemoveHandler .MouseDown, AddressOf FCCellMouseDown
                RemoveHandler .MouseMove, AddressOf FCCellMouseMove
                RemoveHandler .MouseUp, AddressOf FCCellMouseUp
                AddHandler .Click, AddressOf FCCellClick
                AddHandler .DoubleClick, AddressOf FCCellDoubleClick
                AddHandler .MouseDown, AddressOf FCCellMouseDown
                AddHandler .MouseMove, AddressOf FCCellMouseMove
                AddHandler .MouseUp, AddressOf FCCellMouseUp
            End With
            If TypeOf ctl Is System.Windows.Forms.PictureBox Then
                SetFlag(DirectCast(ctl, System.Windows.Forms.PictureBox))
            End If
            listControl.Add(ctl)
            ' Gap rectangle k is the slot before the k-th shown cell, counted from 0 on this page.
            ' Entry 0 runs from the left edge to the first cell's X. Later entries run from the
            ' previous cell's right edge to the current cell's X.
            If j = iStartIndex Then
                m_aryBlankRec.Add(New Rectangle(0, 0, ctl.Location.X, Me.Height))
            Else
                preCtl = m_aryCells(j - 1 - 1)
                m_aryBlankRec.Add(New Rectangle(preCtl.Location.X + preCtl.Width, 0, ctl.Location.X - preCtl.Location.X - preCtl.Width, Me.Height))
            End If
        Next
        UICommon.CtrlFun.AddControls(Me, listControl.ToArray())
        ' Added after the loop, so the last slot index equals the number of cells shown.
        m_aryBlankRec.Add(New Rectangle(ctl.Location.X + ctl.Width, 0, Me.Width - ctl.Location.X, Me.Height))
        Return True
    End Function

    Public Function GotoPage(ByVal iPageNum As Integer) As Boolean
        ' Valid pages are 1 to PageCount. With no cells PageCount is 0, so every call fails here.
        If iPageNum > m_iPageCount OrElse iPageNum <= 0 Then
            m_strLastError = "页号超出总页数范围!"
            Return False
        End If
        ' Stored before IsLastPage is read, because IsLastPage compares this field.
        m_iCurPage = iPageNum
        Dim iStartIndex As Integer '起始索引（包含）
        Dim iEndIndex As Integer '终止索引（包含）
        ' Example: 12 cells at 5 per page give 6 to 10 for page 2. Page 3 is the last, so it gives
        ' 11 to 12.
        iStartIndex = (iPageNum - 1) * m_iPerPageCount + 1
        iEndIndex = 0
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

    Public Function GotoNextPage() As Boolean
        ' Moving past either end fails in GotoPage and sets LastError, leaving the current page as
        ' it was.
        Return GotoPage(m_iCurPage + 1)
    End Function

    Public Function GotoPrePage() As Boolean
        Return GotoPage(m_iCurPage - 1)

    End Function

    Public MustOverride Sub RefreshCell(ByVal index As Integer)

    Private Sub SizeChange()
        If Not m_aryCells Is Nothing Then
            ' Copied into an array because AddRange clears m_aryCells before refilling it from its
            ' argument. With no cells the array is empty and AddRange returns at once.
            Dim ctls(m_aryCells.Count - 1) As System.Windows.Forms.Control
            m_aryCells.CopyTo(ctls)
            If m_bPageShow Then '存在分页时
                ' Running AddRange again redoes the layout and returns to page 1. With a fixed
                ' per-page count nothing is redone.
                If Not m_bFixPerPageCount Then
                    AddRange(ctls)
                End If
            Else
                If Not m_bFixWidth Then
                    UICommon.CtrlFun.AddControls(Me, ctls)
                End If
            End If
        End If

    End Sub

    Private Sub CtlKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Records the modifier state. Key up clears both flags, whichever key was released.
        m_bCtrl = e.Control
        m_bShift = e.Shift
    End Sub

    Private Sub CtlKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        m_bCtrl = False
        m_bShift = False
    End Sub


    Private Sub CtrlNavigationV_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        SizeChange()
    End Sub
#Region "Drag drop"

    ''' <summary>
    ''' OnDragDrop leaves this value in place, so DragDrop handlers can read the chosen slot.
    ''' </summary>
    Public ReadOnly Property DragPos() As Integer
        Get
            Return m_iDragPos
        End Get
    End Property


    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        ' Only the Integer() payload started by FCCellMouseMove is handled; other data goes
        ' straight to the base class.
        If e.Data.GetDataPresent(GetType(Integer())) Then
            e.Effect = DragDropEffects.Move
            Dim p As Point = Me.PointToClient(System.Windows.Forms.Control.MousePosition)
            Dim iBlank As Integer = BlankContainPoint(p)
            Dim iSel As Integer = SelectedIndex
            ' Turns SelectedIndex into a 0-based position on the current page. Example: index 7
            ' with 5 per page on page 2 gives 2.
            If iSel >= 0 Then iSel -= (m_iCurPage - 1) * m_iPerPageCount
            ' Slots iSel and iSel + 1 are the gaps just before and after the selected cell. A drop
            ' there would not move it, so no line is shown: iSel 2 suppresses slots 2 and 3.
            If iBlank <> -1 AndAlso (iBlank < iSel OrElse iBlank > iSel + 1) Then
                Dim bDraw As Boolean = True
                ' If the mouse has not moved since the last draw, the line is not redrawn;
                ' otherwise the old line is erased first.
                If Not m_pLastPoint.IsEmpty Then
                    If m_pLastPoint <> p Then
                        ClearLine()
                    Else
                        bDraw = False
                    End If
                End If
                If bDraw Then
                    DrawLine(p)
                End If
                m_pLastPoint = p
                m_iDragPos = iBlank
            Else
                ClearLine()
                m_pLastPoint = Point.Empty
                m_iDragPos = -1
            End If
        End If
        MyBase.OnDragOver(e)
    End Sub


    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(GetType(Integer())) Then
            ' Only the line is erased; m_iDragPos is kept for DragDrop handlers.
            ClearLine()
        End If
        MyBase.OnDragDrop(e)
    End Sub

    Protected Overrides Sub OnGiveFeedback(ByVal gfbevent As System.Windows.Forms.GiveFeedbackEventArgs)
        If Me.m_bAllowDrag Then
            ' While dragging is allowed, this takes over the cursor: a custom cursor for Move, and
            ' No for any other effect.
            gfbevent.UseDefaultCursors = False
            Dim myCursor As System.Windows.Forms.Cursor = Cursors.No
            If (gfbevent.Effect = DragDropEffects.Move) Then
                Try
                    ' Loaded once from a path relative to the current directory and cached. If
                    ' loading throws, SizeAll is used and the load is tried again on the next
                    ' feedback.
                    If m_curMove Is Nothing Then m_curMove = New Cursor("3dwarro.cur")
                    myCursor = m_curMove
                Catch ex As Exception
                    myCursor = Cursors.SizeAll
                End Try
            End If
            System.Windows.Forms.Cursor.Current = myCursor
        Else
            MyBase.OnGiveFeedback(gfbevent)
        End If

    End Sub

    Protected Overrides Sub OnQueryContinueDrag(ByVal qcdevent As System.Windows.Forms.QueryContinueDragEventArgs)
        If Me.m_bAllowDrag Then
            Dim parentForm As Form = Me.FindForm()

            ' DesktopBounds is measured from the working area, so the screen mouse position is
            ' shifted by the working-area origin before it is compared. Leaving the form cancels
            ' the drag.
            If System.Windows.Forms.Control.MousePosition.X - m_pScreenOffset.X < parentForm.DesktopBounds.Left OrElse _
               System.Windows.Forms.Control.MousePosition.X - m_pScreenOffset.X > parentForm.DesktopBounds.Right OrElse _
               System.Windows.Forms.Control.MousePosition.Y - m_pScreenOffset.Y < parentForm.DesktopBounds.Top OrElse _
               System.Windows.Forms.Control.MousePosition.Y - m_pScreenOffset.Y > parentForm.DesktopBounds.Bottom Then

                qcdevent.Action = DragAction.Cancel
                ClearLine()
            End If
        Else

            MyBase.OnQueryContinueDrag(qcdevent)
        End If

    End Sub
#End Region

    Private m_aryBlankRec As New ArrayList
    ''' <summary>
    ''' Returns the index of the first gap rectangle that holds the client point, or -1 when none
    ''' does.
    ''' </summary>
    Public Function BlankContainPoint(ByVal p As Point) As Integer
        Dim rec As New System.Drawing.Rectangle
        For i As Integer = 0 To m_aryBlankRec.Count - 1
            rec = CType(m_aryBlankRec(i), System.Drawing.Rectangle)
            If rec.Contains(p) Then
                Return i
            End If
        Next
        Return -1
    End Function


    Private Sub ClearLine()
        ' Erases by drawing a line in the background colour at the last position. It does nothing
        ' when no line is recorded, and it does not reset m_pLastPoint itself.
        If Not m_pLastPoint.IsEmpty Then
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(Me.Handle)
            Dim penBack As New Pen(Me.BackColor)
            g.DrawLine(penBack, m_pLastPoint.X, 0, m_pLastPoint.X, Me.Height)
            penBack.Dispose()
            g.Dispose()
        End If
    End Sub

    Private Sub DrawLine(ByVal p As System.Drawing.Point)
        ' Draws straight on the window handle rather than in Paint, so ClearLine has to redraw at
        ' the same X to remove it.
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(Me.Handle)
        g.DrawLine(System.Drawing.Pens.Red, p.X, 0, p.X, Me.Height)
        g.Dispose()
    End Sub

#End Region


End Class
