' Builds and manages a panel of FCCell controls laid out as rows, where each row can hold its own
' number of cells. CreateGrid reads Rows, Cols, CellHeight and the first-cell sizes, disposes any
' earlier cells and creates fresh ones. It also wires five of each cell's events to this panel's
' own events. Callers then find cells by row and column or by their Data, and set their text and
' colour. m_aryLastSelCells holds the current selection: a colour call with bSel True replaces it,
' and the UnSelect methods restore colours and empty it.
Imports System
Imports System.Drawing

''*******************************************
'' 名称：FCGrid.vb
'' 说明：FCGrid表格分格控件
''*******************************************

Public Class FCGrid2
    Inherits Panel

    Private m_iRows As Integer = 1
    Private m_iCols() As Integer
    Private m_aryLabs As New ArrayList

    ''' <summary>
    ''' Gap between neighbouring cells, added when moving to the next cell and subtracted from the
    ''' space that gets shared out; it stays 0 in this class because nothing assigns it.
    ''' </summary>
    Private m_iMiusDis As Integer = 0
    ''' <summary>
    ''' Offset of the first row's top and of each row's first cell's left edge; it also stays 0.
    ''' </summary>
    Private m_iCellPos As Integer = 0
    Private m_iFirstCellWidth As Integer = 15
    Private m_iFirstCellHeight As Integer = 15
    ''' <summary>
    ''' Zero means rows after the first share the leftover panel height; any other value is a fixed
    ''' height for those rows.
    ''' </summary>
    Private m_iCellHeight As Integer = 0
    ''' <summary>
    ''' Cells coloured by the last SetCellsColor call with bSel True, in the order they were passed.
    ''' </summary>
    Private m_aryLastSelCells As New ArrayList

    Private m_strLastError As String
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    Public Property Rows() As Integer
        Get
            Return m_iRows
        End Get
        Set(ByVal Value As Integer)
            m_iRows = Value
        End Set
    End Property
    Public Property Cols() As Integer()
        Get
            Return m_iCols
        End Get
        Set(ByVal Value As Integer())
            m_iCols = Value
        End Set
    End Property
    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal Value As Integer)
            m_iCellHeight = Value
        End Set
    End Property
    Public Property FirstCellWidth() As Integer
        Get
            Return m_iFirstCellWidth
        End Get
        Set(ByVal Value As Integer)
            m_iFirstCellWidth = Value
        End Set
    End Property
    Public Property FirstCellHeight() As Integer
        Get
            Return m_iFirstCellHeight
        End Get
        Set(ByVal Value As Integer)
            m_iFirstCellHeight = Value
        End Set
    End Property

    Public ReadOnly Property CellCollection() As ArrayList
        Get
            Return m_aryLabs
        End Get
    End Property

    Public Sub New()
        BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' Kept up to date by WndProc from the panel's own key messages.
    ''' </summary>
    Private m_bCtrl As Boolean = False
    Private m_bShift As Boolean = False
    Private m_bAlt As Boolean = False
    Public ReadOnly Property CtrlKey() As Boolean
        Get
            Return m_bCtrl
        End Get
    End Property
    Public ReadOnly Property ShiftKey() As Boolean
        Get
            Return m_bShift
        End Get
    End Property
    Public ReadOnly Property AltKey() As Boolean
        Get
            Return m_bAlt
        End Get
    End Property
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_KEYDOWN As Integer = &H100
        Const WM_KEYUP As Integer = &H101
        Const VK_SHIFT As Integer = &H10
        Const VK_CONTROL As Integer = &H11
        Const VK_ALT As Integer = &H12

        Select Case m.Msg
            ' Each key-down resets all three flags, so only the key just pressed counts: holding
            ' Ctrl and then pressing another key sets m_bCtrl back to False.
            Case WM_KEYDOWN
                ' 如果Ctrl被按下，则m_bCtrl标志为True.反之则为False
                m_bCtrl = (m.WParam.ToInt32 = VK_CONTROL)
                ' 如果Shift被按下，则m_bShift标志为True.反之则为False
                m_bShift = (m.WParam.ToInt32 = VK_SHIFT)
                ' 如果Alt被按下，则m_bAlt标志为True.反之则为False
                m_bAlt = (m.WParam.ToInt32 = VK_ALT)

            Case WM_KEYUP
                m_bCtrl = False : m_bShift = False : m_bAlt = False
        End Select
        MyBase.WndProc(m)
    End Sub

    Public Event CellDoubleClick()
    Public Event CellClick()
    Public Event CellMouseEnter()
    Public Event CellMouseLeave()
    Public Event CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CellKeyDown()
    Public Event cellKeyUp()


    Public Function CreateGrid() As Boolean
        ' A rebuild disposes the earlier cells, which takes them off the panel, and drops their selection.
        For Each cell1 As FCCell In Me.m_aryLabs
            cell1.Dispose()
        Next
        Me.m_aryLabs.Clear()
        m_aryLastSelCells.Clear()

        Dim iCellHeight As Integer
        Dim iCellWidth As Integer
        Dim iFirstCellWidth As Integer
        Dim iFirstCellHeight As Integer
        Dim iTopPos As Integer
        Dim iLeftPos As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iRowTemp As Integer

        ' Panel size less 5 is the space that the rows and columns after the first divide between
        ' them.
        iFirstCellWidth = Me.Width - 5
        iFirstCellHeight = Me.Height - 5

        iLeftPos = 0
        iTopPos = 0

        ' Cols must have at least Rows entries, because entry iRow - 1 gives the cell count for
        ' row iRow.
        For iRow = 1 To m_iRows
            If iRow = 1 Then
                iTopPos = m_iCellPos
                iCellHeight = m_iFirstCellHeight
            Else
                ' Moves down by the previous row's height, which is why this runs before
                ' iCellHeight is recomputed for this row.
                iTopPos = iTopPos + (iCellHeight + m_iMiusDis)
                If m_iCellHeight = 0 Then
                    ' Worked example: Height 305 gives 300, and with Rows 4 and FirstCellHeight 15
                    ' each later row is (300 - 15) / 3 = 95; a single-row grid never reaches this.
                    iCellHeight = (iFirstCellHeight - (m_iRows + 1) * m_iMiusDis - m_iFirstCellHeight) / (m_iRows - 1)
                Else
                    iCellHeight = m_iCellHeight
                End If
            End If

            iRowTemp = m_iCols(iRow - 1)
            For iCol = 1 To iRowTemp
                If iCol = 1 Then
                    iLeftPos = m_iCellPos
                    iCellWidth = m_iFirstCellWidth
                    If iRow = 1 Then
                        iCellHeight = m_iFirstCellHeight
                    Else
                        If m_iCellHeight = 0 Then
                            iCellHeight = (iFirstCellHeight - (m_iRows + 1) * m_iMiusDis - m_iFirstCellHeight) / (m_iRows - 1)
                        Else
                            iCellHeight = m_iCellHeight
                        End If
                    End If
                Else
                    iLeftPos = iLeftPos + (iCellWidth + m_iMiusDis)
                    ' Worked example: Width 405 gives 400, and a row of 5 cells with
                    ' FirstCellWidth 15 gives (400 - 15) / 4 = 96.25, stored as 96; anything under
                    ' 50 is raised to 50, so a row can extend past the panel.
                    iCellWidth = (iFirstCellWidth - (iRowTemp + 1) * m_iMiusDis - m_iFirstCellWidth) / (iRowTemp - 1)
                    If iCellWidth < 50 Then iCellWidth = 50
                End If

                Dim tlabTemp As New FCCell()
                With tlabTemp
                    .Location = New Point(iLeftPos, iTopPos)
                    .Size = New Size(iCellWidth, iCellHeight)
                    .Row = iRow
                    .Col = iCol
                    .Text = String.Empty
                    ' The first cell of every row is created disabled, so it does not respond to
                    ' the user.
                    .Enabled = (iCol <> 1)
                End With

                ' Only these five events are forwarded; the panel's key events are not raised from
                ' this method.
                AddHandler tlabTemp.DoubleClick, AddressOf FCCellDoubleClick
                AddHandler tlabTemp.Click, AddressOf FCCellClick
                AddHandler tlabTemp.MouseEnter, AddressOf FCCellMouseEnter
                AddHandler tlabTemp.MouseLeave, AddressOf FCCellMouseLeave
                AddHandler tlabTemp.MouseUp, AddressOf FCCellMouseUp
                Me.Controls.Add(tlabTemp)
                Me.m_aryLabs.Add(tlabTemp)
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' These forwarders raise events without a sender, so a subscriber cannot tell which cell
    ''' fired; only CellMouseUp passes the cell on.
    ''' </summary>
    Private Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellDoubleClick()
    End Sub
    Private Sub FCCellClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellClick()
    End Sub
    Private Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseEnter()
    End Sub
    Private Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseLeave()
    End Sub
    Private Sub FCCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent CellMouseUp(sender, e)
    End Sub

    '设置格子值
    Public Function SetCellValue(ByVal iRow As Integer, ByVal iCol As Integer, ByVal strDisplay As String, ByVal objValue As Object) As Boolean
        ' Data is kept alongside the displayed text so that GetCell(obj) and GetCells can find the
        ' cell again later.
        Dim cell1 As FCCell = GetCell(iRow, iCol)
        If cell1 Is Nothing Then Return False
        With cell1
            .Text = strDisplay
            .Data = objValue
        End With

        Return True
    End Function
    '设置格子颜色
    Public Function SetCellColor(ByVal iRow As Integer, ByVal iCol As Integer, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        Dim cell1 As FCCell = GetCell(iRow, iCol)
        If cell1 Is Nothing Then Return False
        ' Wraps the single cell in an array so that one-cell and many-cell calls share the same
        ' selection logic.
        Return SetCellsColor(New FCCell() {cell1}, color1, bSel)
    End Function
    Public Function SetCellColor(ByVal cell1 As FCCell, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        Return SetCellsColor(New FCCell() {cell1}, color1, bSel)
    End Function

    '设置格子颜色
    Public Function SetCellsColor(ByVal obj() As Object, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        Dim cells() As FCCell
        ' Cells are matched by their Data value, so only cells given data through SetCellValue can
        ' be found here.
        cells = GetCells(obj)
        Return SetCellsColor(cells, color1, bSel)
    End Function
    ''设置格子颜色
    Public Function SetCellsColor(ByVal cells() As FCCell, ByVal color1 As Color, ByVal bSel As Boolean) As Boolean
        '设置是选中的，先设置某个颜色
        If bSel Then
            ' Selecting restores the colours of the earlier selection first, so only the cells
            ' passed here end up in the selection; with bSel False the colours change and the
            ' selection is left as it was.
            UnSelectSelCells()
            m_aryLastSelCells.Clear()
        End If
        For Each cell1 As FCCell In cells
            cell1.SetCellColor(color1)
            If bSel Then
                m_aryLastSelCells.Add(cell1)
            End If
        Next
        Return True
    End Function


    '获取格子
    Public Function GetCell(ByVal iRow As Integer, ByVal iCol As Integer) As FCCell
        ' When no cell matches, the result is Nothing.
        Dim cell1 As FCCell
        cell1 = Nothing
        ' Linear scan in creation order, which is row by row; the first cell with matching Row and
        ' Col wins.
        Dim count As Integer = Me.m_aryLabs.Count
        Dim i As Integer
        For i = 0 To count - 1
            cell1 = Me.m_aryLabs(i)
            If (cell1.Row = iRow) And (cell1.Col = iCol) Then
                Return cell1
            End If
        Next
        Return Nothing
    End Function
    '获取选择的所有格子
    Public Function GetSelCells() As FCCell()
        m_aryLastSelCells.TrimToSize()
        ' With no selection the upper bound is -1, so the caller gets an empty array rather than
        ' Nothing.
        Dim cellsArray((m_aryLastSelCells.Count - 1)) As FCCell
        m_aryLastSelCells.CopyTo(cellsArray)
        Return cellsArray
    End Function
    '获取选择的所有格子数据
    Public Function GetSelCellsData() As Object()
        ' The values come in the same order as the selection list.
        Dim aryData As New ArrayList()
        Dim cell1 As FCCell
        For Each cell1 In m_aryLastSelCells
            aryData.Add(cell1.Data())
        Next
        aryData.TrimToSize()
        Dim a((aryData.Count - 1)) As Object
        aryData.CopyTo(a)
        Return a
    End Function
    '根据数据获取格子
    Public Function GetCell(ByVal obj As Object) As FCCell
        Dim cell1 As FCCell
        cell1 = Nothing

        Dim bolEx As Boolean = False
        Dim count As Integer = Me.m_aryLabs.Count
        Dim i As Integer
        For i = 0 To count - 1
            cell1 = Me.m_aryLabs(i)
            ' Returns the first cell in creation order whose Data compares equal to obj.
            If cell1.Data = obj Then
                bolEx = True
                Exit For
            End If
        Next
        If bolEx Then Return cell1 Else Return Nothing
    End Function
    ''根据数据集合获取格子
    Public Function GetCells(ByVal obj() As Object) As FCCell()
        Dim cell1 As FCCell
        cell1 = Nothing

        Dim bolEx As Boolean = False
        Dim count As Integer = Me.m_aryLabs.Count
        Dim i As Integer
        Dim arylab As New ArrayList
        For i = 0 To count - 1
            cell1 = Me.m_aryLabs(i)
            ' Array.IndexOf compares with Equals, so the result follows grid order rather than the
            ' order of obj, and repeated values in obj do not repeat a cell.
            If Array.IndexOf(obj, cell1.Data) >= 0 Then
                arylab.Add(cell1)
            End If
        Next
        arylab.TrimToSize()
        Dim cellsArray((arylab.Count - 1)) As FCCell
        arylab.CopyTo(cellsArray)
        Return cellsArray
    End Function

    '清空选择的格子
    Public Sub UnSelectCells()
        Dim cell1 As FCCell
        cell1 = Nothing
        ' Resets every cell in the grid, not only the selected ones, and then empties the
        ' selection.
        For Each cell1 In m_aryLabs
            cell1.ResetLastColor()
        Next
        m_aryLastSelCells.Clear()
    End Sub
    Public Sub UnSelectSelCells()
        Dim cell1 As FCCell
        ' Returns straight away with no selection, so no cell colour is reset.
        If m_aryLastSelCells.Count = 0 Then Exit Sub
        For Each cell1 In m_aryLastSelCells
            cell1.ResetLastColor()
        Next
        m_aryLastSelCells.Clear()
    End Sub
End Class
