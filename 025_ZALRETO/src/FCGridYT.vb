' Builds a spreadsheet-like grid of FCCell controls: a header row, a first column and a body, all
' laid out from a per-row table of column counts. It then keeps the header strips aligned with the
' scrolling body and tracks which cells are selected. Callers set Rows, FirstRowColNum, Cols,
' RowSplitByFirstRow, the sizes and the Cell* handler fields, then call CreateGrid, which checks
' those inputs, replaces any earlier layout and fills the shared cell list. Lookups by row and
' column, or by the string form of a cell's Data, scan that list in creation order. The coloring
' and unselect methods keep a second list of selected cells in step with each cell's Selected
' flag, while scroll and resize handlers on the body panel shift the header row sideways and the
' first column vertically by the body's scroll offsets.
#Region "Imports"
Imports UICommon
#End Region

''' <summary>
''' 任意排列自定义表格的类
''' </summary>
''' <remarks></remarks>
Public Class FCGridYT
    Inherits Panel
#Region "Members"
    ''' <summary>
    ''' Number of data rows below the header row; CreateGrid numbers them 2 through Rows + 1 because
    ''' row 1 is the header.
    ''' </summary>
    Private m_iRows As Integer = 1
    ''' <summary>
    ''' One flag per data row, index 0 for row 2: True splits the row under each header column using
    ''' Cols, False spreads Cols(row, 0) cells across the whole row.
    ''' </summary>
    Private m_bRowSplitByFirstRow As Boolean()
    ''' <summary>
    ''' Cell counts indexed (data row - 2, header column - 2); CreateGrid requires Rows by
    ''' FirstRowColNum dimensions, and only column 0 is read for rows that are not split.
    ''' </summary>
    Private m_iCols As Integer(,)
    ''' <summary>
    ''' Every cell built by CreateGrid in creation order: corner, header row, first column, then the
    ''' body row by row; every lookup scans this list.
    ''' </summary>
    Private m_aryLabs As New ArrayList

    ''' <summary>
    ''' Horizontal gap between header cells, also counted in the width shares CreateGrid works out.
    ''' </summary>
    Private m_iFirstRowColSep As Integer = 2
    ''' <summary>
    ''' Horizontal gap between body cells inside one row.
    ''' </summary>
    Private m_iCellSep As Integer = 2
    ''' <summary>
    ''' Vertical gap between data rows in the first column, which body rows copy.
    ''' </summary>
    Private m_iColSep As Integer = 2
    ''' <summary>
    ''' Lower bound applied to computed header share and body cell widths.
    ''' </summary>
    Private m_iMinCellWidth As Integer = 20
    ''' <summary>
    ''' Width of the corner cell and first column, also used as the distance of both vertical
    ''' splitters.
    ''' </summary>
    Private m_iFirstCellWidth As Integer = 15
    ''' <summary>
    ''' Height of the corner and header cells and of the fixed top splitter panel.
    ''' </summary>
    Private m_iFirstCellHeight As Integer = 15
    ''' <summary>
    ''' Number of header columns; header cells get Col 2 through FirstRowColNum + 1.
    ''' </summary>
    Private m_iFirstRowColNum As Integer = 1
    ''' <summary>
    ''' False gives header cells zero height while the header strip keeps FirstCellHeight.
    ''' </summary>
    Private m_bShowFirstRow As Boolean = True
    ''' <summary>
    ''' Controls the visibility of the rightmost header cell only.
    ''' </summary>
    Private m_bShowFirstRowLastCol As Boolean = True

    ''' <summary>
    ''' Subtracted from the control width to give the width CreateGrid divides among cells.
    ''' </summary>
    Private m_iWidthMinus As Integer = 10
    ''' <summary>
    ''' Subtracted from the control height at the start of CreateGrid.
    ''' </summary>
    Private m_iHeightMinus As Integer = 5
    ''' <summary>
    ''' Height of each data row; the default 0 gives zero-height rows until it is set.
    ''' </summary>
    Private m_iCellHeight As Integer = 0
    ''' <summary>
    ''' Cells currently selected, in the order they were selected; SetCellsColor adds each at most
    ''' once and UnSelectCell removes them.
    ''' </summary>
    Private m_aryLastSelCells As New ArrayList
    ''' <summary>
    ''' Inner panel holding the header cells; it is moved left by the body's horizontal scroll
    ''' value.
    ''' </summary>
    Private m_pnlCellIn As Panel
    ''' <summary>
    ''' Inner panel holding the first-column cells; it is moved up by the body's vertical scroll
    ''' value.
    ''' </summary>
    Private m_pnlFloorIn As Panel
    ''' <summary>
    ''' Scrolling body panel whose Scroll and SizeChanged events drive the two panels above; Nothing
    ''' until CreateGrid succeeds.
    ''' </summary>
    Private m_pnlRoomIn As Panel

    ''' <summary>
    ''' Message from the last failed CreateGrid check; a later successful build leaves it unchanged.
    ''' </summary>
    Private m_strLastError As String
#End Region

