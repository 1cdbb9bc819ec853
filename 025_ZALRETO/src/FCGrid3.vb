''' <summary>
''' Builds a grid of FCCell controls inside the panel: a fixed header strip of columns along the
''' top, a fixed strip of row headers down the left, and a scrolling body where each row is either
''' divided into sub-cells under each header column or spread evenly across the whole width. Rows,
''' Cols, RowSplitByFirstRow and FirstRowColNum must be set and agree before CreateGrid runs; it
''' checks them, discards any earlier build, nests three SplitContainers and places the cells. Cells
''' are then found by Row/Col or by Data through linear scans of one shared cell list, and their
''' mouse events are re-raised as the grid's own events. A selection list remembers the cells
''' coloured with bSel, so the next selection or UnSelectSelCells can restore their previous
''' colours.
''' </summary>
Public Class FCGrid3
    Inherits Panel

    '-------------------------------------------------------------------------------

    Public Event CellDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Each of these events, like CellDoubleClick above, is re-raised from a cell handler with the
    ''' FCCell that fired it as sender and the original event args.
    ''' </summary>
    Public Event CellClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CellMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CellMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CellMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)

    '-------------------------------------------------------------------------------

    Public Sub New()
        MyBase.New()

        ' No cells or panels exist after construction; the grid stays empty until CreateGrid is
        ' called.
        BorderStyle = BorderStyle.None
    End Sub

    '-------------------------------------------------------------------------------

    Private m_iRows As Int32 = 1
    ''' <summary>
    ''' One flag per body row: True divides the row into sub-cells under each header column, False
    ''' spreads it across the whole width.
    ''' </summary>
    Private m_bRowSplitByFirstRow() As Boolean
    ''' <summary>
    ''' Sub-cell counts indexed (row - 2, header column - 2), so both dimensions are 0-based here
    ''' while cell Row/Col values start at 1. A row that is not split reads only its column 0 entry.
    ''' </summary>
    Private m_iCols(,) As Int32
    ''' <summary>
    ''' Every cell CreateGrid builds, in creation order: header cells, then the corner and row
    ''' headers, then body cells. Every lookup scans this list in that order.
    ''' </summary>
    Private m_aryLabs As New ArrayList
    ''' <summary>
    ''' These three separators have no setters, so they keep the value 2.
    ''' </summary>
    Private m_iFirstRowColSep As Int32 = 2
    Private m_iCellSep As Int32 = 2
    ''' <summary>
    ''' Despite the name, this is the vertical gap between consecutive body rows.
    ''' </summary>
    Private m_iColSep As Int32 = 2
    Private m_iMinCellWidth As Int32 = 20
    Private m_iFirstCellWidth As Int32 = 15
    Private m_iFirstCellHeight As Int32 = 15
    Private m_iFirstRowColNum As Int32 = 1
    Private m_bShowFirstRow As Boolean = True
    ''' <summary>
    ''' Subtracted from Width to get the width that header columns share.
    ''' </summary>
    Private m_iWidthMinus As Int32 = 8
    Private m_iHeightMinus As Int32 = 5
    ''' <summary>
    ''' With this default of 0, body rows and their row headers are laid out with zero height until
    ''' CellHeight is set.
    ''' </summary>
    Private m_iCellHeight As Int32 = 0
    ''' <summary>
    ''' Holds only cells coloured through SetCellsColor with bSel True; the unselect methods empty
    ''' it.
    ''' </summary>
    Private m_aryLastSelCells As New ArrayList

    ''' <summary>
    ''' Set by CreateGrid to the header strip, the row header strip and the scrolling body panel.
    ''' </summary>
    Private m_pnlCell As SplitterPanel
    Private m_pnlFloor As SplitterPanel
    Private m_pnlContext As SplitterPanel

    ''' <summary>
    ''' Only CreateGrid's validation failures write this, and a later successful build does not
    ''' clear it.
    ''' </summary>
    Private m_strLastError As String
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Public Property Rows() As Int32
        Get
            Return m_iRows
        End Get
        Set(ByVal Value As Int32)
            m_iRows = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be sized Rows by FirstRowColNum or CreateGrid fails.
    ''' </summary>
    Public Property Cols() As Int32(,)
        Get
            Return m_iCols
        End Get
        Set(ByVal Value As Int32(,))
            m_iCols = Value
        End Set
    End Property

    Public Property CellHeight() As Int32
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal Value As Int32)
            m_iCellHeight = Value
        End Set
    End Property

    Public Property FirstCellWidth() As Int32
        Get
            Return m_iFirstCellWidth
        End Get
        Set(ByVal Value As Int32)
            m_iFirstCellWidth = Value
        End Set
    End Property

    Public Property FirstCellHeight() As Int32
        Get
            Return m_iFirstCellHeight
        End Get
        Set(ByVal Value As Int32)
            m_iFirstCellHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' The number of header columns, which must match the second dimension of Cols.
    ''' </summary>
    Public Property FirstRowColNum() As Int32
        Get
            Return m_iFirstRowColNum
        End Get
        Set(ByVal Value As Int32)
            m_iFirstRowColNum = Value
        End Set
    End Property

    ''' <summary>
    ''' When False the header cells are given zero height, but the top strip keeps FirstCellHeight,
    ''' so that space stays empty.
    ''' </summary>
    Public Property ShowFirstRow() As Boolean
        Get
            Return m_bShowFirstRow
        End Get
        Set(ByVal Value As Boolean)
            m_bShowFirstRow = Value
        End Set
    End Property

    Public Property WidthMinus() As Int32
        Get
            Return m_iWidthMinus
        End Get
        Set(ByVal Value As Int32)
            m_iWidthMinus = Value
        End Set
    End Property

    Public Property HeightMinus() As Int32
        Get
            Return m_iHeightMinus
        End Get
        Set(ByVal Value As Int32)
            m_iHeightMinus = Value
        End Set
    End Property

    Public Property RowSplitByFirstRow() As Boolean()
        Get
            Return m_bRowSplitByFirstRow
        End Get
        Set(ByVal Value As Boolean())
            m_bRowSplitByFirstRow = Value
        End Set
    End Property

    Public Property MinCellWidth() As Int32
        Get
            Return m_iMinCellWidth
        End Get
        Set(ByVal Value As Int32)
            m_iMinCellWidth = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live internal list, not a copy, so changes made through it affect lookups.
    ''' </summary>
    Public ReadOnly Property CellCollection() As ArrayList
        Get
            Return m_aryLabs
        End Get

    End Property

    '-------------------------------------------------------------------------------

    Private Sub pnlScroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        ' Keeps the fixed strips in step with the body: a vertical scroll of the body moves the
        ' row header strip and a horizontal scroll moves the header strip, each to the body's new
        ' value.
        If Not (m_pnlFloor Is Nothing) Then
            If (e.ScrollOrientation = ScrollOrientation.VerticalScroll) Then
                ' AutoScroll is turned on only long enough to move the strip, then off again, so
                ' the strip never shows scroll bars of its own.
                m_pnlFloor.AutoScroll = True
                m_pnlFloor.AutoScrollPosition = New Point(m_pnlFloor.AutoScrollPosition.X, e.NewValue)
                ScrollControlIntoView(m_pnlFloor)
                m_pnlFloor.AutoScroll = False
            End If
        End If
        If Not (m_pnlCell Is Nothing) Then
            If (e.ScrollOrientation = ScrollOrientation.HorizontalScroll) Then
                m_pnlCell.AutoScroll = True
                m_pnlCell.AutoScrollPosition = New Point(e.NewValue, m_pnlCell.AutoScrollPosition.Y)
                ScrollControlIntoView(m_pnlCell)
                m_pnlCell.AutoScroll = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False with LastError set when the dimensions disagree, otherwise True after
    ''' replacing every cell. Each rebuild starts a new cell list and clears the selection.
    ''' </summary>
    Public Function CreateGrid() As Boolean

        Dim iRows As Int32 = m_iCols.GetLength(0)
        Dim iCols As Int32
        Dim iColNum As Int32
        Dim iColsLen As Int32
        Dim iColsMax As Int32
        Dim iColOtherMax As Int32
        Dim iCell As Int32
        Dim iRow As Int32
        Dim iCol As Int32
        Dim iSub As Int32
        Dim lab As FCCell
        Dim iWidth0 As Int32
        Dim iHeight0 As Int32
        Dim iIndex1 As Int32

        Dim pnlSplit1 As SplitterPanel
        Dim pnlSplit2 As SplitterPanel
        Dim pnlSplit3 As SplitterPanel
        Dim pnlSplit4 As SplitterPanel

        Dim ctlSplit1 As SplitContainer
        Dim ctlSplit2 As SplitContainer
        Dim ctlSplit3 As SplitContainer

        Dim iHeight As Int32
        Dim iWidth As Int32

        Dim i As Int32
        Dim j As Int32
        Dim cols As Int32

        ' Three size checks run before anything is cleared, so a failed call leaves the previous
        ' grid and its cells untouched.
        If (iRows <> m_iRows) Then
            m_strLastError = "列的个数不等于行数."
            Return False
        End If

        iColNum = m_iCols.GetLength(1)
        If (iColNum <> m_iFirstRowColNum) Then
            m_strLastError = "每行的列数不等于第一行对应的列数."
            Return False
        End If

        If (m_bRowSplitByFirstRow.Length <> m_iRows) Then
            m_strLastError = "每行平分参数个数不等于总行数."
            Return False
        End If

        m_aryLabs.Clear()
        m_aryLastSelCells.Clear()
        ' A rebuild disposes the earlier build's panels and cells, which takes them off the grid.
        For Each ctlOld As SplitContainer In Me.Controls.OfType(Of SplitContainer)().ToArray()
            ctlOld.Dispose()
        Next

        ' Available width for the header columns; the height result is not used for placement
        ' later.
        iWidth = Width - m_iWidthMinus
        iHeight = Height - m_iHeightMinus

        iWidth0 = 0
        iHeight0 = 0
        iColOtherMax = 0
        iCell = 0
        lab = Nothing

        ' Top and bottom halves: the top is fixed at FirstCellHeight and the bottom scrolls.
        ctlSplit1 = New SplitContainer
        With ctlSplit1

            .Orientation = Orientation.Horizontal
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellHeight
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1
            .Panel2.AutoScroll = True

            Me.Controls.Add(ctlSplit1)

        End With


        ' The top half splits into the corner cell (left, FirstCellWidth wide) and the header
        ' strip.
        ctlSplit2 = New SplitContainer
        With ctlSplit2

            .Orientation = Orientation.Vertical
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1

            ctlSplit1.Panel1.Controls.Add(ctlSplit2)

        End With


        ' The bottom half splits into the row header strip and the scrolling body, with the same
        ' fixed left width as the top so columns line up.
        ctlSplit3 = New SplitContainer
        With ctlSplit3

            .Orientation = Orientation.Vertical
            .Dock = DockStyle.Fill
            .SplitterWidth = 1
            .SplitterDistance = m_iFirstCellWidth
            .IsSplitterFixed = True
            .FixedPanel = FixedPanel.Panel1

            ctlSplit1.Panel2.Controls.Add(ctlSplit3)
            .Panel2.AutoScroll = True

        End With

        pnlSplit1 = ctlSplit2.Panel1
        pnlSplit2 = ctlSplit2.Panel2

        pnlSplit3 = ctlSplit3.Panel1
        pnlSplit4 = ctlSplit3.Panel2

        m_pnlFloor = pnlSplit3
        m_pnlCell = pnlSplit2
        m_pnlContext = pnlSplit4

        ' Only the body has scroll bars, and pnlScroll mirrors its offsets onto the two strips.
        AddHandler pnlSplit4.Scroll, AddressOf pnlScroll


        ' 计算每行需要分割的列里面最大的列数
        iCell = m_iFirstCellHeight
        cols = 0
        iColsMax = 0
        ' Finds the largest total sub-cell count among split rows; e.g. a split row with counts
        ' {2,3,1} sums to 6. Rows that are not split are ignored.
        For i = 2 To m_iRows + 1
            If m_bRowSplitByFirstRow(i - 2) Then
                cols = 0
                For j = 2 To m_iFirstRowColNum + 1
                    cols = cols + m_iCols(i - 2, j - 2)
                Next j
                If cols > iColsMax Then
                    iColsMax = cols
                End If
            End If
        Next i

        ' Width available to columns is iWidth minus the corner and one separator per column. E.g.
        ' Width 508: 500 - 15 - 2*3 = 479. With no split rows each column gets 479/3 rounding to
        ' 160; otherwise the sub-cell unit is 479/6 rounding to 80. Both are raised to
        ' MinCellWidth if smaller.
        If iColsMax = 0 Then
            iColOtherMax = CType((iWidth - m_iFirstCellWidth - m_iFirstRowColSep * m_iFirstRowColNum) / m_iFirstRowColNum, Int32)
            If iColOtherMax < m_iMinCellWidth Then
                iColOtherMax = m_iMinCellWidth
            End If
        Else
            iCols = CType((iWidth - m_iFirstCellWidth - m_iFirstRowColSep * m_iFirstRowColNum) / iColsMax, Int32)
            If iCols < m_iMinCellWidth Then
                iCols = m_iMinCellWidth
            End If
        End If

        iWidth0 = 0
        iHeight0 = 0
        Dim icellWidth1 As Int32 = 0
        Dim ispaceNum1 As Int32 = 0

        For j = 2 To m_iFirstRowColNum + 1
            ' X adds the width iColOtherMax holds at this point, which is the previous column's
            ' width, and a separator to the previous column's X.
            If j > 2 Then iWidth0 = iWidth0 + iColOtherMax + m_iFirstRowColSep
            icellWidth1 = 0
            ' Each header column's width is set by the split row needing the most sub-cells under
            ' it: with maxima {2,3,1} and a unit of 80, widths are 160, 240, 80 and X positions 0,
            ' 162, 404.
            For i = 2 To m_iRows + 1
                If m_bRowSplitByFirstRow(i - 2) Then
                    ispaceNum1 = m_iCols(i - 2, j - 2)
                    If ispaceNum1 > icellWidth1 Then
                        icellWidth1 = ispaceNum1
                    End If
                End If
            Next i
            ' With no split row using this column, the width left by the previous column is
            ' reused. In the split case, before any column has a width, one sub-cell width is used.
            If icellWidth1 = 0 Then
                If iColOtherMax = 0 Then iColOtherMax = iCols
            Else
                iColOtherMax = icellWidth1 * iCols
            End If

            lab = New FCCell
            With lab
                .Location = New Point(iWidth0, iHeight0)
                ' Header cells get Row 1 and Col from 2 upward, so (1,1) stays free for the corner
                ' cell.
                If ShowFirstRow Then
                    .Size = New Size(iColOtherMax, iCell)
                Else
                    .Size = New Size(iColOtherMax, 0)
                End If
                .Row = 1
                .Col = j
                .Text = String.Empty
                .Enabled = True
            End With

            AddLabelEvent(lab)
            m_aryLabs.Add(lab)
            pnlSplit2.Controls.Add(lab)
        Next j

        ' Builds the corner cell (i = 1, in the top-left panel) and one row header per body row
        ' (in the left strip), all FirstCellWidth wide.
        iWidth0 = 0
        iHeight0 = 0
        iColOtherMax = m_iFirstCellWidth

        For i = 1 To m_iRows + 1
            If i = 1 Then
                iHeight0 = 0
                iCell = m_iFirstCellHeight
            Else
                ' At i = 2 iCell still holds FirstCellHeight, but the factor (i - 2) is 0 so the
                ' row starts at 0. From i = 3 it is CellHeight, giving tops 0, 22, 44 for height
                ' 20 and gap 2.
                iHeight0 = (iCell + m_iColSep) * (i - 2)
                iCell = m_iCellHeight
            End If

            lab = New FCCell
            With lab
                .Location = New Point(iWidth0, iHeight0)
                .Size = New Size(iColOtherMax, iCell)
                .Row = i
                .Col = 1
                .Cols = 2
                .Text = String.Empty
                .Enabled = True
                .AddLab()

            End With

            AddLabelEvent(lab)
            If i = 1 Then
                pnlSplit1.Controls.Add(lab)
            Else
                pnlSplit3.Controls.Add(lab)
            End If

            m_aryLabs.Add(lab)
        Next i

        Dim cell1 As FCCell = Nothing
        Dim cell2 As FCCell = Nothing
        iColsLen = 0
        iIndex1 = 0

        ' Each body row takes its top and height from its row header and its X positions from the
        ' header cells. Cols are numbered from 2 across the whole row, so they do not match header
        ' column numbers.
        For iRow = 2 To m_iRows + 1
            cell1 = GetCell(iRow, 1)
            iHeight0 = cell1.Location.Y
            iCell = cell1.Height
            If m_bRowSplitByFirstRow(iRow - 2) Then
                iIndex1 = 1
                For iCol = 2 To m_iFirstRowColNum + 1
                    cell2 = GetCell(1, iCol)

                    iColsLen = m_iCols(iRow - 2, iCol - 2)
                    If iColsLen > 0 Then
                        ' The header width is shared by the sub-cells after removing the gaps
                        ' between them: width 240 with 3 cells gives (240 - 4)/3, rounding to 79,
                        ' at X 162, 243, 324. A count of 0 adds no cells for that column.
                        iColOtherMax = (cell2.Width - (iColsLen - 1) * m_iCellSep) / iColsLen

                    End If

                    For iSub = 1 To iColsLen
                        If iSub = 1 Then
                            iWidth0 = cell2.Location.X
                        Else
                            iWidth0 = iWidth0 + (iColOtherMax + m_iCellSep)
                        End If

                        lab = New FCCell
                        With lab
                            .Location = New Point(iWidth0, iHeight0)
                            .Size = New Size(iColOtherMax, iCell)
                            .Row = iRow
                            iIndex1 = iIndex1 + 1
                            .Col = iIndex1
                            .Text = String.Empty
                            .Enabled = True

                        End With

                        AddLabelEvent(lab)
                        pnlSplit4.Controls.Add(lab)
                        m_aryLabs.Add(lab)
                    Next iSub
                Next iCol
            Else
                ' A row that is not split spans FirstRowColNum times the first header column's
                ' width plus one separator per column, divided among the count in its column 0
                ' entry. E.g. width 160, 3 columns, 4 cells: (480 + 6 - 6)/4 = 120, at X 0, 122,
                ' 244, 366.
                cell2 = GetCell(1, 2)
                iColsLen = m_iCols(iRow - 2, 0)
                iColOtherMax = (cell2.Width * m_iFirstRowColNum + m_iFirstRowColSep * m_iFirstRowColNum - (iColsLen - 1) * m_iCellSep) / iColsLen
                If iColOtherMax < m_iMinCellWidth Then
                    iColOtherMax = m_iMinCellWidth
                End If
                iIndex1 = 1
                For iSub = 1 To iColsLen
                    If iSub = 1 Then
                        iWidth0 = cell2.Location.X
                    Else
                        iWidth0 = iWidth0 + (iColOtherMax + m_iCellSep)
                    End If

                    lab = New FCCell
                    With lab
                        .Location = New Point(iWidth0, iHeight0)
                        .Size = New Size(iColOtherMax, iCell)
                        .Row = iRow
                        iIndex1 = iIndex1 + 1
                        .Col = iIndex1
                        .Text = String.Empty
                        .Enabled = True

                    End With

                    AddLabelEvent(lab)
                    pnlSplit4.Controls.Add(lab)
                    m_aryLabs.Add(lab)

                Next iSub
            End If
        Next iRow

        Return True

    End Function

    ''' <summary>
    ''' Connects the five cell events to the relays below, so every cell reports through the grid's
    ''' events.
    ''' </summary>
    Private Sub AddLabelEvent(ByRef lab As FCCell)
        AddHandler lab.DoubleClick, AddressOf FCCellDoubleClick
        AddHandler lab.Click, AddressOf FCCellClick
        AddHandler lab.MouseEnter, AddressOf FCCellMouseEnter
        AddHandler lab.MouseLeave, AddressOf FCCellMouseLeave
        AddHandler lab.MouseUp, AddressOf FCCellMouseUp
    End Sub

    Private Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellDoubleClick(sender, e)
    End Sub
    Private Sub FCCellClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellClick(sender, e)
    End Sub
    Private Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseEnter(sender, e)
    End Sub
    Private Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseLeave(sender, e)
    End Sub
    Private Sub FCCellMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent CellMouseUp(sender, e)
    End Sub

    '-------------------------------------------------------------------------------

    Public Function SetCellValue(ByVal iRow As Int32, ByVal iCol As Int32, ByVal strDisplay As String, ByVal objValue As Object) As Boolean
        ' Fills both the shown text and the Data value, which the Data-based lookups and
        ' GetSelCellsData later read. Returns False when no cell has that Row and Col.
        Dim cell As FCCell = GetCell(iRow, iCol)
        If cell Is Nothing Then Return False

        With cell
            .Text = strDisplay
            .Data = objValue
        End With
        Return True
    End Function

    ''' <summary>
    ''' Both overloads wrap a single cell and go through SetCellsColor, so the selection rules are
    ''' the same.
    ''' </summary>
    Public Function SetCellColor(ByVal iRow As Int32, ByVal iCol As Int32, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        Dim cell As FCCell = GetCell(iRow, iCol)
        If cell Is Nothing Then Return False
        Return SetCellsColor(New FCCell() {cell}, color1, bSel)
    End Function

    Public Function SetCellColor(ByVal cell1 As FCCell, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        Return SetCellsColor(New FCCell() {cell1}, color1, bSel)
    End Function

    ''' <summary>
    ''' Finds the cells whose Data is among the given objects, then colours them as below.
    ''' </summary>
    Public Function SetCellsColor(ByVal obj() As Object, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean

        Dim cells() As FCCell = GetCells(obj)
        Return SetCellsColor(cells, color1, bSel)
    End Function

    Public Function SetCellsColor(ByVal cells() As FCCell, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean

        Dim cell As FCCell

        ' With bSel, the cells selected last time get their previous colour back and the selection
        ' becomes exactly these cells. Without it they are coloured but the selection is left
        ' alone.
        If bSel Then
            UnSelectSelCells()
            m_aryLastSelCells.Clear()
        End If

        For Each cell In cells
            cell.SetCellColor(color1)
            If bSel Then
                m_aryLastSelCells.Add(cell)
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Linear scan of every cell. Row/Col pairs do not repeat within one build, so the first match
    ''' is the only one.
    ''' </summary>
    Public Function GetCell(ByVal iRow As Int32, ByVal iCol As Int32) As FCCell

        Dim lab As FCCell = Nothing
        Dim cnt As Int32 = m_aryLabs.Count
        Dim i As Int32

        For i = 0 To cnt - 1
            lab = m_aryLabs(i)
            If lab.Row = iRow AndAlso lab.Col = iCol Then
                Return lab
            End If
        Next i

        ' When nothing matches, this returns Nothing.
        Return Nothing
    End Function 'GetCell(Row,Col)

    Public Function GetSelCells() As FCCell()
        m_aryLastSelCells.TrimToSize()
        ' An empty selection gives a zero-length array, because the upper bound is -1.
        Dim celldatas() As FCCell = New FCCell(m_aryLastSelCells.Count - 1) {}
        m_aryLastSelCells.CopyTo(celldatas)
        Return celldatas

    End Function

    ''' <summary>
    ''' Data values of the selected cells, in the order they were selected.
    ''' </summary>
    Public Function GetSelCellsData() As Object()
        Dim ar As New ArrayList
        Dim c As FCCell
        For Each c In m_aryLastSelCells
            ar.Add(c.Data)
        Next ' c
        ar.TrimToSize()
        Dim cd() As Object = New Object(ar.Count - 1) {}
        ar.CopyTo(cd)

        Return cd
    End Function

    Public Function GetCell(ByVal obj As Object) As FCCell

        Dim lab As FCCell = Nothing
        Dim iFind As Boolean = False
        Dim cnt As Int32 = m_aryLabs.Count
        Dim i As Int32

        For i = 0 To cnt - 1
            lab = m_aryLabs(i)
            ' The first test requires both values to be Nothing or both to be set, and only then
            ' are they compared with VB's late-bound = operator.
            If ((lab.Data Is Nothing) = (obj Is Nothing)) AndAlso (lab.Data = obj) Then
                iFind = True
                Exit For
            End If
        Next i

        ' iFind is needed because lab still holds the last scanned cell when nothing matched.
        If iFind Then Return lab Else Return Nothing

    End Function

    Public Function GetCells(ByVal obj() As Object) As FCCell()

        Dim lab As FCCell = Nothing
        Dim iFind As Boolean = False
        Dim cnt As Int32 = m_aryLabs.Count
        Dim ar As New ArrayList
        Dim i As Int32

        For i = 0 To cnt - 1
            lab = m_aryLabs(i)
            ' Matching uses Array.IndexOf, so Object.Equals decides. Results follow the cell list
            ' order, not obj's order, and each cell appears at most once even if obj repeats a
            ' value.
            If (Array.IndexOf(obj, lab.Data) >= 0) Then
                ar.Add(lab)
            End If
        Next i

        ar.TrimToSize()
        Dim cds() As FCCell = New FCCell(ar.Count - 1) {}
        ar.CopyTo(cds)

        Return cds

    End Function

    '-------------------------------------------------------------------------------

    Public Sub UnSelectCells()
        ' Resets every cell in the grid, not only the tracked selection, then forgets the
        ' selection.
        Dim iLab As FCCell = Nothing

        For Each iLab In m_aryLabs
            iLab.ResetLastColor()
        Next iLab

        m_aryLastSelCells.Clear()

    End Sub

    ''' <summary>
    ''' Resets only the cells tracked as selected, and returns at once when there are none.
    ''' </summary>
    Public Sub UnSelectSelCells()

        If m_aryLastSelCells.Count = 0 Then Exit Sub

        Dim lab As FCCell = Nothing

        For Each lab In m_aryLastSelCells
            lab.ResetLastColor()
        Next lab

        m_aryLastSelCells.Clear()


    End Sub

    '-------------------------------------------------------------------------------

End Class
