' Provides a find dialog that locates rows in a host grid or list by the value in a chosen column.
' The caller must assign uGrid, and optionally CurSelCol, before the form loads, because Load
' calls ShowCtlColumn. ShowCtlColumn fills the column combo from the control's visible columns and
' records the current row. Each Find Next click reads the control's current row afresh, walks the
' rows after or before it, tests each cell with IsValMatch, selects the first hit and stores its
' index in m_iCurIndex. A timer keeps the button enabled only while search text exists and shows
' the chosen column in the title.
Imports DalteTia

Public Class Frm查询定位
    Inherits FCBaseForm

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

#Region "放置列表单数据的网格"
    Private m_uGrid As Control
#End Region

#Region "当前记录"
    ''' <summary>
    ''' Index of the row last located or read from the control, or -1 when nothing is selected.
    ''' SearchNext does not use this value and asks the control directly instead.
    ''' </summary>
    Private m_iCurIndex As Integer = 0
#End Region

#Region "当前选中列"
    ''' <summary>
    ''' Position in cboSearchCol to preselect after the columns are loaded; it is applied only when
    ''' it lies within the item count.
    ''' </summary>
    Private m_iCurSelCol As Integer
#End Region

#Region "网格表对象"
    Public Property uGrid() As Control
        Get
            Return m_uGrid
        End Get
        Set(ByVal Value As Control)
            m_uGrid = Value
        End Set
    End Property
#End Region

#Region "当前行"
    Public Property CurIndex() As Integer
        Get
            Return m_iCurIndex
        End Get
        Set(ByVal Value As Integer)
            m_iCurIndex = Value
        End Set
    End Property
#End Region

#Region "当前选中列"
    Public Property CurSelCol() As Integer
        Get
            Return m_iCurSelCol
        End Get
        Set(ByVal Value As Integer)
            m_iCurSelCol = Value
        End Set
    End Property
#End Region

#Region "查找下一个"
    Private Sub btnSearchNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchNext.Click

        ' rbtDown sets the direction: checked searches toward the end, unchecked toward the start.
        Call SearchNext(m_uGrid, rbtDown.Checked)

    End Sub
#End Region

#Region "定时检查控件状态"
    ''' <summary>
    ''' Runs on each tick of tmChk, so the button state and title follow the text box and combo with
    ''' up to one interval's delay.
    ''' </summary>
    Private Sub tmChk_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmChk.Tick
        If Me.txtValue.Text = String.Empty Then
            Me.btnSearchNext.Enabled = False
        Else
            Me.btnSearchNext.Enabled = True
        End If
        If Me.cboSearchCol.SelectedIndex > -1 Then
            Me.Text = "查询  [" & Me.cboSearchCol.Text.ToString & "]"
        End If
    End Sub
#End Region

#Region "窗体进入获得焦点时记录当前记录行号"
    Private Sub Frm查询定位_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        ' Refreshes the stored row when the dialog regains focus, since the selection in the grid
        ' may have moved meanwhile.
        m_iCurIndex = GetCtlCurSelIndex(m_uGrid)

    End Sub
#End Region

#Region "关闭"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub
#End Region