#Region "Construct"
    ''' <summary>
    ''' Starts borderless; no cells exist until CreateGrid runs.
    ''' </summary>
    Public Sub New()
        BorderStyle = Windows.Forms.BorderStyle.None
    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Reason text for the last False returned by CreateGrid.
    ''' </summary>
    ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' create grid Rows
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Rows() As Integer
        Get
            Return m_iRows
        End Get
        Set(ByVal value As Integer)
            ' Takes effect at the next CreateGrid, which rejects a value that differs from the
            ' first dimension of Cols or from the length of RowSplitByFirstRow.
            m_iRows = value
        End Set
    End Property

    ''' <summary>
    ''' create grid Columns
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Cols() As Integer(,)
        Get
            Return m_iCols
        End Get
        Set(ByVal value As Integer(,))
            ' The array is held by reference, so changes the caller makes to it are seen by the
            ' next CreateGrid.
            m_iCols = value
        End Set
    End Property



    ''' <summary>
    ''' get or set grid's cell height
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal value As Integer)
            ' Read when CreateGrid places the first column; changing it later does not resize
            ' cells already built.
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

    Public Property ShowFirstRow() As Boolean
        Get
            Return m_bShowFirstRow
        End Get
        Set(ByVal value As Boolean)
            m_bShowFirstRow = value
        End Set
    End Property

    Public Property ShowFirstRowLastCol() As Boolean
        Get
            Return m_bShowFirstRowLastCol
        End Get
        Set(ByVal value As Boolean)
            m_bShowFirstRowLastCol = value
        End Set
    End Property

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

    Public Property RowSplitByFirstRow() As Boolean()
        Get
            Return m_bRowSplitByFirstRow
        End Get
        Set(ByVal value As Boolean())
            m_bRowSplitByFirstRow = value
        End Set
    End Property

    Public Property MinCellWidth() As Integer
        Get
            Return m_iMinCellWidth
        End Get
        Set(ByVal value As Integer)
            m_iMinCellWidth = value
        End Set
    End Property

    ''' <summary>
    ''' cell collectio of grid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CellCollection() As ArrayList
        Get
            ' Returns the live list itself, so changes made by callers affect every lookup.
            Return m_aryLabs
        End Get
    End Property

    ''' <summary>
    ''' slected cell count
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectionCount() As Integer
        Get
            If m_aryLastSelCells Is Nothing Then Return 0
            Return m_aryLastSelCells.Count
        End Get
    End Property

    ''' <summary>
    ''' check if ctrl key is down while mouse up
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CtrlKey() As Boolean
        Get
            ' Compares ModifierKeys for equality, so this is True only when Ctrl is the sole
            ' modifier held and Ctrl+Shift gives False; ShiftKey and AltKey work the same way.
            Return IIf(Control.ModifierKeys = Keys.Control, True, False)
        End Get
    End Property

    ''' <summary>
    ''' check if shift key is down while mouse up
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShiftKey() As Boolean
        Get
            Return IIf(Control.ModifierKeys = Keys.Shift, True, False)
        End Get
    End Property

    ''' <summary>
    ''' check if alt key is down while mouse up
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AltKey() As Boolean
        Get
            Return IIf(Control.ModifierKeys = Keys.Alt, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Get first cell of grid, move up to ctl and left to ctl.
    ''' </summary>
    ''' <value>ctl</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ZeroCell() As FCCell
        Get
            ' The corner cell at row 1, column 1; Nothing before CreateGrid.
            Return GetCell(1, 1)
        End Get
    End Property

    ''' <summary>
    ''' Default property: grid(r) returns the first-column cell of row r, and row 1 gives the
    ''' corner.
    ''' </summary>
    Default Public ReadOnly Property FirstColCell(ByVal iRow As Integer) As FCCell
        Get
            Return GetCell(iRow, 1)
        End Get
    End Property

    ''' <summary>
    ''' Header cells sit at columns 2 and up; column 1 returns the corner.
    ''' </summary>
    Public ReadOnly Property FirstRowCell(ByVal iCol As Integer) As FCCell
        Get
            Return GetCell(1, iCol)
        End Get
    End Property

    Public ReadOnly Property RoomPanel() As Panel
        Get
            Return m_pnlRoomIn
        End Get
    End Property
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Moves the header-row panel, and does nothing before a grid exists.
    ''' </summary>
    Private Sub SetCellPanel(ByVal pPoint As System.Drawing.Point)
        If m_pnlCellIn Is Nothing Then
            Return
        End If
        m_pnlCellIn.Location = pPoint
    End Sub
    ''' <summary>
    ''' Recurses into containers and refreshes only controls without children, so a container is
    ''' never refreshed itself, only its leaf descendants.
    ''' </summary>
    Private Sub RefreshCtl(ByRef ctl As System.Windows.Forms.Control)
        For Each ctrlOne As System.Windows.Forms.Control In ctl.Controls
            If Not ctrlOne.Controls Is Nothing AndAlso ctrlOne.Controls.Count > 0 Then
                Me.RefreshCtl(ctrlOne)
            Else
                ctrlOne.Refresh()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Vertical counterpart of SetCellPanel for the first-column panel.
    ''' </summary>
    Private Sub SetFloorPanel(ByVal pPoint As System.Drawing.Point)
        If m_pnlFloorIn Is Nothing Then
            Return
        End If
        m_pnlFloorIn.Location = pPoint
    End Sub

    Private Sub SetRoomPanel(ByVal pPoint As System.Drawing.Point)
        If m_pnlRoomIn Is Nothing Then
            Return
        End If
        m_pnlRoomIn.Location = pPoint
    End Sub

    ''' <summary>
    ''' Scroll handler on the body panel; passes on the new value and orientation.
    ''' </summary>
    Private Sub pnlScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
        pnlScroll(e.NewValue, e.ScrollOrientation)
    End Sub

    ''' <summary>
    ''' Shifts only the strip that matches the orientation, by the negated scroll value: a
    ''' horizontal value of 40 puts the header row at X -40, so header edges stay over the body
    ''' columns. Parent must be set, since it is repainted afterwards.
    ''' </summary>
    Public Sub pnlScroll(ByVal iValue As Integer, ByVal pScrollOrientation As System.Windows.Forms.ScrollOrientation)
        Dim pCellPanelPoint As New System.Drawing.Point
        Select Case pScrollOrientation
            Case ScrollOrientation.HorizontalScroll
                pCellPanelPoint = New System.Drawing.Point(0 - iValue, 0)
                Call SetCellPanel(pCellPanelPoint)
            Case ScrollOrientation.VerticalScroll
                pCellPanelPoint = New System.Drawing.Point(0, 0 - iValue)
                Call SetFloorPanel(pCellPanelPoint)
        End Select
        Me.Parent.Refresh()
    End Sub

    ''' <summary>
    ''' Resizing the body can show or hide its scroll bars, so both strips are realigned to the
    ''' current scroll values, or to zero when a bar is hidden.
    ''' </summary>
    Private Sub pnlSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_pnlRoomIn Is Nothing Then
            Return
        End If
        Dim pRoomPanelPoint As New System.Drawing.Point
        If m_pnlRoomIn.HorizontalScroll.Visible Then
            pRoomPanelPoint = New System.Drawing.Point(0 - m_pnlRoomIn.HorizontalScroll.Value, 0)
            Call SetCellPanel(pRoomPanelPoint)
        Else
            Call SetCellPanel(New System.Drawing.Point(0, 0))
        End If

        If m_pnlRoomIn.VerticalScroll.Visible Then
            pRoomPanelPoint = New System.Drawing.Point(0, 0 - m_pnlRoomIn.VerticalScroll.Value)
            Call SetFloorPanel(pRoomPanelPoint)
        Else
            Call SetFloorPanel(New System.Drawing.Point(0, 0))
        End If
        Me.Parent.Refresh()
    End Sub
#End Region

#Region "Actions"
    ''' <summary>
    ''' create  grid
    ''' </summary>
    ''' <returns>true 表示成功</returns>
    ''' <remarks></remarks>
    Public Function CreateGrid() As Boolean
        '要多交叉表的尺寸进行设置,主要是设置各个区域面板的位置以及标签的大小和位置
        Dim iColCount As Integer = 0
        ' CreateGrid checks the inputs, discards any earlier build, then builds the corner, header
        ' row, first column and body in that order, because each later step reads positions and
        ' sizes back from earlier cells through GetCell. It returns False with LastError set when
        ' a check fails; Cols and RowSplitByFirstRow must be assigned before the call.
        Dim iRowCount As Integer = 0
        Dim iColWidth As Integer = 0
        Dim iRowHeight As Integer = 0
        Dim iFirstCellMaxCol As Integer = 0

        Dim iMaxCellRowNum As Integer = 0
        Dim iMaxWidth As Integer = 0
        Dim iAvgWidth As Integer = 0
        Dim iCellWidth As Integer = 0
        Dim iCellCols As Integer = 0
        Dim iLastCell As Integer = 0
        Dim iRowCols As Integer = 0
        Dim iSplitRowCols As Integer = 0

        Dim strLable As String = String.Empty
        Dim cellTemp As FCCell = Nothing
        '检查行，列，每行列数的合法性

        If m_iCols.GetLength(0) <> m_iRows Then
            m_strLastError = "列的个数不等于行数."
            Return False
        ElseIf m_iCols.GetLength(1) <> Me.FirstRowColNum Then
            m_strLastError = "每行的列数不等于第一行对应的列数."
            Return False
        ElseIf Me.m_bRowSplitByFirstRow.Length <> Me.Rows Then
            m_strLastError = "每行平分参数个数不等于总行数."
            Return False
        End If
        ' Cells from an earlier build leave the lookup list and the selection here, so position and
        ' value lookups see only the new grid.
        m_aryLabs.Clear()
        m_aryLastSelCells.Clear()
        ' A rebuild disposes the earlier build's panels and cells, which takes them off the grid.
        For Each ctlOld As SplitContainer In Me.Controls.OfType(Of SplitContainer)().ToArray()
            ctlOld.Dispose()
        Next

        ' Width available to cells; for example, a 500-pixel grid with WidthMinus 10 leaves 490.
        Dim iPanelWidth As Integer = Me.Width - m_iWidthMinus
        Dim iPanelHeight As Integer = Me.Height - m_iHeightMinus

        '第一行面板开始的X坐标
        Dim iFirstRowStartX As Integer = 0
        '第一行面板开始的Y坐标
        Dim iFirstRowStartY As Integer = 0
        '第二行开始面板面板开始的X坐标
        Dim iSecondRowStartX As Integer = 0
        '第二行面板面板开始的Y坐标
        Dim iSecondRowStartY As Integer = 0

        Dim iCellHeight As Integer = 0
        Dim pSplitPanel As System.Windows.Forms.Panel = Nothing

        '总分为两块(第一行和第二列)
        Dim pSplitFloorMain As New SplitContainer
        ' Top and bottom split: Panel1 holds the corner and header row at the fixed height
        ' FirstCellHeight, and Panel2 holds the first column and the body.
        With pSplitFloorMain
            .Orientation = Orientation.Horizontal
            .Dock = System.Windows.Forms.DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = Me.FirstCellHeight
            .IsSplitterFixed = True
            .FixedPanel = Windows.Forms.FixedPanel.Panel1
            .Panel2.AutoScroll = True

            Me.Controls.Add(pSplitFloorMain)
        End With
        ' Splits the top strip into the corner area, FirstCellWidth wide, and the header row area.
        Dim pSplitFirstCol As New SplitContainer
        With pSplitFirstCol
            .Orientation = Orientation.Vertical
            .Dock = System.Windows.Forms.DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = Me.FirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = Windows.Forms.FixedPanel.Panel1
            pSplitFloorMain.Panel1.Controls.Add(pSplitFirstCol)
        End With
        ' Splits the lower area into the first column, FirstCellWidth wide, and the scrolling
        ' body, whose Panel2 becomes m_pnlRoomIn.
        Dim pSplitRoom As New SplitContainer
        With pSplitRoom
            .Orientation = Orientation.Vertical
            .Dock = System.Windows.Forms.DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = Me.FirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = Windows.Forms.FixedPanel.Panel1
            pSplitFloorMain.Panel2.Controls.Add(pSplitRoom)
            .Panel2.AutoScroll = True
        End With

        Dim pSplitPanelFirstRow As Panel
        Dim pSplitPanelRoom As Panel
        Dim pSplitPanelFirstCol As Panel
        Dim pSplitPanelFloor As Panel
        '初始化控件
        pSplitPanelFirstCol = pSplitFirstCol.Panel1
        pSplitPanelFirstRow = pSplitFirstCol.Panel2
        pSplitPanelFloor = pSplitRoom.Panel1
        pSplitPanelRoom = pSplitRoom.Panel2

        Dim iFirstRowColNum As Integer = 0

        '查找第一行面板的高度
        iCellHeight = Me.FirstCellHeight

        '第一行最大几列
        iFirstCellMaxCol = 0
        '第一行最大几列
        iMaxCellRowNum = 0

        '查找第一行最大列数及所在的行数
        iSplitRowCols = 0
        ' iFirstCellMaxCol becomes the largest total cell count over the split rows; split rows
        ' with Cols {2, 3} and {1, 1} give 5. iSplitRowCols keeps the total of the last split row,
        ' and the unsplit branch later tests it against zero.
        iColCount = 0
        For iRowCount = 2 To m_iRows + 1
            If Me.m_bRowSplitByFirstRow(iRowCount - 2) Then
                iSplitRowCols = 0
                For iColCount = 2 To (Me.m_iFirstRowColNum + 1)
                    iSplitRowCols = iSplitRowCols + Me.m_iCols(iRowCount - 2, iColCount - 2)
                Next
                If iSplitRowCols > iFirstCellMaxCol Then iFirstCellMaxCol = iSplitRowCols
            End If
        Next

        '不再判断是否第一行有值，一定要选中行或字段。

        '按照第一行最大列数计算单元格的宽度
        If iFirstCellMaxCol = 0 Then
            ' With no split rows, the header columns share the width evenly: (490 - 15 - 2 * 3) /
            ' 3 = 156.33, stored as 156.
            iCellWidth = (iPanelWidth - Me.FirstCellWidth - Me.m_iFirstRowColSep * Me.m_iFirstRowColNum) / Me.m_iFirstRowColNum
            If iCellWidth < Me.MinCellWidth Then
                iCellWidth = Me.MinCellWidth
            End If
        Else
            ' With split rows, iAvgWidth is one body sub-cell's width when the widest split row
            ' fills the width: (490 - 15 - 2 * 5) / 5 = 93.
            iAvgWidth = (iPanelWidth - Me.FirstCellWidth - Me.m_iFirstRowColSep * iFirstCellMaxCol) / iFirstCellMaxCol
            If iAvgWidth < Me.MinCellWidth Then
                iAvgWidth = Me.MinCellWidth
            End If
        End If

        '添加第一个空白单元格
        iColCount = 0
        iRowCount = 0

        '首列首行的长宽
        iFirstRowStartX = 0
        iFirstRowStartY = 0

        iColWidth = Me.FirstCellWidth
        iRowHeight = Me.FirstCellHeight

        ' The corner cell (1, 1) goes alone into the fixed corner panel.
        cellTemp = New FCCell
        With cellTemp
            .Location = New Point(iFirstRowStartX, iFirstRowStartY)
            .Size = New Size(iColWidth, iRowHeight)
            .Row = 1
            .Col = 1
            .Cols = 2
            .Text = String.Empty
            .Enabled = True
            .AddLab()
        End With
        Call AddLabelEvent(cellTemp)
        m_aryLabs.Add(cellTemp)
        pSplitPanelFirstCol.Controls.Add(cellTemp)


        iFirstRowStartX = 0
        iFirstRowStartY = 0

        '第一行
        Dim oPanelRow As New Panel
        iLastCell = 0

        Dim aryCellRow As List(Of FCCell) = New List(Of FCCell)
        ' Header cells are placed left to right, each starting after the previous cell's width
        ' plus the header gap.
        For iColCount = 2 To Me.m_iFirstRowColNum + 1
            If iColCount = 2 Then
                iFirstRowStartX = 0
            Else
                iFirstRowStartX = iFirstRowStartX + (iColWidth + m_iFirstRowColSep)
            End If

            '查找当前的最大列数
            iMaxCellRowNum = 0
            ' The largest split-row count under this header column sets its width.
            For iRowCount = 2 To Me.m_iRows + 1
                If Me.m_bRowSplitByFirstRow(iRowCount - 2) Then
                    iCellCols = Me.m_iCols(iRowCount - 2, iColCount - 2)
                    If iCellCols > iMaxCellRowNum Then
                        iMaxCellRowNum = iCellCols
                    End If
                End If
            Next

            ' When no row is split, every header cell takes the even share worked out above.
            ' Otherwise, when no split row uses this header column, the previous column's width is
            ' reused; the first column falls back to FirstCellWidth.
            If iMaxCellRowNum = 0 Then
                If iFirstCellMaxCol = 0 Then iColWidth = iCellWidth
            Else
                ' Room for that many sub-cells plus the gaps between them: 2 * 93 + 1 * 2 = 188.
                iColWidth = iMaxCellRowNum * iAvgWidth + (iMaxCellRowNum - 1) * Me.m_iFirstRowColSep
            End If

            cellTemp = New FCCell
            With cellTemp
                .Location = New Point(iFirstRowStartX, iFirstRowStartY)
                If Me.ShowFirstRow Then
                    .Size = New Size(iColWidth, iRowHeight)
                Else
                    .Size = New Size(iColWidth, 0)
                End If
                .Row = 1
                .Col = iColCount
                .Text = String.Empty
                .Enabled = True
                If iColCount = Me.m_iFirstRowColNum + 1 Then
                    .Visible = Me.m_bShowFirstRowLastCol
                Else
                    .Visible = True
                End If
            End With
            Call AddLabelEvent(cellTemp)
            m_aryLabs.Add(cellTemp)
            aryCellRow.Add(cellTemp)
        Next
        ' Header cells share one inner panel so scrolling can move them together.
        oPanelRow.Controls.AddRange(aryCellRow.ToArray())

        ' The inner panel's width ends at the right edge of the last header cell.
        iLastCell = iFirstRowStartX + iColWidth
        With oPanelRow
            .AutoScroll = False
            .Location = New Point(0, 0)
            .Width = iLastCell
            .Height = Me.FirstCellHeight
        End With
        pSplitPanelFirstRow.Controls.Add(oPanelRow)
        m_pnlCellIn = oPanelRow

        iFirstRowStartX = 0
        iFirstRowStartY = 0

        iColWidth = Me.FirstCellWidth
        Dim oPanelCol As New Panel
        Dim iLastCellCol As Integer = 0
        Dim aryCellCol As List(Of FCCell) = New List(Of FCCell)
        For iRowCount = 2 To m_iRows + 1
            ' Y is computed before iRowHeight takes CellHeight, so the first row sits at 0
            ' whatever the header height is; with CellHeight 20, rows 2, 3 and 4 sit at 0, 22 and
            ' 44.
            iFirstRowStartY = (iRowHeight + m_iColSep) * (iRowCount - 2)
            iRowHeight = m_iCellHeight
            cellTemp = New FCCell
            With cellTemp
                .Location = New Point(iFirstRowStartX, iFirstRowStartY)
                .Size = New Size(iColWidth, iRowHeight)
                .Row = iRowCount
                .Col = 1
                .Cols = 2
                .Text = String.Empty
                .Enabled = True
                .AddLab()
            End With
            Call AddLabelEvent(cellTemp)
            m_aryLabs.Add(cellTemp)
            aryCellCol.Add(cellTemp)
        Next
        oPanelCol.Controls.AddRange(aryCellCol.ToArray())
        ' The inner panel's height reaches the bottom of the last first-column cell.
        iLastCellCol = iFirstRowStartY + iRowHeight
        With oPanelCol
            .AutoScroll = False
            .Location = New Point(0, 0)
            .Width = Me.FirstCellWidth
            .Height = iLastCellCol
        End With
        pSplitPanelFloor.Controls.Add(oPanelCol)
        m_pnlFloorIn = oPanelCol


        '按行填写
        iFirstRowStartX = 0
        iFirstRowStartY = 0
        iSecondRowStartX = 0
        iSecondRowStartY = 0

        '列数
        iColCount = 0
        '行数
        iRowCount = 0
        '行高
        iRowHeight = 0
        Dim iMaxMinRowHeight As Integer = 0
        Dim iMaxMaxRowHeight As Integer = 0

        Dim iTempHeight As Integer = 0

        Dim cellLast As FCCell = Nothing
        Dim cellTempZero As FCCell = Nothing

        Dim iHistoryWidth As Integer = 0

        Dim iCol As Integer = 0
        iCellCols = 0

        '当前单元格列上最大值
        Dim iCurRealCol As Integer = 0
        Dim aryCells As List(Of FCCell) = New List(Of FCCell)
        For iRowCount = 2 To m_iRows + 1
            iTempHeight = 0
            iHistoryWidth = 0

            iCol = 0
            iRowCols = 0
            iCurRealCol = 0

            cellLast = Nothing
            ' Each body row takes its Y and height from its first-column cell, so body rows line
            ' up with the first column.
            cellTempZero = Me.GetCell(iRowCount, 1)
            iFirstRowStartY = cellTempZero.Location.Y
            iRowHeight = cellTempZero.Height
            If Me.m_bRowSplitByFirstRow(iRowCount - 2) Then
                ' Body columns are numbered from 2 and keep counting across header columns for the
                ' whole row.
                iCol = 1
                For iColCount = 2 To Me.m_iFirstRowColNum + 1
                    cellLast = Me.GetCell(1, iColCount)

                    iRowCols = Me.m_iCols(iRowCount - 2, iColCount - 2)
                    If iRowCols > 0 Then
                        ' Splits this header cell's width among its sub-cells: width 188, 3
                        ' sub-cells and gap 2 give (188 - 4) / 3 = 61.33, stored as 61. A count of
                        ' 0 makes no cells under this header column.
                        iColWidth = (cellLast.Width - (iRowCols - 1) * Me.m_iCellSep) / iRowCols

                    End If

                    '一个行列宽度相加
                    For iCellCounter = 1 To iRowCols
                        If iCellCounter = 1 Then
                            iFirstRowStartX = cellLast.Location.X
                        Else
                            iFirstRowStartX = iFirstRowStartX + (iColWidth + Me.m_iCellSep)
                        End If
                        If iCellCounter = iRowCols Then
                            ' The last sub-cell absorbs rounding so the group ends at the header's
                            ' right edge: 188 - 2 * (2 + 61) = 62, with cells at offsets 0, 63 and
                            ' 126.
                            iColWidth = cellLast.Width - (iRowCols - 1) * (Me.m_iCellSep + iColWidth)
                        End If
                        cellTemp = New FCCell
                        With cellTemp
                            .Location = New Point(iFirstRowStartX, iFirstRowStartY)
                            .Size = New Size(iColWidth, iRowHeight)
                            .Row = iRowCount
                            iCol = iCol + 1
                            .Col = iCol
                            .Text = String.Empty
                            .Enabled = True
                        End With
                        Call AddLabelEvent(cellTemp)
                        m_aryLabs.Add(cellTemp)
                        aryCells.Add(cellTemp)
                    Next
                Next
            Else
                iTempHeight = 0
                ' Unsplit rows start at the first header cell and ignore header column boundaries.
                cellLast = Me.GetCell(1, 2)

                ' Unsplit rows take their cell count from column 0 of Cols only.
                iRowCols = Me.m_iCols(iRowCount - 2, 0)
                ' If no row is split, or the last split row counted had no cells, the row shares
                ' the available width as the header does; otherwise it spans the header cells'
                ' widths plus the gaps between shown header columns.
                If iSplitRowCols = 0 Then
                    iColWidth = (iPanelWidth - Me.FirstCellWidth - Me.m_iFirstRowColSep * iRowCols) / iRowCols
                Else
                    Dim iDisplayColCount As Integer = m_iFirstRowColNum
                    If Me.ShowFirstRowLastCol = False Then
                        iDisplayColCount -= 1
                    End If
                    '获取第一行所有单元格的宽度
                    Dim iAllRowWidth As Integer = 0
                    For iCount As Integer = 0 To m_iFirstRowColNum - 1
                        iAllRowWidth += GetCell(1, iCount + 2).Width
                    Next
                    ' For example, header widths 188 and 93 with two shown columns and 4 cells
                    ' give (281 + 2 - 6) / 4 = 69.25, stored as 69.
                    iColWidth = (iAllRowWidth + (iDisplayColCount - 1) * Me.m_iFirstRowColSep - (iRowCols - 1) * Me.m_iCellSep) / iRowCols
                End If
                If iColWidth < Me.MinCellWidth Then
                    iColWidth = Me.MinCellWidth
                End If
                iCol = 1
                For iCellCounter = 1 To iRowCols
                    If iCellCounter = 1 Then
                        iFirstRowStartX = cellLast.Location.X
                    Else
                        iFirstRowStartX = iFirstRowStartX + (iColWidth + Me.m_iCellSep)
                    End If
                    cellTemp = New FCCell
                    With cellTemp
                        .Location = New Point(iFirstRowStartX, iFirstRowStartY)
                        .Size = New Size(iColWidth, iRowHeight)
                        .Row = iRowCount
                        iCol = iCol + 1
                        .Col = iCol
                        .Text = String.Empty
                        .Enabled = True
                    End With
                    Call AddLabelEvent(cellTemp)
                    m_aryLabs.Add(cellTemp)
                    aryCells.Add(cellTemp)
                Next

            End If

            If iFirstRowStartX = iColWidth Then
                iMaxCellRowNum = -1
            Else
                iMaxCellRowNum = 0
            End If
            If iMaxCellRowNum > iFirstCellMaxCol Then
                iFirstCellMaxCol = iMaxCellRowNum
            End If
        Next

        '将单元格添加到房间分割器中
        Call UICommon.CtrlFun.AddControls(pSplitPanelRoom, aryCells.ToArray)
        iLastCellCol = iFirstRowStartY + iRowHeight
        iMaxWidth = iLastCellCol
        ' Each build attaches these handlers to the new body panel; the earlier panel went with
        ' the disposed split container.
        m_pnlRoomIn = pSplitPanelRoom

        AddHandler m_pnlRoomIn.Scroll, AddressOf pnlScroll
        AddHandler m_pnlRoomIn.SizeChanged, AddressOf pnlSizeChanged

        Return True
    End Function

    ''' <summary>
    ''' Attaches the current value of each public handler field, so the fields must be set before
    ''' CreateGrid; later assignments do not reach cells already built.
    ''' </summary>
    Private Sub AddLabelEvent(ByRef lab As FCCell)
        AddHandler lab.DoubleClick, Me.CellDoubleClick
        AddHandler lab.Click, Me.CellClick
        AddHandler lab.MouseEnter, Me.CellMouseEnter
        AddHandler lab.MouseLeave, Me.CellMouseLeave
        AddHandler lab.MouseUp, Me.CellMouseUp
        lab.FCCellSelectChanged = Me.CellSelectChanged
    End Sub

    ''' <summary>
    ''' 设置每个单元格的值
    ''' </summary>
    ''' <param name="iRow">index</param>
    ''' <param name="iCol">index</param>
    ''' <param name="strDisplay">显示的字符</param>
    ''' <param name="objValue">value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCellValue(ByVal iRow As Integer, ByVal iCol As Integer, ByVal strDisplay As String, ByVal objValue As Object) As Boolean
        ' Finds the cell by row and column and stores the display text and Data; Data is what
        ' GetCell(Object), GetCells and GetSelCellsData later match or return. Returns False when
        ' no such cell exists.
        Dim tmpCell As FCCell = GetCell(iRow, iCol)
        If tmpCell Is Nothing Then Return False
        With tmpCell
            .Text = strDisplay
            .Data = objValue
        End With
        Return True
    End Function

    ''' <summary>
    ''' set one cell's color
    ''' </summary>
    ''' <param name="iRow">index</param>
    ''' <param name="iCol">index</param>
    ''' <param name="color1">new fore color</param>
    ''' <param name="bUnSel">is set color and unselect others</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCellColor(ByVal iRow As Integer, ByVal iCol As Integer, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        ' Returns False if no cell sits at that position; otherwise it works like SetCellsColor
        ' with one cell.
        Dim tmpCell As FCCell = GetCell(iRow, iCol)
        If tmpCell Is Nothing Then Return False
        Return SetCellsColor(New FCCell() {tmpCell}, color1, bUnSel)
    End Function

    Public Function SetCellColor(ByVal cell1 As FCCell, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Return SetCellsColor(New FCCell() {cell1}, color1, bUnSel)
    End Function

    ''' <summary>
    ''' Finds the cell by the string form of its Data before coloring it.
    ''' </summary>
    Public Function SetCellColor(ByVal obj As Object, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        Return SetCellsColor(New FCCell() {GetCell(obj)}, color1, bUnSel)
    End Function

    ''' <summary>
    ''' set multi cells color
    ''' </summary>
    ''' <param name="ary">multi cells data</param>
    ''' <param name="color1">new fore color</param>
    ''' <param name="bUnSel">is set color and unselect others</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCellsColor(ByVal ary As System.Collections.ArrayList, ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        ' Cells are resolved in grid order, not in the order of ary, and values that match no cell
        ' are dropped.
        Dim tmpCells As FCCell() = GetCells(ary)
        Return SetCellsColor(tmpCells, color1, bUnSel)
    End Function

    ''' <summary>
    ''' set cells' color
    ''' </summary>
    ''' <param name="cells">all seted cells</param>
    ''' <param name="color1">new fore color</param>
    ''' <param name="bUnSel">is set color and unselect others</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCellsColor(ByVal cells As FCCell(), ByVal color1 As System.Drawing.Color, ByVal bUnSel As Boolean) As Boolean
        ' bUnSel clears the earlier selection first, which gives single selection; False adds to
        ' it. A cell joins the selection list once however often it is colored, and the result is
        ' always True.
        If bUnSel Then
            Me.UnSelectSelCells()
        End If
        Dim tmpCell As FCCell
        For Each tmpCell In cells
            If Not (m_aryLastSelCells.Contains(tmpCell)) Then
                m_aryLastSelCells.Add(tmpCell)
            End If
            tmpCell.SetCellColor(color1)
            tmpCell.Selected = True
        Next
        Return True
    End Function

    ''' <summary>
    ''' unselect all cells
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnSelectAllCells()
        ' Resets every cell, selected or not, through UnSelectCell, which also empties the
        ' selection list.
        Dim tmpCell As FCCell = Nothing
        For Each tmpCell In m_aryLabs
            Call UnSelectCell(tmpCell)
        Next
    End Sub

    ''' <summary>
    ''' Unselect all selected cell
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnSelectSelCells()
        If m_aryLastSelCells.Count = 0 Then Return
        Dim tmpCell As FCCell = Nothing
        ' Walks backwards because UnSelectCell removes each cell from this same list; a forward
        ' For Each would fail once the list changes.
        For iCount As Integer = m_aryLastSelCells.Count - 1 To 0 Step -1
            tmpCell = m_aryLastSelCells.Item(iCount)
            Call UnSelectCell(tmpCell)
        Next
    End Sub

    ''' <summary>
    ''' unslected and reset color 
    ''' </summary>
    ''' <param name="cell"></param>
    ''' <remarks></remarks>
    Public Sub UnSelectCell(ByRef cell As FCCell)
        ' Restores the cell's earlier color through FCCell and clears its flag, whether or not it
        ' was in the selection list.
        If m_aryLastSelCells.Contains(cell) Then
            m_aryLastSelCells.Remove(cell)
        End If
        cell.ResetLastColor()
        cell.Selected = False
    End Sub

    ''' <summary>
    ''' unslected and reset color 
    ''' </summary>
    ''' <param name="obj">unique value</param>
    ''' <remarks></remarks>
    Public Sub UnSelectCell(ByVal obj As Object)
        ' Finds the cell by its Data and does nothing when no cell matches.
        Dim Cell As FCCell = GetCell(obj)
        If Not Cell Is Nothing Then
            Call UnSelectCell(Cell)
        End If
    End Sub

    ''' <summary>
    ''' unselected and reset color by given cell
    ''' </summary>
    ''' <param name="cells"></param>
    ''' <remarks></remarks>
    Public Sub UnSelectCells(ByRef cells As FCCell())
        ' Each given cell is reset even if it was not selected.
        For Each Cell As FCCell In cells
            Call UnSelectCell(Cell)
        Next
    End Sub

    ''' <summary>
    ''' unselect cell by given data array
    ''' </summary>
    ''' <param name="ary">data array</param>
    ''' <remarks></remarks>
    Public Sub UnSelectCells(ByVal ary As System.Collections.ArrayList)
        Dim tmpCells As FCCell() = GetCells(ary)
        ' An empty list, or values that match no cell, change nothing.
        If Not (tmpCells Is Nothing) AndAlso tmpCells.Length > 0 Then
            For Each Cell As FCCell In tmpCells
                Call UnSelectCell(Cell)
            Next
        End If
    End Sub

    ''' <summary>
    ''' get cell by index
    ''' </summary>
    ''' <param name="iRow">index</param>
    ''' <param name="iCol">index</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCell(ByVal iRow As Integer, ByVal iCol As Integer) As FCCell
        ' Linear scan of the cell list: row 1 holds the corner and header, column 1 the first
        ' column, and body cells start at column 2. Returns Nothing when the pair is absent,
        ' including before CreateGrid.
        Dim tmpCell As FCCell = Nothing
        For iCount As Integer = 0 To m_aryLabs.Count - 1
            tmpCell = m_aryLabs(iCount)
            If Not tmpCell.Row = iRow Then
                Continue For
            End If
            If Not tmpCell.Col = iCol Then
                Continue For
            Else
                Return tmpCell
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' get all selected cell
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelCells() As FCCell()
        ' Returns a copy in selection order; with nothing selected the array has length 0.
        m_aryLastSelCells.TrimToSize()
        Dim aryResult(m_aryLastSelCells.Count - 1) As FCCell
        m_aryLastSelCells.CopyTo(aryResult)
        Return aryResult
    End Function

    ''' <summary>
    ''' get all selected cell's data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelCellsData() As System.Collections.ArrayList

        ' Data of each selected cell in selection order; cells without Data contribute Nothing.
        Dim aryResult As System.Collections.ArrayList = New System.Collections.ArrayList
        For Each cellTemp As FCCell In m_aryLastSelCells
            aryResult.Add(cellTemp.Data)
        Next
        aryResult.TrimToSize()
        Return aryResult
    End Function

    ''' <summary>
    ''' 根据给出的值获取单元格
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCell(ByVal obj As Object) As FCCell
        ' Returns the first cell in creation order whose Data has the same ToString text as obj,
        ' so 5 and "5" match. Cells with no Data are skipped, and obj must not be Nothing once any
        ' cell has Data.
        Dim bFind As Boolean = False
        Dim cell As FCCell = Nothing
        bFind = False
        Dim iCount As Integer = m_aryLabs.Count
        Dim objTemp As Object = Nothing
        For i As Integer = 0 To iCount - 1
            cell = m_aryLabs(i)
            objTemp = cell.Data
            If Not objTemp Is Nothing Then
                If objTemp.ToString = obj.ToString Then
                    bFind = True
                    Exit For
                End If
            End If
        Next
        If bFind Then
            Return cell
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' 获取所有cell中符合的Cell
    ''' </summary>
    ''' <param name="ary"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCells(ByVal ary As System.Collections.ArrayList) As FCCell()

        Dim bFind As Boolean = False
        Dim cell As FCCell = Nothing
        bFind = False
        Dim iCount As Integer = m_aryLabs.Count
        Dim objTemp As Object = Nothing
        Dim aryResult As System.Collections.ArrayList = New System.Collections.ArrayList
        ' The loop's end value is evaluated once before the loop starts, so reusing iCount as the
        ' counter still visits every cell.
        For iCount = 0 To iCount - 1
            cell = m_aryLabs(iCount)
            objTemp = cell.Data
            If Not objTemp Is Nothing Then
                ' Exit For after a match adds each cell at most once, even if ary repeats a value.
                For Each objvalue In ary
                    If objvalue.ToString = objTemp.ToString Then
                        aryResult.Add(cell)
                        Exit For

                    End If
                Next
            End If
        Next
        aryResult.TrimToSize()
        Dim aryResultO(aryResult.Count - 1) As FCCell
        aryResult.CopyTo(aryResultO)
        Return aryResultO
    End Function

    ''' <summary>
    ''' get all cells
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllCells() As FCCell()
        ' Snapshot copy in creation order; changing the returned array does not alter the grid's
        ' list.
        Dim aryResult(m_aryLabs.Count - 1) As FCCell
        m_aryLabs.CopyTo(aryResult)
        Return aryResult
    End Function

    ''' <summary>
    ''' Ensures that the top-left selected cell is visible within the grid.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EnsureVisible()

        ' Needs a built grid, since it scrolls the body panel.
        If m_aryLastSelCells Is Nothing OrElse m_aryLastSelCells.Count = 0 Then
            Return
        End If
        Dim iMinRowValue As Integer = Integer.MaxValue
        Dim iMinColValue As Integer = Integer.MaxValue
        Dim talCell As FCCell = Nothing
        ' A cell replaces the pick only if both its row and its column are no greater than the
        ' current pick's, so the result depends on selection order: selecting (2, 5) then (3, 2)
        ' keeps (2, 5).
        For Each cellTemp As FCCell In m_aryLastSelCells
            If cellTemp.Row <= iMinRowValue AndAlso cellTemp.Col <= iMinColValue Then
                talCell = cellTemp
                iMinRowValue = cellTemp.Row
                iMinColValue = cellTemp.Col
            End If
        Next


        Dim iRoomWidth As Integer = m_pnlRoomIn.Width
        Dim iRoomHeight As Integer = m_pnlRoomIn.Height
        ' After the body scrolls to the cell, the header panels are moved by the scroll amounts,
        ' zero included, so they stay aligned.
        m_pnlRoomIn.ScrollControlIntoView(talCell)
        Dim iValue As Integer = m_pnlRoomIn.VerticalScroll.Value
        If iValue >= 0 Then
            SetFloorPanel(New System.Drawing.Point(0, 0 - iValue))
        End If
        Dim iValue2 As Integer = m_pnlRoomIn.HorizontalScroll.Value
        If iValue2 >= 0 Then
            SetCellPanel(New System.Drawing.Point(0 - iValue2, 0))
        End If
        Me.Parent.Refresh()
    End Sub
#End Region

#Region "Shared Members or Events"
    ''' <summary>
    ''' Public delegate fields, not events; CreateGrid wires their current values into each cell, so
    ''' assign them before building.
    ''' </summary>
    Public CellDoubleClick As EventHandler
    Public CellClick As EventHandler
    Public CellMouseEnter As EventHandler
    Public CellMouseLeave As EventHandler
    ''' <summary>
    ''' Wired to each cell's MouseUp; CtrlKey, ShiftKey and AltKey can be read inside it.
    ''' </summary>
    Public CellMouseUp As System.Windows.Forms.MouseEventHandler
    ''' <summary>
    ''' Handed to each cell's FCCellSelectChanged when the cell is built.
    ''' </summary>
    Public CellSelectChanged As EventHandler
#End Region

End Class
