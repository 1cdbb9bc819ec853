' Builds a panel of clickable FCCell controls laid out as a grid: a header row, a first column and
' a scrolling body, and it tracks which cells are selected. CreateGrid checks Rows, Cols and
' RowSplitByFirstRow against each other. It then has SetFloorCellProperty turn the per-row cell
' counts and the control's width into line counts and widths. From those it places the corner
' cell, the header cells, the first-column cells and the body cells (through AddCellRooms) inside
' nested SplitContainers. Every cell is kept in m_aryLabs, which all lookups scan; SetCellsColor
' fills the selection list and the UnSelect methods empty it. Only the body pane scrolls, and its
' Scroll, SizeChanged and MouseWheel handlers shift the header and first-column panels so they
' stay lined up with it.
Imports UICommon

Public Class FCGrid
    Inherits Panel
    '表格行数;
    Private m_iRows As Integer = 1
    '是否按第一行平分;
    Private m_bRowSplitByFirstRow() As Boolean
    '每列信息;
    Private m_iCols(,) As Integer
    '单元格集合;
    Private m_aryLabs As New ArrayList
    '第一行每列的间隔;
    Private m_iFirstRowColSep As Integer = 2
    '每个小格之间的水平距离;
    Private m_iCellSep As Integer = 2
    '每个行之间的垂直距离;
    Private m_iRowSep As Integer = 2
    '每个小格最小的宽度;
    Private m_iMinCellWidth As Integer = 20
    '第一列的宽度;
    Private m_iFirstCellWidth As Integer = 15
    '第一行的高度;
    Private m_iFirstCellHeight As Integer = 15
    '第一行的列数;
    Private m_iFirstRowColNum As Integer = 1
    '是否显示第一行;
    Private m_bShowFirstRow As Boolean = True
    '是否显示第一行最后一列;
    Private m_bShowFirstRowLastCol As Boolean = True
    '所有Cell组成的Panel的宽度减数;
    Private m_iWidthMinus As Integer = 10
    '所有Cell组成的Panel的高度减数;
    Private m_iHeightMinus As Integer = 5
    ' 单元格的高度;
    Private m_iCellHeight As Integer = 0

    '最后选择的Cell;
    Private m_aryLastSelCells As New ArrayList
    '单元格所在的面板;
    Private m_pnlCellIn As Panel
    '楼层所在的面板;
    Private m_pnlFloorIn As Panel
    '房间所在的面板;
    Private m_pnlRoomIn As Panel

    Private m_strLastError As String

    ''' <summary>
    ''' The border is removed and double buffering is turned on to cut flicker while the many cell
    ''' controls repaint.
    ''' </summary>
    Public Sub New()
        Me.BorderStyle = Windows.Forms.BorderStyle.None
        Me.DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Holds the message of the last failed CreateGrid check or of the exception caught while
    ''' computing the layout; a later successful build does not clear it.
    ''' </summary>
    Public ReadOnly Property LastError() As String
        Get
            Return Me.m_strLastError
        End Get
    End Property

    Public Property Rows() As Integer
        Get
            Return m_iRows
        End Get
        Set(ByVal value As Integer)
            m_iRows = value
        End Set
    End Property

    ''' <summary>
    ''' Element (r, c) is the number of body cells in grid row r + 2 under header column c + 2;
    ''' CreateGrid requires the first dimension to equal Rows and the second to equal
    ''' FirstRowColNum.
    ''' </summary>
    Public Property Cols() As Integer(,)
        Get
            Return m_iCols
        End Get
        Set(ByVal value As Integer(,))
            m_iCols = value
        End Set
    End Property

    ''' <summary>
    ''' 取得设置单元格高度;
    ''' </summary>
    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal value As Integer)
            m_iCellHeight = value
        End Set
    End Property


    Public Property FirstCellWidth() As Integer
        Get
            Return m_iFirstCellWidth
        End Get
        Set(ByVal value As Integer)
            m_iFirstCellWidth = value
        End Set
    End Property

    Public Property FirstCellHeight() As Integer
        Get
            Return m_iFirstCellHeight
        End Get
        Set(ByVal value As Integer)
            m_iFirstCellHeight = value
        End Set
    End Property


    Public Property FirstRowColNum() As Integer
        Get
            Return m_iFirstRowColNum
        End Get
        Set(ByVal value As Integer)
            m_iFirstRowColNum = value
        End Set
    End Property

    ''' <summary>
    ''' Read only while header cells are built: False gives them zero height, but the header strip
    ''' keeps FirstCellHeight because the outer splitter is set from that value.
    ''' </summary>
    Public Property ShowFirstRow() As Boolean
        Get
            Return m_bShowFirstRow
        End Get
        Set(ByVal value As Boolean)
            m_bShowFirstRow = value
        End Set
    End Property

    ''' <summary>
    ''' When False, the last header cell is created but hidden, and SetFloorCellProperty leaves that
    ''' column out of the width split, so cells counted under it in Cols go to the row's free block
    ''' instead.
    ''' </summary>
    Public Property ShowFirstRowLastCol() As Boolean
        Get
            Return m_bShowFirstRowLastCol
        End Get
        Set(ByVal value As Boolean)
            m_bShowFirstRowLastCol = value
        End Set
    End Property


    ''' <summary>
    ''' Subtracted from the control's Width, together with FirstCellWidth and one header gap, to get
    ''' the width that one line of body cells may use.
    ''' </summary>
    Public Property WidthMinus() As Integer
        Get
            Return m_iWidthMinus
        End Get
        Set(ByVal value As Integer)
            m_iWidthMinus = value
        End Set
    End Property

    Public Property HeightMinus() As Integer
        Get
            Return m_iHeightMinus
        End Get
        Set(ByVal value As Integer)
            m_iHeightMinus = value
        End Set
    End Property

    ''' <summary>
    ''' One flag per grid row. True lays the row's cells out under the header columns they are
    ''' counted in. False puts them in one block spanning the full width, sized from the count in
    ''' the row's highest nonzero column.
    ''' </summary>
    Public Property RowSplitByFirstRow() As Boolean()
        Get
            Return m_bRowSplitByFirstRow
        End Get
        Set(ByVal value As Boolean())
            m_bRowSplitByFirstRow = value
        End Set
    End Property

    ''' <summary>
    ''' Lower bound on a slot width; also sets how many cells fit across one line (available width
    ''' divided by MinCellWidth plus the cell gap).
    ''' </summary>
    Public Property MinCellWidth() As Integer
        Get
            Return m_iMinCellWidth
        End Get
        Set(ByVal value As Integer)
            m_iMinCellWidth = value
        End Set
    End Property


    ''' <summary>
    ''' The live list of every cell in creation order: corner, header row, first column, then body
    ''' cells row by row; GetCell and the other lookups scan it.
    ''' </summary>
    Public ReadOnly Property CellCollection() As ArrayList
        Get
            Return Me.m_aryLabs
        End Get
    End Property

    ''' <summary>
    ''' Number of cells in the selection list that SetCellsColor fills and the UnSelect methods
    ''' empty.
    ''' </summary>
    Public ReadOnly Property SelectionCount() As Integer
        Get
            If Me.m_aryLastSelCells Is Nothing Then
                Return 0
            Else
                Return Me.m_aryLastSelCells.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is an equality test, so it is True only when Ctrl is the sole modifier held; Ctrl+Shift
    ''' gives False here and in ShiftKey and AltKey.
    ''' </summary>
    Public ReadOnly Property CtrlKey() As Boolean
        Get
            Return (Control.ModifierKeys = Keys.Control)
        End Get
    End Property

    Public ReadOnly Property ShiftKey() As Boolean
        Get
            Return (Control.ModifierKeys = Keys.Shift)
        End Get
    End Property

    Private m_bIsMultiSelectionMode As Boolean = False
    Public Property IsMultiSelectionMode() As Boolean
        Get
            Return m_bIsMultiSelectionMode
        End Get
        Set(ByVal value As Boolean)
            m_bIsMultiSelectionMode = value
        End Set
    End Property

    ''' <summary>
    ''' 取得是否按AltKey
    ''' </summary>
    Public ReadOnly Property AltKey() As Boolean
        Get
            Return (Control.ModifierKeys = Keys.Alt)
        End Get
    End Property

    ''' <summary>
    ''' Corner cell at row 1, column 1; like the other lookup properties it returns Nothing until
    ''' CreateGrid has run.
    ''' </summary>
    Public ReadOnly Property ZeroCell() As FCCell
        Get
            Return Me.GetCell(1, 1)
        End Get
    End Property

    ''' <summary>
    ''' Default property, so grid(iRow) returns the first-column cell of that row; body rows start
    ''' at 2 because row 1 is the header.
    ''' </summary>
    Default Public ReadOnly Property FirstColCell(ByVal iRow As Integer) As FCCell
        Get
            Return Me.GetCell(iRow, 1)
        End Get
    End Property


    ''' <summary>
    ''' Header cells sit at columns 2 to FirstRowColNum + 1; column 1 is the corner.
    ''' </summary>
    Public ReadOnly Property FirstRowCell(ByVal iCol As Integer) As FCCell
        Get
            Return Me.GetCell(1, iCol)
        End Get
    End Property

    Public ReadOnly Property RoomPanel() As Panel
        Get
            Return m_pnlRoomIn
        End Get
    End Property

    ''' <summary>
    ''' When False, SetFloorCellProperty neither scales header columns to fit the width nor wraps a
    ''' column's cells onto extra lines: each split row takes one line, and each column holds its
    ''' full count on it.
    ''' </summary>
    Private m_bMultiRows As Boolean = True
    ''' <summary>
    ''' 取得或设置是否多行显示(默认 True;不显示iFloorCellHeight)
    ''' </summary>
    Public Property MultiRows() As Boolean
        Get
            Return m_bMultiRows
        End Get
        Set(ByVal value As Boolean)
            m_bMultiRows = value
        End Set
    End Property

    ''' <summary>
    ''' Each delegate is attached to a cell when the cell is created, so these fields have to be
    ''' assigned before CreateGrid; changing them afterwards does not reach existing cells.
    ''' </summary>
    Public CellDoubleClick As EventHandler
    Public CellClick As EventHandler
    Public CellMouseEnter As EventHandler
    Public CellMouseLeave As EventHandler
    Public CellMouseUp As MouseEventHandler
    Public CellSelectChanged As EventHandler

#Region "scroll & mousewheel set cell"
    '设置单元格节点的坐标,并自动滚动;
    Private Sub SetCellPanel(ByVal pPoint As Point)
        ' The header panel sits in a non-scrolling pane, so it follows the body horizontally by
        ' getting a negative X equal to the body's horizontal offset.
        If m_pnlCellIn IsNot Nothing Then
            m_pnlCellIn.Location = pPoint
        End If
    End Sub

    '设置单元格节点的坐标,并自动滚动;
    Private Sub SetFloorPanel(ByVal pPoint As Point)
        ' The first-column panel follows the body vertically in the same way, through a negative
        ' Y.
        If m_pnlFloorIn IsNot Nothing Then
            m_pnlFloorIn.Location = pPoint
        End If
    End Sub

    '设置单元格节点的坐标,并自动滚动;
    Private Sub SetRoomPanel(ByVal pPoint As Point)
        If m_pnlRoomIn IsNot Nothing Then
            m_pnlRoomIn.Location = pPoint
        End If
    End Sub

    ''' <summary>
    ''' Handler for the body pane's Scroll event; it forwards the new value and direction to the
    ''' public overload.
    ''' </summary>
    Private Sub pnlScroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        pnlScroll(e.NewValue, e.ScrollOrientation)
    End Sub

    ''' <summary>
    ''' Public so callers can resync after scrolling the body themselves. Horizontal values move
    ''' only the header panel, and vertical values move only the first-column panel, because each of
    ''' them follows one axis. For example, a horizontal value of 40 puts the header panel at (-40,
    ''' 0).
    ''' </summary>
    Public Sub pnlScroll(ByVal iValue As Integer, ByVal pScrollOrientation As System.Windows.Forms.ScrollOrientation)
        Dim iPoint As New Point
        Select Case pScrollOrientation
            Case ScrollOrientation.HorizontalScroll
                iPoint = New Point(-iValue, 0)
                SetCellPanel(iPoint)
            Case ScrollOrientation.VerticalScroll
                iPoint = New Point(0, -iValue)
                SetFloorPanel(iPoint)
        End Select
    End Sub

    ''' <summary>
    ''' A resize can show, hide or shift the body's scroll bars, so both panels are realigned from
    ''' the current values and returned to 0 when a bar is no longer visible.
    ''' </summary>
    Private Sub pnlSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_pnlRoomIn IsNot Nothing Then
            Dim pPoint As New Point
            If (m_pnlRoomIn.HorizontalScroll.Visible) Then
                pPoint = New Point(-m_pnlRoomIn.HorizontalScroll.Value, 0)
                SetCellPanel(pPoint)
            Else
                SetCellPanel(New Point(0, 0))
            End If
            If (m_pnlRoomIn.VerticalScroll.Visible) Then
                pPoint = New Point(0, -m_pnlRoomIn.VerticalScroll.Value)
                SetFloorPanel(pPoint)
            Else
                SetFloorPanel(New Point(0, 0))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wheel scrolling is synced only vertically and only when no mouse button is held; it passes
    ''' on the body's current VerticalScroll.Value.
    ''' </summary>
    Private Sub pnlMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.None Then
            If m_pnlRoomIn.VerticalScroll.Visible Then
                Dim iValue As Integer = m_pnlRoomIn.VerticalScroll.Value
                pnlScroll(iValue, ScrollOrientation.VerticalScroll)
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Returns False with LastError set when Cols, Rows, FirstRowColNum and RowSplitByFirstRow
    ''' disagree or when the layout calculation throws; otherwise it rebuilds every cell and returns
    ''' True. Placement relies on GetCell, so header and first-column cells have to be in m_aryLabs
    ''' before body cells are positioned from them.
    ''' </summary>
    Public Function CreateGrid() As Boolean
        Dim iColumns As Integer = m_iCols.GetLength(0)
        If Not iColumns = m_iRows Then
            m_strLastError = "列的个数不等于行数."
            Return False
        End If

        Dim iFirstRowColNums As Integer = m_iCols.GetLength(1)
        If Not iFirstRowColNums = m_iFirstRowColNum Then
            m_strLastError = "每行的列数不等于第一行对应的列数."
            Return False
        End If

        If Not m_bRowSplitByFirstRow.Length = m_iRows Then
            m_strLastError = "每行平分参数个数不等于总行数."
            Return False
        End If

        Dim iEndColPoint, iEndRowPoint As Integer
        ' Both lists are emptied first, so lookups and selection refer only to the cells of this
        ' build.
        m_aryLabs.Clear()
        m_aryLastSelCells.Clear()
        ' A rebuild disposes the earlier build's panels and cells, which takes them off the grid.
        For Each ctlOld As SplitContainer In Me.Controls.OfType(Of SplitContainer)().ToArray()
            ctlOld.Dispose()
        Next

        iEndColPoint = Me.Width - m_iWidthMinus
        iEndRowPoint = Me.Height - m_iHeightMinus

        Dim x, y, cx As Integer, lab As FCCell

        ' 设置表头,项目行,金额列部分的表格 参数
        Dim iFirstCellHeight As Integer
        x = 0
        y = 0
        cx = 0
        iFirstCellHeight = 0
        lab = Nothing

        '主SplitContainer 表头与表格的分隔 
        Dim mainSpliter As New SplitContainer
        ' The outer split puts the header strip in a Panel1 fixed at FirstCellHeight and the body
        ' below it; IsSplitterFixed stops the divider from being dragged.
        With mainSpliter
            .Orientation = Orientation.Horizontal
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellHeight
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1
            .Panel2.AutoScroll = True
        End With
        Me.Controls.Add(mainSpliter)

        '表头SplitContainer 表头部分与表格项目栏分隔
        Dim _tSplitContainer As New SplitContainer
        ' Within the header strip, a pane FirstCellWidth wide holds the corner cell and the right
        ' pane holds the header panel.
        With _tSplitContainer
            .Orientation = Orientation.Vertical
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1
        End With
        mainSpliter.Panel1.Controls.Add(_tSplitContainer)

        '表格SplitContainer 表格部分与表格金额部分分隔
        Dim _tFirstSplitContainer As New SplitContainer
        ' Within the body, the left pane holds the first-column panel and the right pane becomes
        ' m_pnlRoomIn, whose scroll bars drive the other two panels.
        With _tFirstSplitContainer
            .Orientation = Orientation.Vertical
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1
        End With
        mainSpliter.Panel2.Controls.Add(_tFirstSplitContainer)
        _tFirstSplitContainer.Panel2.AutoScroll = True

        Dim LeftPanel As SplitterPanel = _tSplitContainer.Panel1, 表头右边的List As SplitterPanel = _tSplitContainer.Panel2
        Dim 表格左边的List As SplitterPanel = _tFirstSplitContainer.Panel1, Room As SplitterPanel = _tFirstSplitContainer.Panel2



        ' *********设置第一行单元格的坐标,宽度,以及单元格节点的坐标*********
        ' 第一行单元格的坐标,宽度
        Dim iFloorCellCols(,) As Integer, iFloorRows() As Integer, iFloorAddRowCols() As Integer, _
            iFloorAddRowRows() As Integer, iCellWidths() As Integer, iFloorCellWidths(,) As Integer, _
            iFloorAddRowWidths() As Integer, iFloorAddRowRooms() As Integer
        Try
            ' All widths and line counts come from SetFloorCellProperty before any cell is placed.
            ' A failure is logged and ends the build; by then the earlier cells are already
            ' cleared and their containers disposed, so the grid is left without cells.
            SetFloorCellProperty(iFloorCellCols, iFloorRows, iFloorAddRowCols, _
                                 iFloorAddRowRows, iCellWidths, iFloorCellWidths, _
                                 iFloorAddRowWidths, iFloorAddRowRooms)
        Catch ex As Exception
            m_strLastError = ex.Message
            DalteTia.MessageShow.WriteLog(ex.ToString)
            Return False
        End Try

        ' 设置表单元格单元格(表格左上角单元格：用于对底下项目排序)
        iFirstCellHeight = CInt(m_iFirstCellHeight)
        ' Corner cell: row 1, column 1, FirstCellWidth by FirstCellHeight. Cols = 2 marks it, like
        ' the first-column cells, as one that Dispose skips.
        x = 0
        y = 0
        cx = m_iFirstCellWidth
        iFirstCellHeight = m_iFirstCellHeight
        lab = New FCCell
        With lab
            .Location = New Point(x, y)
            .Size = New Size(cx, iFirstCellHeight)
            .Row = 1
            .Col = 1
            .Cols = 2
            .Text = String.Empty
            .Enabled = True
            .AddLab()
        End With
        AddLabelEvent(lab)
        m_aryLabs.Add(lab)
        LeftPanel.Controls.Add(lab)

        ' 设置表头单元格及节点坐标
        x = 0
        y = 0
        Dim _thPanel As New Panel
        Dim _tWidth As Integer = 0

        '这里用LIST的原因是要优化界面加载速度
        Dim _tLst As New List(Of FCCell)
        ' Header cells for columns 2 to FirstRowColNum + 1 sit side by side with FirstRowColSep
        ' between them; iCellWidths is 0-based, hence j - 2. With widths 159 and 320 and a gap of
        ' 2, the cells start at x = 0 and x = 161.
        For j As Integer = 2 To m_iFirstRowColNum + 1
            If j = 2 Then
                x = 0
            Else
                x = x + cx + m_iFirstRowColSep
            End If
            cx = iCellWidths(j - 2)
            lab = New FCCell
            With lab
                .Location = New Point(x, y)
                If ShowFirstRow Then
                    .Size = New Size(cx, iFirstCellHeight)
                Else
                    .Size = New Size(cx, 0)
                End If
                .Row = 1
                .Col = j
                .Text = String.Empty
                .Enabled = True
                ' A hidden last column also gets width 0, because SetFloorCellProperty computes no
                ' width for it.
                If j = m_iFirstRowColNum + 1 Then
                    .Visible = m_bShowFirstRowLastCol
                Else
                    .Visible = True
                End If
            End With
            AddLabelEvent(lab)
            m_aryLabs.Add(lab)
            _tLst.Add(lab)

        Next
        _thPanel.Controls.AddRange(_tLst.ToArray)
        ' The header panel is exactly as wide as its cells (the last x plus the last width), so it
        ' can be shifted left by the body's horizontal scroll value.
        _tWidth = x + cx
        With _thPanel
            .AutoScroll = False
            .Location = New Point(0, 0)
            .Width = _tWidth
            .Height = CInt(m_iFirstCellHeight)
        End With
        表头右边的List.Controls.Add(_thPanel)
        '设置节点
        m_pnlCellIn = _thPanel

        ' *********设置第一列单元格的坐标,宽度,以及单元格节点的坐标*********
        ' 第一列单元格的坐标,宽度
        x = 0
        y = 0
        cx = m_iFirstCellWidth

        Dim _tlPanel As New Panel
        Dim _twHeight As Integer = 0
        Dim _tCellHeight As Integer = 0
        Dim _welsaNex As New List(Of FCCell)

        ' One first-column cell per grid row, stacked with RowSep between them; each spans all the
        ' body lines that SetFloorCellProperty counted for its row in iFloorRows.
        For i As Integer = 2 To m_iRows + 1
            If i = 2 Then
                y = 0
            Else
                y = y + _tCellHeight + m_iRowSep
            End If

            ' Example: 2 lines with CellHeight 20 and RowSep 2 give 2 * 22 - 2 = 42, the same span
            ' AddCellRooms covers when it steps down 22 per wrapped line.
            _tCellHeight = iFloorRows(i - 2) * (m_iCellHeight + m_iRowSep) - m_iRowSep

            lab = New FCCell
            With lab
                .Location = New Point(x, y)
                .Size = New Size(cx, _tCellHeight)
                .Row = i
                .Col = 1
                .Cols = 2
                .Text = String.Empty
                .Enabled = True
                .AddLab()
            End With
            AddLabelEvent(lab)
            m_aryLabs.Add(lab)
            _welsaNex.Add(lab)

        Next
        _tlPanel.Controls.AddRange(_welsaNex.ToArray)
        ' The panel ends at the bottom of the last first-column cell, so the body's vertical
        ' offset can move it up by the same amount.
        _twHeight = y + _tCellHeight
        With _tlPanel
            .AutoScroll = False
            .Location = New Point(0, 0)
            .Width = m_iFirstCellWidth
            .Height = _twHeight
        End With
        表格左边的List.Controls.Add(_tlPanel)
        '设置节点
        m_pnlFloorIn = _tlPanel

        ' *********设置各个单元格的坐标,宽度,以及单元格节点的坐标*********
        ' 设置各个单元格的坐标,宽度
        x = 0
        y = 0
        Dim iRowColCols As Integer, iRowMaxCols As Integer, iCellWidth As Integer
        Dim theFlat As Integer = 0, labFirst As FCCell = Nothing, labLeftFirst As FCCell = Nothing
        '所有的自由布局
        Dim _tRooms As New List(Of FCCell)
        ' Body cells for each row start at the Y of that row's first-column cell, so GetCell(ia,
        ' 1) has to find the cell created above.
        For ia As Integer = 2 To m_iRows + 1
            labLeftFirst = GetCell(ia, 1)
            y = labLeftFirst.Location.Y
            ' theFlat is the running column number handed ByRef to AddCellRooms, which increments
            ' it per cell; a row's body cells are numbered 2, 3, and so on across all its header
            ' columns and the free block after them.
            theFlat = 1

            ' 行平分布局绑定
            If m_bRowSplitByFirstRow(ia - 2) Then
                ' In a split row, each header column with at least one cell per line gets its own
                ' block under that header cell, as wide as the header cell. y is reset to the
                ' row's top for each column because AddCellRooms moves it down as it wraps.
                For ia1 As Integer = 2 To m_iFirstRowColNum + 1
                    iRowColCols = iFloorCellCols(ia - 2, ia1 - 2)
                    If iRowColCols > 0 Then
                        iCellWidth = iFloorCellWidths(ia - 2, ia1 - 2)
                        iRowMaxCols = m_iCols(ia - 2, ia1 - 2)
                        labFirst = GetCell(1, ia1)
                        y = labLeftFirst.Location.Y
                        ' The total count m_iCols goes second and the per-line count
                        ' iFloorCellCols third, matching AddCellRooms' use of its second parameter
                        ' as cells to create and its third as cells per line.
                        _tRooms.AddRange(AddCellRooms(ia1, iRowMaxCols, iRowColCols, iCellWidth, y, theFlat, ia, labFirst.Width))
                    End If
                Next
            End If

            ' 添加每行行明细.
            iRowColCols = iFloorAddRowRows(ia - 2)
            ' The free block's lines sit below the row's split lines, hence the offset of
            ' (iFloorRows - block lines) line heights; with iFloorRows 3, a 1-line block,
            ' CellHeight 20 and RowSep 2 it starts 44 below the row's top.
            If iRowColCols > 0 Then
                iRowMaxCols = iFloorAddRowRooms(ia - 2)
                If iRowMaxCols > 0 Then
                    labFirst = GetCell(1, 2)
                    x = labFirst.Location.X
                    y = labLeftFirst.Location.Y + (m_iRowSep + m_iCellHeight) * (iFloorRows(ia - 2) - iRowColCols)
                    Dim iAddRowCols As Integer = iFloorAddRowCols(ia - 2)
                    ' 自由布局绑定
                    Dim iTotalWidth As Integer = Me.Width - m_iWidthMinus - m_iFirstCellWidth - m_iFirstRowColSep
                    iCellWidth = iFloorAddRowWidths(ia - 2)
                    ' Passing 1 anchors the block at the corner cell's X, which is 0. The block
                    ' spans the full available width, computed the same way as in
                    ' SetFloorCellProperty.
                    _tRooms.AddRange(AddCellRooms(1, iRowMaxCols, iAddRowCols, iCellWidth, y, theFlat, ia, iTotalWidth))
                End If
            End If
        Next
        UICommon.CtrlFun.AddControls(Room, _tRooms.ToArray)

        ' 设置节点
        m_pnlRoomIn = Room
        ' The handlers go on the body pane created in this build, which is what keeps the header
        ' and first column in step with it.
        AddHandler m_pnlRoomIn.Scroll, AddressOf pnlScroll
        AddHandler m_pnlRoomIn.SizeChanged, AddressOf pnlSizeChanged
        AddHandler m_pnlRoomIn.MouseWheel, AddressOf pnlMouseWheel
        Return True
    End Function

    '添加;
    Private Function AddCellRooms(ByVal iRowCol As Integer, _
                                  ByVal iRowColCols As Integer, _
                                  ByVal iRowMaxCols As Integer, _
                                  ByVal iCellWidth As Integer, _
                                  ByRef iStartY As Integer, _
                                  ByRef iColNum As Integer, _
                                  ByVal iRow As Integer, _
                                  ByVal iTotalWidth As Integer) As FCCell()
        ' Creates iRowColCols cells, iRowMaxCols per line, starting at the X of header cell (1,
        ' iRowCol) and at iStartY; lines are CellHeight tall and RowSep apart. iStartY and iColNum
        ' are ByRef, so the caller sees the Y of the last line and the next column number.
        Dim lst As New List(Of FCCell)
        '添加行头,第一列
        Dim labFabric As FCCell = GetCell(1, iRowCol)
        Dim iOldLastWidth As Integer = 0, iCollectionWidth As Integer = 0, iCollectionStartX As Integer = 0, _
            iCollectionHeight As Integer = m_iCellHeight, labCellFirst As FCCell = Nothing
        For ia1 As Integer = 1 To iRowColCols
            ' A cell opens a new line when it is the first, when one cell per line is allowed, or
            ' when its 1-based index leaves remainder 1 against the per-line count; with 3 per
            ' line, cells 1, 4 and 7 open lines.
            If ia1 = 1 OrElse iRowMaxCols = 1 OrElse ia1 Mod iRowMaxCols = 1 Then
                ' 换行时X坐标是第一列的X(第一列不能换行).
                iCollectionStartX = labFabric.Location.X
                ' Y坐标才换行.
                If ia1 > 1 Then
                    iStartY = iStartY + (iCollectionHeight + m_iRowSep)
                End If
                iCollectionWidth = iCellWidth
                iOldLastWidth = 0
            Else
                ' X: 上一个X+Width+m_iGridXSep; Y: 上个Y(不换行).
                iCollectionStartX = iCollectionStartX + (iCollectionWidth + m_iCellSep)
                iCollectionWidth = iCellWidth
            End If

            ' The last cell of a full line is stretched to end at iTotalWidth. With 3 per line,
            ' width 50, total 160 and gaps of 2, cells sit at x 0, 52 and 104 with widths 50, 50
            ' and 56. A final short line keeps iCellWidth, and with one cell per line every cell
            ' fills the total width.
            If ia1 Mod iRowMaxCols = 0 Then
                ' 每行结尾时列宽要减去前面的宽度;
                iCollectionWidth = iTotalWidth - iOldLastWidth
            Else
                iOldLastWidth = iOldLastWidth + (iCollectionWidth + m_iRowSep)
            End If

            labCellFirst = New FCCell
            With labCellFirst
                .Location = New Point(iCollectionStartX, iStartY)
                .Size = New Size(iCollectionWidth, iCollectionHeight)
                .Row = iRow
                ' Column numbers continue from the caller's value, so they are unique within the
                ' row but do not match header column numbers.
                iColNum = iColNum + 1
                .Col = iColNum
                .Text = String.Empty
                .Enabled = True
            End With
            AddLabelEvent(labCellFirst)
            ' 把根节点和Floor节点加到表头全局变量.
            m_aryLabs.Add(labCellFirst)

            ' Cells go into m_aryLabs here so GetCell can find them; the caller adds the returned
            ' array to the body pane.
            lst.Add(labCellFirst)
        Next
        Return lst.ToArray
    End Function

    ' 给Lab增加事件.
    Private Sub AddLabelEvent(ByRef lab As FCCell)
        ' AddHandler takes the current values of the public delegate fields, so each cell keeps
        ' the handlers set when it was made; FCCellSelectChanged is a plain assignment that
        ' replaces what the cell held.
        AddHandler lab.DoubleClick, CellDoubleClick
        AddHandler lab.Click, CellClick
        AddHandler lab.MouseEnter, CellMouseEnter
        AddHandler lab.MouseLeave, CellMouseLeave
        AddHandler lab.MouseUp, CellMouseUp
        lab.FCCellSelectChanged = CellSelectChanged
    End Sub

    ' 移除Lab事件.
    Private Sub RemoveLabelEvent(ByRef lab As FCCell)
        ' Removes the same field values that AddLabelEvent added, so handlers come off only if the
        ' fields still hold what they held when the cell was built.
        RemoveHandler lab.DoubleClick, CellDoubleClick
        RemoveHandler lab.Click, CellClick
        RemoveHandler lab.MouseEnter, CellMouseEnter
        RemoveHandler lab.MouseLeave, CellMouseLeave
        RemoveHandler lab.MouseUp, CellMouseUp
        lab.FCCellSelectChanged = Nothing
    End Sub

    ' 根据参数设置各个单元格的行总列数.
    Private Sub SetFloorCellProperty(ByRef iFloorCellCols(,) As Integer, ByRef iFloorRows() As Integer, ByRef iFloorAddRowCols() As Integer, _
                                     ByRef iFloorAddRowRows() As Integer, ByRef iCellWidths() As Integer, ByRef iFloorCellWidths(,) As Integer, _
                                     ByRef iFloorAddRowWidths() As Integer, ByRef iFloorAddRowRooms() As Integer)
        ' Turns Cols, RowSplitByFirstRow and the control's width into the arrays CreateGrid places
        ' cells with. These are header widths, cells per line and cell width for each row and
        ' header column, and total lines per row. For each row's free block they are the cell
        ' count, cells per line, line count and cell width.
        Dim iFirstRowColCount As Integer, iColumnCount As Integer, iCurFirstRowColNums As Integer, _
            iFirstRowFirstColWidth As Integer, iCurRowAvaiWidth As Integer, iRowColTotalNums As Integer, _
            iCurCellWidth As Integer, ia1 As Integer, ia2 As Integer, iCellWidth As Integer, _
            ia4 As Integer, iRoomCols As Integer, ia8 As Integer, iTmp As Integer
        iFirstRowColCount = m_iCols.GetLength(0)
        iColumnCount = m_iCols.GetLength(1)

        iFloorCellCols = New Integer(iFirstRowColCount - 1, iColumnCount - 1) {}
        Dim iFloorCellRows(,) As Integer = New Integer(iFirstRowColCount - 1, iColumnCount - 1) {}
        Dim iCellWidth_Row() As Integer = New Integer(iColumnCount - 1) {}
        iFloorRows = New Integer(iFirstRowColCount - 1) {}
        iFloorAddRowCols = New Integer(iFirstRowColCount - 1) {}
        iFloorAddRowRows = New Integer(iFirstRowColCount - 1) {}
        iCellWidths = New Integer(iColumnCount - 1) {}
        iFloorCellWidths = New Integer(iFirstRowColCount - 1, iColumnCount - 1) {}
        iFloorAddRowWidths = New Integer(iFirstRowColCount - 1) {}
        iFloorAddRowRooms = New Integer(iFirstRowColCount - 1) {}

        ' Available line width, for example 527 - 10 - 15 - 2 = 500.
        iCurRowAvaiWidth = Me.Width - m_iWidthMinus - m_iFirstCellWidth - m_iFirstRowColSep
        iCurFirstRowColNums = m_iFirstRowColNum
        ' A hidden last header column is left out of every width calculation below.
        If Not m_bShowFirstRowLastCol Then iCurFirstRowColNums = iCurFirstRowColNums - 1

        ' 设置每行每列数.
        Dim iFirstRowCols(iColumnCount - 1) As Integer
        ' For each visible column, iFirstRowCols takes the largest count any split row puts under
        ' it. Counts in rows that are not split, and in a hidden last column, become that row's
        ' free-block size instead. Columns form the outer loop, so the row keeps its count from
        ' the highest such column.
        For ia1 = 0 To iColumnCount - 1
            iFirstRowCols(ia1) = 0
            For ia2 = 0 To iFirstRowColCount - 1
                If m_bRowSplitByFirstRow(ia2) AndAlso ia1 < iCurFirstRowColNums Then
                    iFirstRowCols(ia1) = Math.Max(iFirstRowCols(ia1), m_iCols(ia2, ia1))
                Else
                    ' 每行加行情况.
                    If m_iCols(ia2, ia1) > 0 Then
                        iFloorAddRowRooms(ia2) = m_iCols(ia2, ia1)
                    End If
                End If
            Next
        Next
        ' Cells of minimum width that fit on one line: floor(500 / (20 + 2)) = 22.
        Dim iFirstRowColsInWidth As Integer = Math.Floor(iCurRowAvaiWidth / (m_iMinCellWidth + m_iCellSep))

        iRowColTotalNums = 0
        For ia1 = 0 To iCurFirstRowColNums - 1
            iRowColTotalNums = iRowColTotalNums + iFirstRowCols(ia1)
        Next

        '自由布局不需要进行平分排列
        If iRowColTotalNums > 0 Then
            '平分计算总数
            Dim iTotals As Integer = 0
            ' If there are more cells than fit at minimum width and MultiRows is on, each column's
            ' share of the fitting slots follows its share of the total. Otherwise each column
            ' keeps its full count as its slot count, and iCellWidth_Row then refers to the same
            ' array as iFirstRowCols.
            If iRowColTotalNums > iFirstRowColsInWidth AndAlso m_bMultiRows Then
                For ia8 = 0 To iCurFirstRowColNums - 1
                    ' With maxima 10 and 20, 22 fitting and a total of 30, the shares are
                    ' floor(220 / 30) = 7 and floor(440 / 30) = 14, so iTotals is 21; a share that
                    ' rounds to 0 falls back to the column's own count.
                    iCellWidth_Row(ia8) = Math.Floor(iFirstRowCols(ia8) * iFirstRowColsInWidth / iRowColTotalNums)
                    If iCellWidth_Row(ia8) = 0 Then
                        iCellWidth_Row(ia8) = iFirstRowCols(ia8)
                    End If
                    iTotals = iTotals + iCellWidth_Row(ia8)
                Next
            Else
                iCellWidth_Row = iFirstRowCols
                iTotals = iRowColTotalNums
            End If
            ' 检查表头的宽度是否可以整数倍显示在当前行;
            iCellWidth = Math.Floor((iCurRowAvaiWidth + m_iFirstRowColSep) / iTotals - m_iFirstRowColSep)
            ' Slot width is the available width plus one gap, split over iTotals slots, minus one
            ' gap, held at MinCellWidth or more; for example floor(502 / 21 - 2) = 21.
            iCellWidth = Math.Max(iCellWidth, m_iMinCellWidth)
            iCurCellWidth = 0
            For ia4 = 0 To iCurFirstRowColNums - 1
                ' A header column spans its slots plus the gaps between them: 7 * 23 - 2 = 159 and
                ' 14 * 23 - 2 = 320.
                iCellWidths(ia4) = iCellWidth_Row(ia4) * (iCellWidth + m_iFirstRowColSep) - m_iFirstRowColSep
                ' The last header column, reached only when visible, is capped at what the earlier
                ' columns left, but not below its slots at MinCellWidth. With 339 left and a floor
                ' of 14 * 22 - 2 = 306, min(320, max(339, 306)) keeps 320; if nothing is left, the
                ' computed width stays.
                If ia4 = iColumnCount - 1 Then
                    iFirstRowFirstColWidth = iCurRowAvaiWidth - iCurCellWidth
                    If iFirstRowFirstColWidth > 0 Then
                        iTmp = iCellWidth_Row(ia4) * (m_iMinCellWidth + m_iFirstRowColSep) - m_iFirstRowColSep
                        iCellWidths(ia4) = Math.Min(iCellWidths(ia4), Math.Max(iFirstRowFirstColWidth, iTmp))
                    End If
                Else
                    iCurCellWidth = iCurCellWidth + (iCellWidths(ia4) + m_iFirstRowColSep)
                End If
            Next

            ' 第一行的大小为表头的大小,否则为表格的大小.
            For ia1 = 0 To iFirstRowColCount - 1
                ' MultiRows wraps a row's count into lines of at most the column's slot count: 10
                ' cells in 7 slots give 7 per line and 2 lines. A split row's line count is its
                ' largest over all columns; a row that is not split gets 0 here and takes lines
                ' only from its free block.
                iFloorRows(ia1) = 0
                For ia2 = 0 To iCurFirstRowColNums - 1
                    iRoomCols = m_iCols(ia1, ia2)
                    If m_bMultiRows Then
                        iFloorCellCols(ia1, ia2) = Math.Min(iRoomCols, iCellWidth_Row(ia2))
                        If iCellWidth_Row(ia2) > 0 Then
                            iFloorCellRows(ia1, ia2) = Math.Ceiling(iRoomCols / iCellWidth_Row(ia2))
                        End If
                        If m_bRowSplitByFirstRow(ia1) Then
                            iFloorRows(ia1) = Math.Max(iFloorRows(ia1), iFloorCellRows(ia1, ia2))
                        Else
                            iFloorRows(ia1) = 0
                        End If
                    Else
                        ' Without MultiRows, a column's cells go on a single line and each split
                        ' row counts one line.
                        iFloorCellCols(ia1, ia2) = iRoomCols
                        iFloorCellRows(ia1, ia2) = 1
                        iFloorRows(ia1) = IIf(m_bRowSplitByFirstRow(ia1), 1, 0)
                    End If
                    If iFloorCellCols(ia1, ia2) > 0 Then
                        ' Cell width within a column: its width plus one gap, split over the cells
                        ' per line, minus a gap, for example floor(161 / 7 - 2) = 21.
                        iFloorCellWidths(ia1, ia2) = Math.Floor(((iCellWidths(ia2) + m_iCellSep) / iFloorCellCols(ia1, ia2)) - m_iCellSep)
                    End If
                Next
            Next
        End If

        ' 设置每行加行的行数,行宽度
        Dim iAddRowColsInWidth As Integer = Math.Floor(iCurRowAvaiWidth / (m_iMinCellWidth + m_iCellSep))
        ' A free block puts up to 22 cells on a line and adds ceil(count / 22) lines to the row's
        ' total. Each cell is floor(available / per line - gap) wide; 30 cells give 22 per line, 2
        ' lines and a width of floor(500 / 22 - 2) = 20.
        For ia1 = 0 To iFirstRowColCount - 1
            If iFloorAddRowRooms(ia1) > 0 Then
                iFloorAddRowCols(ia1) = Math.Min(iFloorAddRowRooms(ia1), iAddRowColsInWidth)
                iFloorAddRowRows(ia1) = Math.Ceiling(iFloorAddRowRooms(ia1) / iAddRowColsInWidth)
                iFloorRows(ia1) = iFloorRows(ia1) + iFloorAddRowRows(ia1)
                iFloorAddRowWidths(ia1) = Math.Floor(iCurRowAvaiWidth / iFloorAddRowCols(ia1) - m_iCellSep)
            Else
                iFloorAddRowRows(ia1) = 0
            End If
        Next
    End Sub


    '设置值;
    Public Function SetCellValue(ByVal iRow As Integer, ByVal iCol As Integer, ByVal strDisplay As String, ByVal objValue As Object) As Boolean
        ' Stores both the display text and the Data object; Data is what GetCell(obj), GetCells
        ' and GetSelCellsData match or return. Returns False if no cell has that row and column.
        Dim lab As FCCell = GetCell(iRow, iCol)
        If lab Is Nothing Then Return False
        With lab
            .Text = strDisplay
            .Data = objValue
        End With
        Return True
    End Function

    '设置颜色;
    Public Function SetCellColor(ByVal iRow As Integer, ByVal iCol As Integer, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Dim lab As FCCell = GetCell(iRow, iCol)
        If lab Is Nothing Then Return False
        ' Each overload wraps one cell in an array so that all coloring goes through
        ' SetCellsColor, which also records the selection.
        Return Me.SetCellsColor(New FCCell() {lab}, color1, bUnSel)
    End Function

    Public Function SetCellColor(ByVal cell1 As FCCell, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Return Me.SetCellsColor(New FCCell() {cell1}, color1, bUnSel)
    End Function

    Public Function SetCellColor(ByVal obj As Object, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Return Me.SetCellsColor(New FCCell() {GetCell(obj)}, color1, bUnSel)
    End Function

    '设置颜色;
    Public Function SetCellsColor(ByVal ary As ArrayList, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Dim cells() As FCCell = GetCells(ary)
        Return Me.SetCellsColor(cells, color1, bUnSel)
    End Function

    '设置颜色;
    Public Function SetCellsColor(ByVal cells() As FCCell, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Dim lab As FCCell
        ' With bUnSel True, the earlier selection is cleared first, so the call replaces the
        ' selection; with False it adds to it.
        If bUnSel Then
            UnSelectSelCells()
        End If
        For Each lab In cells
            ' Contains keeps a cell from appearing twice in the selection list, whose order is the
            ' order in which cells were first selected.
            If Not m_aryLastSelCells.Contains(lab) Then
                m_aryLastSelCells.Add(lab)
            End If
            lab.SetCellColor(color1)
            lab.Selected = True
        Next
        Return True
    End Function


    '反选所有单元格;
    Public Sub UnSelectAllCells()
        Dim lab As FCCell = Nothing
        ' Walks every cell, selected or not, so each one gets ResetLastColor and Selected = False.
        For Each lab In m_aryLabs
            UnSelectCell(lab)
        Next
    End Sub

    '反选已经选择的单元格;
    Public Sub UnSelectSelCells()
        If m_aryLastSelCells.Count = 0 Then
            Return
        End If
        Dim lab As FCCell = Nothing
        ' Walks backwards because UnSelectCell removes each cell from the very list being walked.
        For ia1 As Integer = m_aryLastSelCells.Count - 1 To 0 Step -1
            lab = m_aryLastSelCells(ia1)
            UnSelectCell(lab)
        Next

    End Sub


    '反选单元格;
    Public Sub UnSelectCell(ByRef cell As FCCell)
        ' Calls ResetLastColor and clears Selected even for a cell that was not in the selection
        ' list.
        If m_aryLastSelCells.Contains(cell) Then
            m_aryLastSelCells.Remove(cell)
        End If
        cell.ResetLastColor()
        cell.Selected = False
    End Sub

    ''' <summary>
    ''' Looks the cell up by Data; if nothing matches, nothing happens.
    ''' </summary>
    Public Sub UnSelectCell(ByVal obj As Object)
        Dim cell As FCCell = GetCell(obj)
        If Not cell Is Nothing Then
            UnSelectCell(cell)
        End If
    End Sub

    Public Sub UnSelectCells(ByRef cells() As FCCell)
        Dim cell As FCCell
        For Each cell In cells
            UnSelectCell(cell)
        Next
    End Sub

    Public Sub UnSelectCells(ByVal ary As ArrayList)
        Dim cells() As FCCell = GetCells(ary)
        If Not cells Is Nothing AndAlso cells.Length > 0 Then
            Dim cell As FCCell
            For Each cell In cells
                UnSelectCell(cell)
            Next
        End If
    End Sub

    '获取某个单元格;
    Public Function GetCell(ByVal iRow As Integer, ByVal iCol As Integer) As FCCell
        ' A linear scan in creation order that returns the first cell with that row and column, or
        ' Nothing. Its cost grows with the cell count, and CreateGrid and the lookup properties
        ' call it repeatedly.
        Dim lab As FCCell = Nothing, iCnt As Integer = m_aryLabs.Count
        For ia As Integer = 0 To iCnt - 1
            lab = m_aryLabs(ia)
            If lab.Row = iRow AndAlso lab.Col = iCol Then
                Return lab
            End If
        Next
        Return Nothing
    End Function

    Public Function GetSelCells() As FCCell()
        m_aryLastSelCells.TrimToSize()
        ' Declaring cells(Count - 1) gives a zero-length array when nothing is selected, so
        ' callers get an empty array rather than Nothing.
        Dim cells(m_aryLastSelCells.Count - 1) As FCCell
        m_aryLastSelCells.CopyTo(cells)
        Return cells
    End Function

    Public Function GetSelCellsData() As ArrayList
        Dim aryData As New ArrayList
        For Each cell As FCCell In m_aryLastSelCells
            aryData.Add(cell.Data)
        Next
        aryData.TrimToSize()
        Return aryData
    End Function

    '获取某个单元格;
    Public Function GetCell(ByVal obj As Object) As FCCell
        ' Finds the first cell whose Data matches obj by ToString text; cells without Data are
        ' skipped, and different objects with the same text match.
        Dim lab As FCCell = Nothing, bFind As Boolean = False, iCnt As Integer = m_aryLabs.Count, cellData As Object = Nothing
        For ia As Integer = 0 To iCnt - 1
            lab = m_aryLabs(ia)
            cellData = lab.Data
            If Not cellData Is Nothing Then
                If cellData.ToString = obj.ToString Then
                    bFind = True
                    Exit For
                End If
            End If
        Next
        If bFind Then
            Return lab
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' 获取指定数据的Cell列表
    ''' </summary>
    ''' <param name="ary"></param>
    Public Function GetCells(ByVal ary As ArrayList) As FCCell()
        ' The result follows grid order, not the order of ary, and holds each matching cell once
        ' because the inner loop stops at the first match.
        Dim lab As FCCell = Nothing, bFind As Boolean = False, iCnt As Integer = m_aryLabs.Count, cellData As Object = Nothing
        Dim aryCells As New ArrayList
        For ia As Integer = 0 To iCnt - 1
            lab = m_aryLabs(ia)
            cellData = lab.Data
            If Not cellData Is Nothing Then
                Dim obj As Object
                For Each obj In ary
                    If obj.ToString = cellData.ToString Then
                        aryCells.Add(lab)
                        Exit For
                    End If
                Next
            End If
        Next
        aryCells.TrimToSize()
        ' An empty result gives a zero-length array, as in GetSelCells.
        Dim cells(aryCells.Count - 1) As FCCell
        aryCells.CopyTo(cells)
        Return cells
    End Function


    '获取所有单元格;
    Public Function GetAllCells() As FCCell()
        Dim cells(m_aryLabs.Count - 1) As FCCell
        m_aryLabs.CopyTo(cells)
        Return cells
    End Function

    ''' <summary>
    ''' Scrolls the body pane to the cell picked by GetSelMinCell and focuses it. It then copies the
    ''' body's scroll values to the header and first-column panels so all three line up, and
    ''' repaints the parent.
    ''' </summary>
    Public Function EnsureVisible() As FCCell
        Dim lab As FCCell = Me.GetSelMinCell, iVertScrollTo As Integer, iHorizScrollTo As Integer, iContainerWidth As Integer, iContainerHeight As Integer
        iContainerWidth = Me.m_pnlRoomIn.Width
        iContainerHeight = Me.m_pnlRoomIn.Height

        Me.m_pnlRoomIn.ScrollControlIntoView(lab)

        lab.Focus()
        iVertScrollTo = m_pnlRoomIn.VerticalScroll.Value
        If iVertScrollTo >= 0 Then
            SetFloorPanel(New Point(0, -iVertScrollTo))
        End If

        iHorizScrollTo = m_pnlRoomIn.HorizontalScroll.Value
        If iHorizScrollTo >= 0 Then
            SetCellPanel(New Point(-iHorizScrollTo, 0))
        End If

        Me.Parent.Refresh()

        Return lab
    End Function

    Public Function GetSelMinCell() As FCCell
        If m_aryLastSelCells Is Nothing OrElse m_aryLastSelCells.Count = 0 Then
            Return Nothing
        End If
        ' A cell replaces the current pick only when both its row and its column are no greater,
        ' so with (3, 2) picked first, a later (2, 5) does not replace it and (3, 2) is returned.
        Dim iRow As Integer = Integer.MaxValue, iCol As Integer = Integer.MaxValue, lab As FCCell = Nothing
        For Each cell As FCCell In m_aryLastSelCells
            If cell.Row <= iRow AndAlso cell.Col <= iCol Then
                lab = cell
                iRow = cell.Row
                iCol = cell.Col
            End If
        Next
        Return lab
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only cells whose Cols is 1 are unhooked and disposed here; the corner and first-column
        ' cells get Cols = 2 in CreateGrid, so they are not among them.
        Dim cells As FCCell() = GetAllCells()
        For Each c As FCCell In cells
            If c.Cols = 1 Then

                RemoveLabelEvent(c)
                c.Dispose()
                c = Nothing
            End If
        Next
        MyBase.Dispose(disposing)
    End Sub

End Class