#Region "检测控件并显示控件的列"
    ''' <summary>
    ''' Only the null check uses ctl; the type tests and casts below read m_uGrid.
    ''' </summary>
    Public Sub ShowCtlColumn(ByRef ctl As Control)
        If ctl Is Nothing Then
            MessageShow.ShowMsg("要查询的控件为空!", MessageShow.MsgStyle.error_)
            Return
        End If
        Dim iCol As Integer, iRow As Integer
        Dim drNew As DataRow
        ' Two string columns: NAME is what the combo shows, and INDEX is the key SearchNext later
        ' uses to read cells. INDEX holds a MappingName for a DataGrid, a column position for a
        ' ListView and a DataPropertyName for a DataGridView.
        Dim dsColTmp As New DataSet
        dsColTmp.Tables.Add(New DataTable)
        With dsColTmp.Tables(0)
            .Columns.Add(New DataColumn("NAME", GetType(String)))
            .Columns.Add(New DataColumn("INDEX", GetType(String)))
        End With
        If TypeOf m_uGrid Is DataGrid OrElse TypeOf m_uGrid Is FCDataGrid Then
            Dim grid As DataGrid
            Dim gridStyle As DataGridColumnStyle
            grid = DirectCast(m_uGrid, DataGrid)
            ' Only the first table style is read; without one no columns are offered, though the
            ' current row is still recorded.
            If grid.TableStyles IsNot Nothing AndAlso grid.TableStyles.Count > 0 Then
                For iCol = 0 To grid.TableStyles(0).GridColumnStyles.Count - 1
                    gridStyle = grid.TableStyles(0).GridColumnStyles(iCol)
                    ' Zero-width columns are not visible to the user, so they are not offered for
                    ' searching.
                    If gridStyle.Width > 0 Then

                        drNew = dsColTmp.Tables(0).NewRow
                        drNew.Item("NAME") = gridStyle.HeaderText
                        drNew.Item("INDEX") = gridStyle.MappingName
                        dsColTmp.Tables(0).Rows.Add(drNew)
                    End If
                Next
            End If
            m_iCurIndex = grid.CurrentRowIndex
        ElseIf TypeOf m_uGrid Is ListView OrElse TypeOf m_uGrid Is FCListView Then
            Dim lv As ListView
            Dim col As ColumnHeader
            lv = DirectCast(m_uGrid, ListView)
            For iCol = 0 To lv.Columns.Count - 1
                If lv.Columns(iCol).Width > 0 Then

                    drNew = dsColTmp.Tables(0).NewRow
                    drNew.Item("NAME") = lv.Columns(iCol).Text
                    ' Stored as text in the string column; SearchNext converts it back to an
                    ' integer to pick the subitem.
                    drNew.Item("INDEX") = iCol
                    dsColTmp.Tables(0).Rows.Add(drNew)
                End If
            Next
            If lv.SelectedIndices.Count > 0 Then
                m_iCurIndex = lv.SelectedIndices(0)
            Else
                ' -1 means no selection; a forward search then starts at row 0.
                m_iCurIndex = -1
            End If
        ElseIf TypeOf m_uGrid Is DataGridView OrElse TypeOf m_uGrid Is FCDataGridView Then
            Dim dgv As DataGridView
            dgv = DirectCast(m_uGrid, DataGridView)
            If dgv.Columns.Count > 0 Then
                Dim mCol As DataGridViewColumn
                For iCol = 0 To dgv.Columns.Count - 1
                    mCol = dgv.Columns(iCol)
                    If mCol.Width > 0 AndAlso mCol.Visible Then

                        drNew = dsColTmp.Tables(0).NewRow
                        drNew.Item("NAME") = mCol.HeaderText
                        drNew.Item("INDEX") = mCol.DataPropertyName
                        dsColTmp.Tables(0).Rows.Add(drNew)
                    End If
                Next
            End If
            If dgv.CurrentRow IsNot Nothing Then
                m_iCurIndex = dgv.CurrentRow.Index
            Else
                m_iCurIndex = -1
            End If
        End If


        With cboSearchCol
            ' The old binding is dropped before the new view is bound, and BeginUpdate/EndUpdate
            ' suppress repainting while the list is rebuilt.
            .DataSource = Nothing

            .BeginUpdate()
            .DataSource = dsColTmp.Tables(0).DefaultView
            .DisplayMember = "NAME"
            .ValueMember = "INDEX"
            .EndUpdate()
            ' Restores the caller's preferred column; for example, CurSelCol 2 with 5 items
            ' selects the third entry, and an out-of-range value leaves the combo's default
            ' selection.
            If .Items.Count > 0 AndAlso m_iCurSelCol >= 0 AndAlso m_iCurSelCol < .Items.Count Then
                .SelectedIndex = m_iCurSelCol
            End If
        End With


    End Sub
#End Region

#Region "获得控件当前选中行号"
    ''' <summary>
    ''' Returns the control's current row index, or -1 when there is none or the control is none of
    ''' the three handled types.
    ''' </summary>
    Private Function GetCtlCurSelIndex(ByRef ctl As Control) As Integer

        Dim iCurIndex As Integer = -1
        If TypeOf ctl Is DataGrid OrElse TypeOf ctl Is FCDataGrid Then
            Dim uCtl As DataGrid
            uCtl = DirectCast(ctl, DataGrid)
            If uCtl.CurrentRowIndex >= 0 Then
                iCurIndex = uCtl.CurrentRowIndex
            End If
        ElseIf TypeOf ctl Is ListView OrElse TypeOf ctl Is FCListView Then
            Dim uCtl As ListView
            uCtl = DirectCast(ctl, ListView)
            If uCtl.SelectedIndices.Count > 0 Then
                iCurIndex = uCtl.SelectedIndices(0)
            End If
        ElseIf TypeOf ctl Is DataGridView OrElse TypeOf ctl Is FCDataGridView Then
            Dim uCtl As DataGridView
            uCtl = DirectCast(ctl, DataGridView)
            If uCtl.CurrentRow IsNot Nothing AndAlso uCtl.CurrentRow.Index >= 0 Then
                iCurIndex = uCtl.CurrentRow.Index
            End If
        End If
        Return iCurIndex

    End Function
#End Region

#Region "获得当前查询列"
    Private Function GetSearchColIndex() As String
        ' SelectedValue is the INDEX field of the chosen entry. With nothing selected the result
        ' compares equal to String.Empty in VB, so SearchNext returns without searching.
        Return CStr(cboSearchCol.SelectedValue)
    End Function
#End Region

#Region "查找下一个"
    Private Sub SearchNext(ByRef ctl As Control, ByVal bDirect As Boolean)
        Dim strColIndex As String = GetSearchColIndex()
        If strColIndex = String.Empty Then
            Return
        End If
        Dim iRow As Integer, iRowCount As Integer, iRowFrom As Integer, iRowTo As Integer
        Dim strInput As String = Me.txtValue.Text
        Dim strMatch As String
        Dim bFull As Boolean = Me.chkFull.Checked
        ' chkBig checked means a case-sensitive search; chkFull checked means a whole-value match.
        Dim bIngnoreCase As Boolean = Not Me.chkBig.Checked
        Dim iCurSel As Integer = GetCtlCurSelIndex(ctl)
        Dim iStep As Integer
        If bDirect Then
            iStep = 1
        Else
            iStep = -1
        End If


        If TypeOf ctl Is DataGrid OrElse TypeOf ctl Is FCDataGrid Then

            Dim dgCtl As DataGrid
            Dim dvSearch As DataView
            dgCtl = DirectCast(ctl, DataGrid)
            dvSearch = DirectCast(clsDataSource.GetDesDataSrc(dgCtl.DataSource, clsDataSource.数据源.DataView), DataView)
            iRowCount = dvSearch.Count
            If bDirect Then
                iRowTo = iRowCount
            Else
                iRowTo = 1
            End If
            ' Starts one row past the current row and stops at the last row going down or at row 0
            ' going up. For example, with 10 rows and current row 3, down visits 4 to 9 and up
            ' visits 2 to 0. With no current row (-1), down starts at 0, while up visits nothing
            ' and falls through to the end message.
            For iRow = iCurSel + iStep To iRowTo - 1 Step iStep
                strMatch = dvSearch(iRow).Item(strColIndex).ToString
                If IsValMatch(strInput, strMatch, bFull, bIngnoreCase) Then
                    ' Clears every row's selection so that only the match stays highlighted.
                    For iRowFrom = 0 To iRowCount - 1
                        dgCtl.UnSelect(iRowFrom)
                    Next
                    dgCtl.CurrentRowIndex = iRow
                    dgCtl.Select(iRow)
                    m_iCurIndex = iRow
                    Exit Sub
                End If
            Next
        ElseIf TypeOf m_uGrid Is ListView OrElse TypeOf m_uGrid Is FCListView Then

            Dim lvCtl As ListView
            lvCtl = DirectCast(ctl, ListView)

            iRowCount = lvCtl.Items.Count
            If bDirect Then
                iRowTo = iRowCount
            Else
                iRowTo = 1
            End If
            For iRow = iCurSel + iStep To iRowTo - 1 Step iStep
                ' A ListView's INDEX is its column position, so it is converted back to an integer
                ' to pick the subitem; the first column is subitem 0.
                strMatch = lvCtl.Items(iRow).SubItems(CType(strColIndex, Integer)).Text
                If IsValMatch(strInput, strMatch, bFull, bIngnoreCase) Then
                    ' The previous selection is cleared before the hit is selected, and
                    ' EnsureVisible scrolls the hit into view.
                    lvCtl.SelectedItems.Clear()
                    lvCtl.Items(iRow).Selected = True
                    lvCtl.EnsureVisible(iRow)
                    m_iCurIndex = iRow
                    Exit Sub
                End If
            Next
        ElseIf TypeOf m_uGrid Is DataGridView OrElse TypeOf m_uGrid Is FCDataGridView Then

            Dim dgCtl As DataGridView
            Dim dvSearch As DataView
            dgCtl = DirectCast(ctl, DataGridView)
            dvSearch = DirectCast(clsDataSource.GetDesDataSrc(dgCtl.DataSource, clsDataSource.数据源.DataView), DataView)
            iRowCount = dvSearch.Count
            If bDirect Then
                iRowTo = iRowCount
            Else
                iRowTo = 1
            End If
            For iRow = iCurSel + iStep To iRowTo - 1 Step iStep
                ' Cells are read through the DataView by DataPropertyName, while the selection
                ' below uses the grid's Rows at the same index.
                strMatch = dvSearch(iRow).Item(strColIndex).ToString
                If IsValMatch(strInput, strMatch, bFull, bIngnoreCase) Then
                    For iRowFrom = 0 To iRowCount - 1
                        dgCtl.Rows(iRowFrom).Selected = False
                    Next
                    ' Making a cell current scrolls the grid to the match. The first visible
                    ' column is used, since a hidden cell cannot become current.
                    Dim iCol As Integer = 0
                    While Not dgCtl.Columns(iCol).Visible
                        iCol += 1
                    End While
                    dgCtl.CurrentCell = dgCtl.Rows(iRow).Cells(iCol)
                    dgCtl.Rows(iRow).Selected = True
                    m_iCurIndex = iRow
                    Exit Sub
                End If
            Next
        End If


        ' Reached only when no row in the searched direction matched, or when the control is none
        ' of the handled types.
        MessageShow.ShowMsg("查找完毕!", MessageShow.MsgStyle.info_)

    End Sub
#End Region

#Region "查询两字符串是否相等"
    ''' <summary>
    ''' Case folding uppercases both strings before comparing. For example, with case ignored, input
    ''' "ab" and cell "Ab" both become "AB" and match in full mode. In partial mode the input is
    ''' tested with clsString.IsStrContains against the cell text and against the string
    ''' clsString.GetPYByZW returns for it; either test succeeding is a match.
    ''' </summary>
    Private Function IsValMatch(ByVal strInput As String, ByVal strMatch As String, ByVal bFullMatch As Boolean, ByVal bIngnoreCase As Boolean) As Boolean
        If bIngnoreCase Then
            strInput = strInput.ToUpper
            strMatch = strMatch.ToUpper
        End If
        If bFullMatch Then
            Return (strInput = strMatch)
        Else
            Return (clsString.IsStrContains(strMatch, strInput) Or clsString.IsStrContains(clsString.GetPYByZW(strMatch), strInput))
        End If
    End Function
#End Region

#Region "窗体加载"
    Private Sub Frm查询定位_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Requires uGrid to be set before the form is shown; a null grid produces the error
        ' message in ShowCtlColumn.
        Call ShowCtlColumn(m_uGrid)
    End Sub
#End Region
End Class
