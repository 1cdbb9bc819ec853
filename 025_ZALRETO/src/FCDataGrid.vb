' A Windows Forms DataGrid subclass that adds row commands, validation, per-grid column styles
' saved as XML, right-click menus, tooltips, Excel export, clipboard copy and paste, and text
' search. Column layout comes from a style DataSet with one row per column, keyed by DGID and
' BTZDM; the SetDGStyle overloads load or receive that set, match it to the bound table's columns,
' and SetDGStyleFromDS turns the rows, in BTXH order, into a single DataGridTableStyle. While
' StyleSaveFile is on, width changes are copied back into the style rows and Dispose writes the
' set to its file. EndEdit数据表格 checks the rows against the NotNullColumns list and the YZBDS
' patterns from the same style set. Most members read TableStyles(0) and FCDataSource, so they
' need a bound grid with a style applied.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports DalteTia
Imports DalteTia.MessageShow
Imports DalteTia.LogModule
Imports UICommon

''' <summary>
''' Implements IControlFind through FindItem, which searches forward from the row after the current
''' one.
''' </summary>
Public Class FCDataGrid
    Inherits System.Windows.Forms.DataGrid
    Implements IControlFind
    ''' <summary>
    ''' One ToolTip for the whole grid; ShowColTips replaces its text each time the mouse moves to a
    ''' new position.
    ''' </summary>
    Dim m_pToolTips As New ToolTip

    ''' <summary>
    ''' When True (the default), column width changes update the style rows, the column-header menu
    ''' offers show/hide items, and Dispose saves the style file. When False, SetDGStyle(ds, id)
    ''' applies the given rows without matching them to the data, a right-click on a cell records
    ''' its row and column, and the background menu shows the grid ID.
    ''' </summary>
    Public WriteOnly Property StyleSaveFile() As Boolean
        Set(ByVal Value As Boolean)
            m_bStlyeSaveFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this to True makes Exp2ExcelNoByExcel stop at its next cancel check; Dg2Excel resets
    ''' it to False before each export.
    ''' </summary>
    Public WriteOnly Property IsCancelExp() As Boolean
        Set(ByVal value As Boolean)
            m_bIsCancelExp = value
        End Set
    End Property
    Private m_bIsCancelExp As Boolean = False
    Private m_bStlyeSaveFile As Boolean = True 'modify 20100316 修改Statu=2修改行时的闪烁问题,添加是否记录样式的属性

    ''' <summary>
    ''' Set by SaveDGStyle to the style file's base name and passed to the export log in Dg2Excel,
    ''' so it stays empty until a save has run.
    ''' </summary>
    Private m_strCtlName As String

    ''' <summary>
    ''' Holds the latest error text from export, style loading or combo-style creation; nothing in
    ''' this class clears it between operations.
    ''' </summary>
    Private m_strLastError As String

    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' Written only by GetSelFieldValues, on each path where it returns Nothing.
    ''' </summary>
    Private m_sLastError As YWMessage

    Public ReadOnly Property LastError2() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    '---------------2009-8-31-----------
    Public Delegate Function ConfirmDel(ByRef dgDes As FCDataGrid) As Boolean
    ''' <summary>
    ''' Called by ProcessCmdKey when Delete is pressed on a selected current row; a False result
    ''' swallows the key, so the grid does not process the deletion.
    ''' </summary>
    Public ConfirmDelFun As ConfirmDel = Nothing

    ''' <summary>
    ''' Windows message identifiers compared with msg.Msg in ProcessCmdKey.
    ''' </summary>
    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101
    ''' <summary>
    ''' Clears the caption and applies the shared background colour before any style is loaded.
    ''' </summary>
    Public Sub New()
        CaptionText = String.Empty
        BackgroundColor = ZALRETOCommon.BACKCOLOR

    End Sub
    ''' <summary>
    ''' Intercepts Delete and Enter on key-down before the base grid sees them. Returning True
    ''' consumes the key; every other path, including a caught exception, ends in the base
    ''' ProcessCmdKey.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            '------------------2009-8-31-----------------
            Dim keyPressed As Integer
            Dim key As Keys
            ' The low 16 bits of WParam carry the virtual key code, so a WParam of &H2E becomes
            ' Keys.Delete.
            keyPressed = msg.WParam.ToInt32 And &HFFFF
            key = CType(keyPressed, Keys)

            ' When the current row is outside the table rows, the key skips the handling below and
            ' goes straight to the base command-key processing.
            If CurrentRowIndex < 0 OrElse CurrentRowIndex >= 数据源表.Rows.Count Then Exit Try

            ' Only key-down messages are inspected; key-up and other messages go straight to the
            ' base handler.
            If msg.Msg = WM_KEYDOWN Then
                Select Case key
                    Case Keys.Delete
                        ' The hook runs only when the current row is among the selected rows and a
                        ' callback has been assigned.
                        If IsSelected(CurrentRowIndex) AndAlso Not ConfirmDelFun Is Nothing Then
                            If ConfirmDelFun(Me) = False Then
                                Return True
                            End If
                        End If
                    Case Keys.Enter
                        Dim dgCol As DataGridColumnStyle
                        ' Looks up the column under the current cell in the first table style, so
                        ' this needs a style loaded.
                        dgCol = TableStyles.Item(0).GridColumnStyles(CurrentCell.ColumnNumber)
                        If TypeOf dgCol Is DataGridTextBoxColumn OrElse TypeOf dgCol Is DataGridTextDateColumn Then
                            ' SendKeys queues a Right arrow, so once Enter has been processed the
                            ' cursor also steps one column right, but only in text and date
                            ' columns.
                            System.Windows.Forms.SendKeys.Send("{RIGHT}")
                        End If
                End Select
            End If
            '------------------2009-8-31-----------------
        Catch ex As Exception
            OutputLog(ex, Nothing)
        End Try
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#Region "基本参数"


    Private m_dvSrc As DataView

    ''' <summary>
    ''' Re-resolves DataSource to a DataView through clsDataSource.GetDesDataSrc on every read and
    ''' returns Nothing when unbound. Most callers use the result without a null test, so they
    ''' assume a bound grid.
    ''' </summary>
    Protected ReadOnly Property FCDataSource() As DataView
        Get
            If DataSource Is Nothing Then
                m_dvSrc = Nothing
                Return m_dvSrc
            End If
            m_dvSrc = clsDataSource.GetDesDataSrc(Me.DataSource, clsDataSource.数据源.DataView)
            Return m_dvSrc
        End Get
    End Property

    Private m_strFilter As String
    ''' <summary>
    ''' The filter is stored even when the grid is unbound but applied only while a view exists;
    ''' nothing here reapplies the stored value when DataSource changes.
    ''' </summary>
    Public Property RowFilter() As String
        Get
            Return m_strFilter
        End Get
        Set(ByVal Value As String)
            m_strFilter = Value
            If Not FCDataSource Is Nothing Then
                FCDataSource.RowFilter = m_strFilter
                Refresh()
            End If
        End Set
    End Property


    Private m_dtChg As DataTable
    Private m_dtSrc As DataTable
    ''' <summary>
    ''' The table is cached after the first lookup. EndEdit数据表格 and a rebinding of DataSource
    ''' clear the cache.
    ''' </summary>
    Private ReadOnly Property 数据源表() As DataTable
        Get
            If Not m_dtSrc Is Nothing Then
                Return m_dtSrc
            End If

            If DataSource Is Nothing Then
                m_dtSrc = Nothing
                Return m_dtSrc
            End If

            m_dtSrc = clsDataSource.GetDesDataSrc(Me.DataSource, clsDataSource.数据源.DataTable)
            Return m_dtSrc
        End Get
    End Property

    Protected Overrides Sub OnDataSourceChanged(ByVal e As System.EventArgs)
        ' A rebinding drops the cached table, so 数据源表 resolves the one now bound.
        m_dtSrc = Nothing
        MyBase.OnDataSourceChanged(e)
    End Sub

    ''' <summary>
    ''' Mapping names whose values must not be empty. SetDGStyleFromDS fills it from the style rows
    ''' whose SFWK is "0"; Nothing turns the check off.
    ''' </summary>
    Private m_strNotNullCols As String()
    Public Property NotNullColumns() As String()
        Get
            Return m_strNotNullCols
        End Get
        Set(ByVal Value As String())
            m_strNotNullCols = Value
        End Set
    End Property
    ''' <summary>
    ''' Moves the current row one step in the given direction through clsDataSource, using MoveRow
    ''' for a read-only grid and MoveRowEdit otherwise; a negative returned index means no move, and
    ''' the selection stays as it was.
    ''' </summary>
    Public Sub Move选定行(ByVal flag As clsDataSource.移动方向)
        Dim index As Integer
        index = CurrentRowIndex
        ' With no current row there is nothing to move.
        If index < 0 Then Exit Sub

        If [ReadOnly] Then
            index = clsDataSource.MoveRow(index, FCDataSource, flag)
        Else
            index = clsDataSource.MoveRowEdit(index, FCDataSource, flag)
        End If

        ' The returned index is the row's new position; it becomes the current and selected row so
        ' the highlight follows the moved record.
        If index >= 0 Then
            CurrentRowIndex = index
            [Select]()
            Refresh()
        End If

    End Sub

    Public Sub MoveDown()
        Move选定行(clsDataSource.移动方向.向下移)
    End Sub

    Public Sub MoveUp()
        Move选定行(clsDataSource.移动方向.向上移)
    End Sub

    ''' <summary>
    ''' Alias for InsertAfter, used row by row by PasteData.
    ''' </summary>
    Public Sub Insert行()
        InsertAfter()
    End Sub

    ''' <summary>
    ''' Maps the current view row, which may be sorted or filtered, to its position in the table's
    ''' Rows collection, so inserts land next to the same record in the table. Returns -1 with no
    ''' current row and 0 when the row is not in Rows. Example: in a view sorted in reverse over
    ''' three rows, view row 0 is table row 2, so 2 is returned.
    ''' </summary>
    Private Function GetCurRowIndexInDataTable() As Integer
        Dim index As Integer
        Dim dr As DataRow

        index = CurrentRowIndex
        If index < 0 Then
            index = -1
        Else
            dr = FCDataSource(index).Row
            index = FCDataSource.Table.Rows.IndexOf(dr)
            If index = -1 Then
                index = 0
            End If
        End If

        Return index
    End Function
    ''' <summary>
    ''' Inserts a row at the current record's table position, or at 0 with no current row, then
    ''' makes the index returned by clsDataSource.InsertRow the current, selected row.
    ''' </summary>
    Public Sub InsertBefore()
        Dim index As Integer

        index = GetCurRowIndexInDataTable()
        ' -1 (no current row) becomes 0, so the new row goes to the top.
        If index = -1 Then index = 0

        index = clsDataSource.InsertRow(index, 数据源表)

        If index >= 0 Then
            CurrentRowIndex = index
            [Select]()
            Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a row one position after the current record in the table; with no current row, -1 +
    ''' 1 gives 0 and the row goes to the top. Example: current record at table index 4 gives an
    ''' insert at 5.
    ''' </summary>
    Public Sub InsertAfter()
        Dim index As Integer

        index = GetCurRowIndexInDataTable()
        index = index + 1

        index = clsDataSource.InsertRow(index, 数据源表)
        ' A negative index from InsertRow means no row was added, so the current row is left
        ' unchanged.
        If index < 0 Then Exit Sub

        CurrentRowIndex = index
        [Select]()
        Refresh()

    End Sub
    ''' <summary>
    ''' Deletes the current row by selecting it and sending a Delete keystroke, so the grid's own
    ''' deletion runs, and ProcessCmdKey can still let ConfirmDelFun refuse it.
    ''' </summary>
    Public Sub Delete选定行()
        Dim index As Integer, bAllowDelete As Boolean

        Try
            index = CurrentRowIndex
            If index < 0 Then
                Exit Sub
            End If

            ' The view's AllowDelete is saved and forced to True so the deletion is permitted even
            ' on a view that blocks deletes, then put back to its earlier value.
            bAllowDelete = FCDataSource.AllowDelete
            FCDataSource.AllowDelete = True

            ' Selecting the row and focusing the grid are needed for the keystroke to reach this
            ' grid and act on that row.
            [Select](index)
            Focus()
            SendKeys.Send("{Del}")
            Refresh()

            FCDataSource.AllowDelete = bAllowDelete
        Catch ex As Exception
            OutputLog(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the cell being edited, then checks every row: first the NotNullColumns, then the
    ''' YZBDS patterns. It returns True when there is nothing to check or all checks pass, and False
    ''' after a warning has been shown or an exception logged.
    ''' </summary>
    Public Function EndEdit数据表格() As Boolean
        Dim col As Integer, row As Integer
        Dim dgCol As DataGridColumnStyle
        Try

            ' Clears the cached table so the next read of 数据源表 resolves the table that is bound
            ' now.
            m_dtSrc = Nothing
            m_dtChg = Nothing

            ' With AllowNew on, the grid shows an empty append row, so one visible row means no
            ' data rows; without it, zero visible rows means the same. Either way it returns True
            ' without validating.
            If FCDataSource.AllowNew Then
                If VisibleRowCount = 1 Then Return True
            Else
                If VisibleRowCount = 0 Then Return True
            End If

            col = CurrentCell.ColumnNumber
            row = CurrentCell.RowNumber
            dgCol = TableStyles(0).GridColumnStyles(col)
            ' EndEdit with shouldAbort False keeps the typed value in the current cell rather than
            ' discarding it.
            EndEdit(dgCol, row, False)

            CurrentRowIndex = CurrentRowIndex

            ' AndAlso keeps the order: pattern checks run only after the not-null check passes,
            ' and each check shows its own warning.
            If CheckNotNullColumns() AndAlso IsColumnValueValidate() Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            OutputLog(ex, Nothing)
            ' An exception is logged and counts as invalid data.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the mouse point falls on a cell or a row header, and False for headers,
    ''' scroll bars and empty areas.
    ''' </summary>
    Public Function IsMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim sht As System.Windows.Forms.DataGrid.HitTestInfo
        sht = HitTest(e.X, e.Y)

        Select Case sht.Type
            Case HitTestType.Cell, HitTestType.RowHeader
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Checks each row of the current view, so rows hidden by RowFilter are not checked; it stops
    ''' at the first failing row, whose warning has already been shown.
    ''' </summary>
    Private Function CheckNotNullColumns() As Boolean
        Dim i As Integer

        If m_strNotNullCols Is Nothing Then Return True

        For i = 0 To FCDataSource.Count - 1
            If CheckOneNotNullColumns(i) = False Then Return False
        Next i
        Return True
    End Function
    ''' <summary>
    ''' A value counts as empty when its ToString is empty, which covers DBNull and empty text.
    ''' Example: with NotNullColumns {"A","B"}, a row with A = "x" and B = DBNull shows a warning
    ''' naming B's header text and returns False.
    ''' </summary>
    Private Function CheckOneNotNullColumns(ByVal index As Integer) As Boolean
        Dim row As DataRow
        Dim colName As String, colDesName As String
        Dim i As Integer

        If m_strNotNullCols Is Nothing Then Return True
        row = FCDataSource(index).Row

        For i = 0 To m_strNotNullCols.Length - 1
            colName = m_strNotNullCols(i)
            ' Reading a field of a deleted row throws, so the RowState test must come first under
            ' AndAlso.
            If row.RowState <> DataRowState.Deleted AndAlso row(colName).ToString = String.Empty Then
                colDesName = GetColName(colName)
                MessageShow.ShowMsg(String.Format("列[{0}]不能为空!", colDesName), MsgStyle.MsgWarning)
                Return False
            End If
        Next i

        Return True
    End Function

    ''' <summary>
    ''' Takes column names from every row of the style table, including rows of other DGIDs;
    ''' GetColRegExp then filters by m_strDGID, so a name with no row for this grid adds no rule.
    ''' Needs m_dsDGStyle set by a SetDGStyle overload, and a table without a YZBDS column skips all
    ''' pattern checks.
    ''' </summary>
    Private Function IsColumnValueValidate() As Boolean
        Dim i As Integer, colName As String
        If m_dsDGStyle.Tables(0).Columns.Contains("YZBDS") Then
            For i = 0 To m_dsDGStyle.Tables(0).Rows.Count - 1
                colName = m_dsDGStyle.Tables(0).Rows(i)("BTZDM").ToString
                If Not IsColumnValueValidate(colName) Then Return False
            Next i
        Else
            Return True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Tests each non-deleted row of the whole table, not just the filtered view, against the
    ''' column's pattern; the second element of the pair is the hint text shown in the warning.
    ''' Regex.IsMatch looks for a match anywhere in the value, so "\d+" accepts "a1" unless the
    ''' pattern is anchored with ^ and $.
    ''' </summary>
    Private Function IsColumnValueValidate(ByVal strColMapName As String) As Boolean
        Dim strRegExp As String(), strValue As String
        Dim row As DataRow, strMsg As String

        strRegExp = GetColRegExp(strColMapName)
        If strRegExp Is Nothing Then Return True

        For Each row In FCDataSource.Table.Rows
            If row.RowState = DataRowState.Deleted Then Continue For
            strValue = row(strColMapName).ToString
            Try
                If Regex.IsMatch(strValue, strRegExp(0)) = False Then
                    strMsg = String.Format("列[{0}]值非法!" + vbCrLf + "列值格式为:{1}", GetColName(strColMapName), strRegExp(1))
                    MessageShow.ShowMsg(strMsg, MsgStyle.MsgWarning)
                    Return False
                End If
            Catch ex As Exception
                MessageShow.ShowMsg(ex.Message, MsgStyle.MsgWarning)
                Return False
            End Try
        Next row

        Return True
    End Function


    ''' <summary>
    ''' Returns {YZBDS, YZTS} from the first style row for this grid and column, or Nothing when
    ''' there is no such row; a DBNull field becomes an empty string through ToString.
    ''' </summary>
    Public Function GetColRegExp(ByVal strColName As String) As String()
        Dim str As String, drs As DataRow()

        str = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strColName)

        drs = m_dsDGStyle.Tables(0).Select(str)
        If Not drs Is Nothing AndAlso drs.Length > 0 Then
            Dim strKey(1) As String
            strKey(0) = drs(0)("YZBDS").ToString
            strKey(1) = drs(0)("YZTS").ToString
            Return strKey
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the header text of the column style mapped to strCol, or strCol itself when there is
    ''' none. TableStyles.Item(0) is read before Contains, so at least one table style must exist.
    ''' </summary>
    Public Function GetColName(ByVal strCol As String) As String
        If Not TableStyles Is Nothing AndAlso Not TableStyles.Item(0).GridColumnStyles Is Nothing AndAlso TableStyles.Item(0).GridColumnStyles.Contains(strCol) Then
            Return TableStyles.Item(0).GridColumnStyles(strCol).HeaderText
        Else
            Return strCol
        End If
    End Function

    ''' <summary>
    ''' Turns a column index into a mapping name. An index past the last column style falls back to
    ''' the table column at that index: with three styles, iCol = 5 reads table column 5.
    ''' </summary>
    Public Function GetColMappingName(ByVal iCol As Integer) As String
        If TableStyles Is Nothing OrElse TableStyles.Item(0).GridColumnStyles Is Nothing OrElse TableStyles.Item(0).GridColumnStyles.Count <= iCol Then
            Return FCDataSource.Table.Columns(iCol).ColumnName
        End If

        Return TableStyles.Item(0).GridColumnStyles(iCol).MappingName

    End Function

    ''' <summary>
    ''' Returns 75 when there is no table style or no column style with that name.
    ''' </summary>
    Public Function GetColWidth(ByVal strCol As String) As Integer
        If TableStyles Is Nothing OrElse TableStyles.Count <= 0 OrElse TableStyles.Item(0).GridColumnStyles Is Nothing OrElse TableStyles.Item(0).GridColumnStyles.Contains(strCol) = False Then
            Return 75
        Else
            Return TableStyles.Item(0).GridColumnStyles(strCol).Width
        End If

    End Function
    ''' <summary>
    ''' Same as the name-based overload, but the column is chosen by its index in the style;
    ''' ShowColTips compares tooltip width against this value.
    ''' </summary>
    Public Function GetColWidth(ByVal iCol As Integer) As Integer
        If TableStyles Is Nothing OrElse TableStyles.Count <= 0 OrElse TableStyles.Item(0).GridColumnStyles Is Nothing OrElse TableStyles.Item(0).GridColumnStyles.Count <= iCol Then
            Return 75
        Else
            Return TableStyles.Item(0).GridColumnStyles(iCol).Width
        End If

    End Function

    ''' <summary>
    ''' Names with no column style, or a grid with no table style, are ignored without error.
    ''' </summary>
    Public Sub SetColReadOnly(ByVal strColName As String, ByVal bReadOnly As Boolean)
        If TableStyles.Count <= 0 OrElse TableStyles.Item(0).GridColumnStyles.Contains(strColName) = False Then Exit Sub
        Dim dgCS As DataGridColumnStyle
        dgCS = TableStyles.Item(0).GridColumnStyles(strColName)
        dgCS.ReadOnly = bReadOnly
    End Sub

    ''' <summary>
    ''' Replaces the item list of an editable combo column; any other column type, or an unknown
    ''' name, is ignored, and Nothing leaves the list empty.
    ''' </summary>
    Public Sub SetColumnDataSource(ByVal strColName As String, ByVal objValues() As Object)
        Dim dgCs As DataGridColumnStyle, dgCBox As DataGridNBComboBox

        If TableStyles.Count <= 0 OrElse TableStyles.Item(0).GridColumnStyles.Contains(strColName) = False Then Exit Sub

        dgCs = TableStyles.Item(0).GridColumnStyles(strColName)
        If Not TypeOf dgCs Is DataGridNBComboBoxColumn Then Exit Sub

        With CType(dgCs, DataGridNBComboBoxColumn).Combo
            dgCBox = CType(dgCs, DataGridNBComboBoxColumn).Combo
            dgCBox.Items.Clear()
            If Not objValues Is Nothing Then dgCBox.Items.AddRange(objValues)
        End With
    End Sub
    Private m_bSort As Boolean = True
    ''' <summary>
    ''' Applied to the first table style when one exists, otherwise to the grid. The stored value is
    ''' also read when SetDGStyleFromDS builds a new table style, so a value set before a style is
    ''' loaded still takes effect.
    ''' </summary>
    Public Property AllowDGSorting() As Boolean
        Get
            Return m_bSort
        End Get
        Set(ByVal Value As Boolean)
            m_bSort = Value
            If TableStyles.Count > 0 Then
                TableStyles.Item(0).AllowSorting = m_bSort
            Else
                AllowSorting = m_bSort
            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Chooses which combo column GetDGComboStyle builds; GetGridColumnStyle maps XSYS kinds 2, 3
    ''' and 4 to 不可编辑, 编码值不可编辑 and 可编辑 in that order.
    ''' </summary>
    Public Enum 下拉框样式
        不可编辑 = 0
        可编辑 = 1
        编码值不可编辑 = 2
    End Enum

    ''' <summary>
    ''' Builds a combo column over one of the BindDataSource entries, chosen by strIndex, which is
    ''' the style row's YSSX text. Column 0 of that source is passed as strColV and column 1 as
    ''' strColM: 不可编辑 passes column 1 twice, 编码值不可编辑 passes column 1 then column 0, and 可编辑 builds a
    ''' DataGridNBComboBoxColumn over column 1.
    ''' </summary>
    Public Function GetDGComboStyle(ByVal strIndex As String, ByVal cstyle As 下拉框样式) As DataGridColumnStyle
        Dim DgColSty As DataGridColumnStyle
        Dim dvT As DataView = Nothing
        Dim index As Integer
        Dim dt As DataTable

        If IsNumeric(strIndex) Then
            index = CType(strIndex, Integer)
        Else
            ' A non-numeric index becomes Integer.MaxValue, which always fails the length test
            ' below, so the empty fallback list is used.
            index = Integer.MaxValue
        End If
        ' An empty Then branch: with no bind list or an index past its end, dvT stays Nothing.
        If m_objBindDS Is Nothing OrElse m_objBindDS.Length <= index Then
        Else
            ' Only a DataSet, DataTable or DataView entry is turned into a view; any other object
            ' also falls through to the empty list.
            If TypeOf m_objBindDS(index) Is DataSet OrElse TypeOf m_objBindDS(index) Is DataTable OrElse TypeOf m_objBindDS(index) Is DataView Then
                dvT = clsDataSource.GetDesDataSrc(m_objBindDS(index), clsDataSource.数据源.DataView)
            End If
        End If

        ' The fallback table has two columns, so the Columns(0) and Columns(1) lookups below still
        ' succeed.
        If dvT Is Nothing Then
            dt = New DataTable
            With dt
                .Columns.Add("DM")
                .Columns.Add("MC")
            End With
            dvT = dt.DefaultView
        End If

        ' A source with fewer than two columns throws at Columns(1); the message goes to LastError
        ' and a plain text column is returned instead.
        Try
            Dim strColV As String, strColM As String
            strColV = dvT.Table.Columns(0).ColumnName
            strColM = dvT.Table.Columns(1).ColumnName

            Select Case cstyle
                Case 下拉框样式.不可编辑
                    DgColSty = New DataGridComboBoxColumn(dvT, strColM, strColM)
                Case 下拉框样式.可编辑
                    DgColSty = New DataGridNBComboBoxColumn(dvT, strColM)
                Case 下拉框样式.编码值不可编辑
                    DgColSty = New DataGridComboBoxColumn(dvT, strColM, strColV)
                Case Else
                    DgColSty = New DataGridComboBoxColumn(dvT, strColM, strColM)
            End Select
            Return DgColSty
        Catch ex As Exception
            m_strLastError = ex.Message
            Return New DataGridTextBoxColumn
        End Try

    End Function
    ''' <summary>
    ''' A fixed two-row list whose dm values are "Y" and "N"; the column is built over name and dm,
    ''' and on error a plain text column is returned after logging.
    ''' </summary>
    Public Function GetZXComboStyle() As DataGridColumnStyle
        Dim dt As New DataTable
        Try
            dt.Columns.Add("name")
            dt.Columns.Add("dm")

            Dim dr As DataRow
            dr = dt.NewRow
            dr("name") = "是"
            dr("dm") = "Y"
            dt.Rows.Add(dr)

            dr = dt.NewRow
            dr("name") = "否"
            dr("dm") = "N"
            dt.Rows.Add(dr)

            GetZXComboStyle = New DataGridComboBoxColumn(dt.DefaultView, "name", "dm")

        Catch ex As Exception
            OutputLog(ex, Nothing)
            GetZXComboStyle = New DataGridTextBoxColumn
        Finally
        End Try
    End Function
    ''' <summary>
    ''' A Boolean check-box column; with AllowNull False a click toggles only between True and False
    ''' and never back to DBNull.
    ''' </summary>
    Public Function GetChkComboStyle() As DataGridColumnStyle
        Dim dgb As New DataGridBoolColumn
        dgb.TrueValue = True
        dgb.FalseValue = False
        dgb.NullValue = System.DBNull.Value
        dgb.AllowNull = False
        Return dgb
    End Function

    ''' <summary>
    ''' Checks the export permission, asks for an .xls path, and runs the export inside the modal
    ''' frm导出文件进度 dialog, which receives this grid as OpObject. When export logging is on, the file
    ''' bytes go to the log function; if that fails, the file is deleted and the export stops with a
    ''' warning.
    ''' </summary>
    Public Function Dg2Excel() As Boolean
        If sharedParasLib.IsCanExpXls = False Then
            m_strLastError = "您没有导出xls的权限"
            ShowMsg(m_strLastError, MsgStyle.MsgWarning)
            Exit Function
        End If
        Dim strFileName As String

        strFileName = LocalSel.SaveFile("Excel文件", "*.xls")

        If strFileName = String.Empty Then Exit Function

        Dim pf As New frm导出文件进度

        pf.FileName = strFileName
        pf.OpObject = Me
        ' Clears the cancel flag before the dialog opens, so a cancel from an earlier export does
        ' not stop this one.
        m_bIsCancelExp = False
        ' The dialog result is captured before Dispose, so it is still available after the form is
        ' gone.
        Dim bOK As Boolean = (pf.ShowDialog = DialogResult.OK)
        pf.Dispose()
        If bOK Then
            If sharedParasLib.IsWriteExpXlsLog = True Then
                Dim byt As Byte()
                byt = Nothing
                byt = FileLib.ReadFile(strFileName)
                If sharedParasLib.WriteLogWhenExpXlsFun(sharedParasLib.SysName, sharedParasLib.AppName, sharedParasLib.StaffID, sharedParasLib.StaffName, Me.m_strCtlName, byt) = False Then
                    FileLib.DeleteFile(strFileName)
                    ShowMsg("写入XLS导出日志失败,导出XLS操作终止", MessageShow.MsgStyle.MsgWarning)
                    Exit Function
                End If
            End If
            If ShowMsg("导出成功!是否打开文件?", MsgStyle.MsgQuery) = MsgBoxResult.Yes Then
                FileLib.ViewFileFromPath(Me.Handle.ToInt32, strFileName)
            End If

        ElseIf m_strLastError <> String.Empty Then
            ShowMsg(m_strLastError, MsgStyle.MsgWarning)
        End If

    End Function

    ''' <summary>
    ''' Writes the view's visible columns (width &gt; 0) to an .xls through cExcelFile, one column
    ''' at a time: the header in row 1, then values from row 2. The progress bar is changed only
    ''' through Invoke, so this can run off the UI thread. The cancel flag is checked before every
    ''' cell; a cancel or exception returns False with m_strLastError set.
    ''' </summary>
    Public Function Exp2ExcelNoByExcel(ByVal FileName As String, ByVal pb As ProgressBar) As Boolean
        Dim xls As cExcelFile, alignment As cExcelFile.CellAlignment
        Dim dvs As DataView = FCDataSource
        Dim col As Integer, row As Integer, i As Integer
        Dim nColCount As Integer, nOutputColCount As Integer
        Dim colName As String, s As String, tmpdouble As Double
        Dim bIsNum As Boolean

        Try
            nColCount = TableStyles.Item(0).GridColumnStyles.Count
            nOutputColCount = 0
            row = 0
            col = 0
            ' Counts the visible columns to size the progress bar.
            For i = 0 To nColCount - 1
                If TableStyles.Item(0).GridColumnStyles(i).Width > 0 Then
                    nOutputColCount += 1
                End If
            Next
            pb.Invoke(New MethodInvoker(Sub() pb.Minimum = 0))
            ' One step per header and per cell, plus 5 after setup and 5 after closing. Example: 4
            ' visible columns and 10 rows give 4 × 11 + 10 = 54, reached as 5, then 4 + 40, then
            ' 5.
            pb.Invoke(New MethodInvoker(Sub() pb.Maximum = nOutputColCount * (dvs.Count + 1) + 10))
            If m_bIsCancelExp = True Then
                m_strLastError = "用户取消!"
                Return False
            End If

            ' The file is created before anything is written; the Finally block closes it when the
            ' method leaves early.
            xls = New cExcelFile
            xls.CreateFile(FileName)

            With xls
                .SetMargin(cExcelFile.MarginTypes.TopMargin, 1.5)

                .SetMargin(cExcelFile.MarginTypes.LeftMargin, 1.5)

                .SetMargin(cExcelFile.MarginTypes.RightMargin, 1.5)

                .SetMargin(cExcelFile.MarginTypes.BottomMargin, 1.5)

                .SetFont("宋体", "12", cExcelFile.FontFormatting.xlNoFormat)

                .SetFont("宋体", "12", cExcelFile.FontFormatting.xlBold)


                pb.Invoke(New MethodInvoker(Sub() pb.Value = 5))
                If m_bIsCancelExp = True Then
                    m_strLastError = "用户取消!"
                    Return False
                End If

                bIsNum = False
                ' n counts only output columns from 0, so hidden columns leave no gaps; cExcelFile
                ' columns start at 1, hence n + 1.
                Dim n As Integer = -1
                For col = 0 To nColCount - 1
                    If TableStyles.Item(0).GridColumnStyles(col).Width > 0 Then
                        If m_bIsCancelExp = True Then
                            m_strLastError = "用户取消!"
                            Return False
                        End If
                        n += 1
                        ' The grid width in pixels is divided by 6 for the sheet width, so a
                        ' 120-pixel column gets 20.
                        .SetColumnWidth(n + 1, n + 1, TableStyles.Item(0).GridColumnStyles(col).Width / 6)
                        ' All three HorizontalAlignment values are mapped, so alignment is always
                        ' set before it is used.
                        Select Case TableStyles.Item(0).GridColumnStyles(col).Alignment
                            Case System.Windows.Forms.HorizontalAlignment.Center
                                alignment = cExcelFile.CellAlignment.xlHAlignCenter
                            Case System.Windows.Forms.HorizontalAlignment.Left
                                alignment = cExcelFile.CellAlignment.xlHAlignLeft
                            Case System.Windows.Forms.HorizontalAlignment.Right
                                alignment = cExcelFile.CellAlignment.xlHAlignRight
                        End Select
                        ' Headers go to sheet row 1 with xlFont6 and data cells use xlFont0.
                        .WriteValue(cExcelFile.ValueTypes.xlText, cExcelFile.CellFont.xlFont6, alignment, cExcelFile.CellHiddenLocked.xlLocked, 1, n + 1, TableStyles.Item(0).GridColumnStyles(col).HeaderText, 0)
                        pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                        colName = TableStyles.Item(0).GridColumnStyles(col).MappingName
                        If m_bIsCancelExp = True Then
                            m_strLastError = "用户取消!"
                            Return False
                        End If

                        If dvs.Count > 0 Then
                            For row = 0 To dvs.Count - 1
                                If m_bIsCancelExp = True Then
                                    m_strLastError = "用户取消!"
                                    Return False
                                End If

                                bIsNum = False
                                ' View row r is written to sheet row r + 2, under the header row.
                                s = dvs(row).Row(colName).ToString
                                ' A value that parses as Double and whose field is not a String is
                                ' written as a number. Decimal 12.5 becomes a number, while the
                                ' text "007" in a string column stays text and keeps its leading
                                ' zeros; DBNull gives "", which fails the parse and is written as
                                ' text.
                                Try
                                    tmpdouble = Double.Parse(s)
                                    bIsNum = True
                                Catch ex As Exception
                                    bIsNum = False
                                End Try

                                Select Case TableStyles.Item(0).GridColumnStyles(col).Alignment
                                    Case System.Windows.Forms.HorizontalAlignment.Center
                                        alignment = cExcelFile.CellAlignment.xlHAlignCenter
                                    Case System.Windows.Forms.HorizontalAlignment.Left
                                        alignment = cExcelFile.CellAlignment.xlHAlignLeft
                                    Case System.Windows.Forms.HorizontalAlignment.Right
                                        alignment = cExcelFile.CellAlignment.xlHAlignRight
                                End Select

                                If bIsNum AndAlso dvs(row).Row(colName).GetType IsNot GetType(String) Then
                                    .WriteValue(cExcelFile.ValueTypes.xlValues, cExcelFile.CellFont.xlFont0, alignment, cExcelFile.CellHiddenLocked.xlLocked, row + 2, n + 1, tmpdouble, 0)
                                Else
                                    .WriteValue(cExcelFile.ValueTypes.xlText, cExcelFile.CellFont.xlFont0, alignment, cExcelFile.CellHiddenLocked.xlLocked, row + 2, n + 1, s, 0)
                                End If

                                pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                            Next row

                        End If


                    End If

                Next col
                ' One last cancel check before the file is closed and reported as complete.
                If m_bIsCancelExp = True Then
                    m_strLastError = "用户取消!"
                    Return False
                End If
                .CloseFile()
                pb.Invoke(New MethodInvoker(Sub() pb.Value += 5))
            End With
            Return True

        Catch ex As Exception
            m_strLastError = "导出失败!" + vbCrLf + ex.ToString
            Return False
        Finally
            ' CloseFile does nothing once the file is closed; a cancel or an error closes it here.
            If xls IsNot Nothing Then xls.CloseFile()
        End Try
    End Function

    ''' <summary>
    ''' iRow is a view index. Combo columns answer through their own GetColValue; any other column
    ''' returns the mapped field's text.
    ''' </summary>
    Public Function GetColumnValue(ByVal iRow As Integer, ByVal colStyle As DataGridColumnStyle) As String
        Dim dgcs As DataGridComboBoxColumn

        If TypeOf colStyle Is DataGridComboBoxColumn Then
            dgcs = CType(colStyle, DataGridComboBoxColumn)
            Return dgcs.GetColValue(iRow)
        Else
            Return FCDataSource(iRow).Row(colStyle.MappingName).ToString
        End If

    End Function

    Private Sub FCDataGrid_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Scroll
        '进行Scroll后,Grid可能会失去焦点
        Focus()
    End Sub
    ''' <summary>
    ''' Handles a right-click from OnMouseUp. A click outside every row and column on a bound grid
    ''' opens the export menu; a column header records the column and opens the column menu; a row
    ''' header opens the row menu; a cell records its row and column only when StyleSaveFile is
    ''' False.
    ''' </summary>
    Private Sub GridRightClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sht As System.Windows.Forms.DataGrid.HitTestInfo
        sht = HitTest(e.X, e.Y)
        If sht.Row = -1 AndAlso sht.Column = -1 AndAlso Not DataSource Is Nothing Then
            GridPointClick(Me)
        End If

        Select Case sht.Type
            Case HitTestType.ColumnHeader
                ' m_iColIndex is read later by the search, batch-replace and developer-info menu
                ' actions.
                m_iColIndex = sht.Column
                GridColumnRightClk(e)
            Case HitTestType.RowHeader
                AddRowSetMenu(Me)
            Case HitTestType.Cell
                If Not m_bStlyeSaveFile Then
                    m_iColIndex = sht.Column
                    m_iRowIndex = sht.Row
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Needs a current row and a writable grid and column, then opens Frm批替代值 for column
    ''' m_iColIndex; the 批替代 and 查找替换 menu items both lead here.
    ''' </summary>
    Private Sub SetEditColTxt()
        Try

            If CurrentRowIndex < 0 Then
                ShowMsg("没有需要批替代的行!", MsgStyle.MsgWarning)
                Exit Sub
            End If
            If [ReadOnly] OrElse TableStyles.Item(0).GridColumnStyles(m_iColIndex).ReadOnly Then
                ShowMsg("列只读,无法修改!", MsgStyle.MsgWarning)
                Exit Sub
            End If
            Dim pcms As New Frm批替代值
            With pcms
                .FCDG = Me
                .SelColIndex = m_iColIndex
                .ShowDialog()
                .Dispose()
            End With

        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the first column style whose mapping name matches, or -1 when unbound,
    ''' unstyled or not found; exceptions are logged and also give -1.
    ''' </summary>
    Private Function GetFirstColIndex(ByVal mappingName As String) As Integer
        Dim iColNum As Integer, col As Integer
        Try
            If DataSource Is Nothing OrElse TableStyles.Count <= 0 Then
                GetFirstColIndex = -1
                Exit Function
            End If

            iColNum = TableStyles.Item(0).GridColumnStyles.Count

            If iColNum <= 0 Then
                GetFirstColIndex = -1
                Exit Function
            End If
            For col = 0 To iColNum - 1
                If TableStyles.Item(0).GridColumnStyles.Item(col).MappingName = mappingName Then GetFirstColIndex = col : Exit Function
            Next
            GetFirstColIndex = -1
        Catch ex As Exception
            Dim str As String
            str = ex.ToString
            OutputLog(str, Nothing)
            GetFirstColIndex = -1
        End Try
    End Function


    ''' <summary>
    ''' Builds a two-column table listing the visible columns in style order, with the header text
    ''' in CNWORD and the mapping name in DBWORD; it is empty when unbound or unstyled and Nothing
    ''' after a logged error.
    ''' </summary>
    Private Function GetComDs() As DataSet
        Try
            Dim ds As New DataSet, dt As New DataTable, dr As DataRow, col As DataColumn, i As Integer
            col = New DataColumn
            col.ColumnName = "CNWORD"
            col.DataType = GetType(String)
            dt.Columns.Add(col)
            col = New DataColumn
            col.ColumnName = "DBWORD"
            col.DataType = GetType(String)
            dt.Columns.Add(col)
            ds.Tables.Add(dt)
            If Not DataSource Is Nothing AndAlso TableStyles.Count > 0 AndAlso TableStyles.Item(0).GridColumnStyles.Count > 0 Then
                For i = 0 To TableStyles.Item(0).GridColumnStyles.Count - 1
                    If TableStyles.Item(0).GridColumnStyles(i).Width > 0 Then
                        dr = ds.Tables(0).NewRow
                        dr("CNWORD") = TableStyles.Item(0).GridColumnStyles(i).HeaderText
                        dr("DBWORD") = TableStyles.Item(0).GridColumnStyles(i).MappingName
                        ds.Tables(0).Rows.Add(dr)
                    End If
                Next i
            End If
            GetComDs = ds
        Catch ex As Exception
            Dim str As String
            str = ex.ToString
            OutputLog(str, Nothing)
            GetComDs = Nothing
        End Try
    End Function
    Private Sub GridColumnRightClk(ByVal e As System.Windows.Forms.MouseEventArgs)
        AddColSetMenu(Me)
    End Sub
    ''' <summary>
    ''' Menu for a click outside every cell: an export item, plus, when StyleSaveFile is False, an
    ''' item showing the grid ID that has no click handler.
    ''' </summary>
    Private Sub GridPointClick(ByRef dg As System.Windows.Forms.DataGrid)
        If dg.TableStyles.Count = 0 Then Exit Sub
        Dim dgts As DataGridTableStyle
        dgts = dg.TableStyles.Item(0)
        If dgts Is Nothing Then Exit Sub
        Dim cms As ContextMenu, cm As MenuItem
        cms = New ContextMenu()
        cm = New MenuItem("导出到Excel(&E)")
        cm.Shortcut = Shortcut.CtrlE
        cms.MenuItems.Add(cm)
        AddHandler cm.Click, AddressOf ColSetMenuClick

        If Not m_bStlyeSaveFile Then
            cms.MenuItems.Add("-")
            cm = New MenuItem(String.Format("表格ID:{0}", m_strDGID))
            cms.MenuItems.Add(cm)
        End If

        ' Control.MousePosition is in screen coordinates, so it is converted to client coordinates
        ' for Show.
        cms.Show(Me, PointToClient(System.Windows.Forms.Control.MousePosition))
    End Sub

    Private Sub ColumnSearch(ByVal iCol As Integer)
        Dim strMName As String, strColText As String
        strMName = GetColMappingName(iCol)
        strColText = Me.GetColName(strMName)
    End Sub

    ''' <summary>
    ''' The right-click menus are opened before the base handler runs.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then GridRightClick(e)

        MyBase.OnMouseUp(e)
    End Sub
    '获取或设置是否检查行空数据
    Private m_bInputCheckNull As Boolean
    ''' <summary>
    ''' When True, OnCurrentCellChanged checks the current row's required columns on each cell
    ''' change and, on failure, returns before the base handler runs and before LastSelRowIndex is
    ''' updated.
    ''' </summary>
    Public Property InputCheckNull() As Boolean
        Get
            Return m_bInputCheckNull
        End Get
        Set(ByVal value As Boolean)
            m_bInputCheckNull = value
        End Set
    End Property

    '获取或设置原来所选择的行
    Private m_iLastSelRow As Integer = -1

    ''' <summary>
    ''' Updated after each current-cell change that reaches the base handler; stays -1 until then.
    ''' </summary>
    Public Property LastSelRowIndex() As Integer
        Get
            Return m_iLastSelRow
        End Get
        Set(ByVal value As Integer)
            m_iLastSelRow = value
        End Set
    End Property

    ''' <summary>
    ''' With no current row nothing runs, not even the base handler. Otherwise the hosted text box's
    ''' double-click is wired to CellDBClick; remove-then-add keeps exactly one handler even though
    ''' this runs on every cell change. Both Try blocks ignore errors.
    ''' </summary>
    Protected Overrides Sub OnCurrentCellChanged(ByVal e As System.EventArgs)
        Dim dgcs As DataGridColumnStyle, iCol As Integer
        If CurrentRowIndex >= 0 Then
            Try
                If m_bInputCheckNull AndAlso Not CheckOneNotNullColumns(CurrentRowIndex) Then
                    Exit Sub
                End If
                iCol = CurrentCell.ColumnNumber
                dgcs = TableStyles.Item(0).GridColumnStyles(iCol)
                If TypeOf dgcs Is DataGridTextBoxColumn Then
                    Dim tb As TextBox
                    tb = CType(TableStyles.Item(0).GridColumnStyles(iCol), DataGridTextBoxColumn).TextBox
                    RemoveHandler tb.DoubleClick, AddressOf CellDBClick

                    AddHandler tb.DoubleClick, AddressOf CellDBClick
                End If
            Catch ex As Exception
            End Try

            Try
                MyBase.OnCurrentCellChanged(e)
                m_iLastSelRow = CurrentRowIndex
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Routes a double-click inside the hosted edit box to OnDoubleClick, so it is handled like a
    ''' double-click on the grid.
    ''' </summary>
    Private Sub CellDBClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnDoubleClick(e)
    End Sub

#Region "双击弹出明细"
    Private m_bDoubleClickModify As Boolean = True
    ''' <summary>
    ''' True by default; when False, a double-click no longer opens the detail form.
    ''' </summary>
    Public WriteOnly Property DoublicClickModify() As Boolean
        Set(ByVal Value As Boolean)
            m_bDoubleClickModify = Value
        End Set
    End Property
    Private m_bBatchReplace As Boolean = True
    ''' <summary>
    ''' True by default; controls the two replace items in the column-header menu, which also need a
    ''' writable grid.
    ''' </summary>
    Public WriteOnly Property BatchReplace() As Boolean
        Set(ByVal Value As Boolean)
            m_bBatchReplace = Value
        End Set
    End Property
    ''' <summary>
    ''' Hit-tests the mouse position; a point outside every row and column is ignored. A
    ''' double-click on a writable check-box column is left alone, so it only toggles the box.
    ''' Otherwise the detail form opens when allowed and the grid writable, and the base event is
    ''' raised, both only when there is a current row.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        Dim shtInfo As HitTestInfo, iCol As Integer
        Dim dgcs As DataGridColumnStyle

        shtInfo = HitTest(PointToClient(MousePosition))
        If shtInfo.Row = -1 AndAlso shtInfo.Column = -1 Then Exit Sub

        iCol = shtInfo.Column
        If iCol > 0 Then
            dgcs = TableStyles.Item(0).GridColumnStyles(iCol)
            If Not dgcs.ReadOnly AndAlso TypeOf dgcs Is DataGridBoolColumn Then Exit Sub
        End If

        If CurrentRowIndex >= 0 Then
            If m_bDoubleClickModify AndAlso Not [ReadOnly] Then ShowDetail()
            MyBase.OnDoubleClick(e)
        End If
    End Sub
    ''' <summary>
    ''' Opens Frm数据修改 modally for this grid; RowCtlCount is 2 when ColumnCount is 8 or more, so 10
    ''' visible columns give 2 and 5 give 1.
    ''' </summary>
    Private Sub ShowDetail()
        If CurrentRowIndex < 0 Then Exit Sub
        Dim pform As New Frm数据修改
        With pform
            .BindCtl = Me
            .RowCtlCount = IIf(ColumnCount >= 8, 2, 1)
            .ShowDialog()
            .Dispose()
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Selects every row of the current view by index.
    ''' </summary>
    Public Sub SelectAll()
        Dim i As Integer
        If FCDataSource Is Nothing Then Exit Sub
        For i = 0 To FCDataSource.Count - 1
            [Select](i)
        Next i
    End Sub
    ''' <summary>
    ''' Focuses the grid, then clears the selection on every view row.
    ''' </summary>
    Public Sub UnSelectAll()
        Dim i As Integer
        If FCDataSource Is Nothing Then Exit Sub
        Focus()
        For i = 0 To FCDataSource.Count - 1
            UnSelect(i)
        Next i
    End Sub
#Region "样式表相关"
    ''' <summary>
    ''' Reads the style file with its schema and passes the loaded table and an empty structure
    ''' table to clsDataSource.UpdateDataTable before returning it. When the file is missing, it
    ''' calls FileLib.CreateDirectory with the path and returns an empty style set.
    ''' </summary>
    Public Function GetDGStyleDS(ByVal strFileName As String) As DataSet
        Dim dsStructure As DataSet
        dsStructure = GetDGStyleDS()
        If FileLib.IsFileExists(strFileName, FileLib.路径判断条件.文件) Then
            Dim ds As DataSet
            ds = New DataSet

            ds.ReadXml(strFileName, XmlReadMode.ReadSchema)

            clsDataSource.UpdateDataTable(ds.Tables(0), dsStructure.Tables(0))
            Return ds
        Else
            FileLib.CreateDirectory(strFileName)
            Return GetDGStyleDS()
        End If
    End Function

    ''' <summary>
    ''' Layout of the style table, one row per grid column. As used here: DGID groups rows by grid,
    ''' BTXH sets the order, BTZDM is the mapping name, BTZWM the header, BTKD the width, XSYS the
    ''' 单元格样式 value, YSSX the BindDataSource index for combos, SFXS 1 for visible, SFKX 1 for
    ''' writable, DQFS the alignment, SFWK "0" for required, YZBDS and YZTS the pattern and its
    ''' hint, YS a colour.
    ''' </summary>
    Public Function GetDGStyleDS() As DataSet
        Dim ds As DataSet = New DataSet

        ds.Tables.Add(New DataTable)
        With ds.Tables(0).Columns
            .Add(New DataColumn("DGID", GetType(String)))
            .Add(New DataColumn("BTXH", GetType(Integer)))
            .Add(New DataColumn("BTZDM", GetType(String)))
            .Add(New DataColumn("BTZWM", GetType(String)))
            .Add(New DataColumn("BTKD", GetType(Integer)))
            .Add(New DataColumn("XSYS", GetType(Integer)))
            .Add(New DataColumn("YSSX", GetType(String)))
            .Add(New DataColumn("SFXS", GetType(Integer)))
            .Add(New DataColumn("SFKX", GetType(Integer)))
            .Add(New DataColumn("DQFS", GetType(Integer)))
            .Add(New DataColumn("SFWK", GetType(Integer)))

            .Add(New DataColumn("YZBDS", GetType(String)))
            .Add(New DataColumn("YZTS", GetType(String)))
            .Add(New DataColumn("YS", GetType(String)))
        End With

        Return ds
    End Function
    ''' <summary>
    ''' Builds style rows under DGID "0" for a grid that edits style tables, one row per editable
    ''' style field. The parallel arrays are read by the same index and must all have 11 entries.
    ''' </summary>
    Public Function GetStyleEditDGStyle() As DataSet
        Dim ds As DataSet, dr As DataRow
        Dim iColW() As Integer, iXSYS() As Integer
        Dim yssx() As String, colName() As String, colcName() As String, strDGID As String = "0"
        Dim nullab() As Integer

        ds = GetDGStyleDS()

        colName = New String() {"BTZDM", "BTZWM", "BTKD", "XSYS", "YSSX", "SFXS", "SFKX", "DQFS", "SFWK", "YZBDS", "YZTS"}
        colcName = New String() {"字段名", "中文名", "宽度", "显示样式", "样式属性", "是否显示", "是否可写", "对齐方式", "是否为空", "验证表达式", "验证提示"}
        iColW = New Integer() {80, 120, 60, 200, 60, 60, 60, 60, 60, 120, 120}
        ' Kind 3 makes those fields combo columns; their YSSX values 0 to 4 pick entries in
        ' GetStyleEditDGBindDataSource: XSYS uses 0, the cell-kind list; DQFS uses 3, the
        ' alignment list; SFXS, SFKX and SFWK use 1, 2 and 4, the yes/no copies.
        iXSYS = New Integer() {0, 0, 0, 3, 0, 3, 3, 3, 3, 0, 0}
        yssx = New String() {"0", "0", "0", "0", "0", "1", "2", "3", "4", "0", "0"}
        nullab = New Integer() {0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 1}

        dr = Nothing


        With ds.Tables(0)
            Dim i As Integer
            For i = 0 To colName.Length - 1
                dr = .NewRow
                dr("DGID") = strDGID
                dr("BTXH") = i + 1
                dr("BTZDM") = colName(i)
                dr("BTZWM") = colcName(i)
                dr("BTKD") = iColW(i)
                dr("XSYS") = iXSYS(i)
                dr("YSSX") = yssx(i)
                dr("SFXS") = 1
                dr("SFKX") = 1
                dr("DQFS") = 0
                dr("SFWK") = nullab(i)
                .Rows.Add(dr)
            Next

        End With

        ' AcceptChanges makes these built-in rows count as unchanged.
        ds.AcceptChanges()
        Return ds
    End Function

    ''' <summary>
    ''' Numbers stored in XSYS; GetGridColumnStyle picks the column class from them, and -1 or any
    ''' unknown value gives a text box.
    ''' </summary>
    Enum 单元格样式
        文本框 = 0
        日期型 = 1
        不可编辑保存名称下拉列表框 = 2
        不可编辑保存编码下拉列表框 = 3
        可编辑下拉列表框 = 4
        复选框 = 5
        空 = -1
    End Enum
    ''' <summary>
    ''' The array order must match the YSSX indices used in GetStyleEditDGStyle; each yes/no entry
    ''' is a separate copy, so every combo gets its own DataSet.
    ''' </summary>
    Public Function GetStyleEditDGBindDataSource() As Object()
        Dim dsEnum As DataSet, dsYesNo As DataSet, dsHorAlign As DataSet

        dsEnum = clsDataSource.GetEnumDataSet(GetType(单元格样式))
        dsHorAlign = clsDataSource.GetEnumDataSet(GetType(System.Windows.Forms.HorizontalAlignment))
        dsYesNo = clsDataSource.GetYesNoDS()

        Return New Object() {dsEnum, dsYesNo.Copy, dsYesNo.Copy, dsHorAlign, dsYesNo.Copy}
    End Function

    ''' <summary>
    ''' Matches the style rows for strDGID to the columns of dv's table, then applies them. With no
    ''' rows for that ID, one default row per data column is added. Otherwise, default rows are
    ''' appended for data columns with no row, and this ID's rows whose BTZDM is no longer a data
    ''' column are deleted. Example: rows A and B, data columns B and C give a new row for C and no
    ''' row for A.
    ''' </summary>
    Public Sub SetDGStyle(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView, ByRef dg As DataGrid)
        Dim i As Integer
        Dim strDWFilter As String, cols() As String
        Dim strSort As String = "BTXH asc", drs() As DataRow

        strDWFilter = String.Format("DGID='{0}'", strDGID)

        drs = ds.Tables(0).Select(strDWFilter, strSort)

        If drs Is Nothing OrElse drs.Length = 0 Then
            FillStyleDSFromDataSrc(ds, strDGID, dv)
        Else
            Dim iMaxO As Integer, strColName As String, col As Integer
            Dim datr As DataRow, drso() As DataRow, sFilter As String

            ' dv must be a bound view, since its table's columns drive the matching.
            col = dv.Table.Columns.Count
            cols = New String(col - 1) {}
            ' The starting BTXH is the largest value in the whole style table across all DGIDs, so
            ' each added column sorts after the existing ones.
            iMaxO = clsDataSource.GetColMaxVal(ds.Tables(0), "BTXH")
            For i = 0 To col - 1
                strColName = dv.Table.Columns(i).ColumnName

                cols(i) = strColName

                strDWFilter = String.Format("DGID='{0}' and BTZDM='{1}'", strDGID, strColName)

                drso = ds.Tables(0).Select(strDWFilter)

                If drso Is Nothing OrElse drso.Length = 0 Then
                    With ds.Tables(0)
                        datr = .NewRow
                        datr("DGID") = strDGID

                        iMaxO += 1

                        datr("BTXH") = iMaxO
                        datr("BTZDM") = strColName
                        datr("BTZWM") = strColName
                        ' Defaults for an added column: width 100, visible, read-only,
                        ' left-aligned, not required.
                        datr("BTKD") = 100
                        datr("XSYS") = 0
                        datr("SFXS") = 1
                        datr("SFKX") = 0
                        datr("DQFS") = 0
                        datr("SFWK") = 1

                        .Rows.Add(datr)

                    End With
                End If
            Next i

            ' Builds a "not in" list of the current data column names for this DGID, so only rows
            ' for columns that no longer exist are removed.
            sFilter = "DGID='" & strDGID & "' and BTZDM not in " & clsSQL.GetMultiValCond(cols, clsSQL.字段类型.文本)
            With ds.Tables(0)
                clsDataSource.DeleteFilterRow(ds.Tables(0), sFilter, True)
            End With

        End If

        SetDGStyleFromDS(ds, strDGID, dv, dg)
    End Sub
    ''' <summary>
    ''' Header text for a column whose header equals its field name. On first use,
    ''' FCDataGridView.DefDGStyle is filled once from sharedParasLib.TbCommentsTable, mapping
    ''' COLUMN_NAME to COMMENTS, and shared by every grid. The field name is returned when there is
    ''' no comments table or no matching row.
    ''' </summary>
    Private Function ConvDefDGStyle(ByVal strBTZDM As String) As String
        If Not sharedParasLib.TbCommentsTable Is Nothing AndAlso FCDataGridView.DefDGStyle Is Nothing Then
            Dim dt As New DataTable, dr As DataRow, drNew As DataRow

            With dt
                .Columns.Add("BTZDM")
                .Columns.Add("BTZWM")
            End With

            For Each dr In sharedParasLib.TbCommentsTable.Rows
                drNew = dt.NewRow
                drNew("BTZDM") = dr("COLUMN_NAME")
                drNew("BTZWM") = dr("COMMENTS")
                dt.Rows.Add(drNew)
            Next

            FCDataGridView.DefDGStyle = New DataSet
            FCDataGridView.DefDGStyle.Tables.Add(dt)
        End If
        If FCDataGridView.DefDGStyle Is Nothing Then Return strBTZDM

        Dim strFilter As String, drsRet() As DataRow
        strFilter = String.Format("BTZDM = '{0}'", strBTZDM)
        drsRet = FCDataGridView.DefDGStyle.Tables(0).Select(strFilter)

        If drsRet.Length = 0 Then
            Return strBTZDM
        Else
            Return drsRet(0)("BTZWM").ToString
        End If

    End Function
    ''' <summary>
    ''' Makes ds and strDGID the grid's current style set, which validation, width tracking and the
    ''' menus read, then replaces all table styles with one mapped to the view's table name. Each
    ''' style row, in BTXH order, adds a column style; a row that throws sets LastError and is
    ''' skipped while the rest go on. Hidden columns stay in the style with width 0, so they can be
    ''' shown again.
    ''' </summary>
    Private Sub SetDGStyleFromDS(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView, ByRef dg As DataGrid)
        Dim strDWFilter As String, strSort As String = "BTXH asc", drs() As DataRow
        Dim dr As DataRow
        Dim dgts As New DataGridTableStyle, ctl As Control, dgc As DataGridColumnStyle
        Dim strNoNullCols() As String = Nothing, index As Integer
        strDWFilter = String.Format("DGID='{0}'", strDGID)

        drs = ds.Tables(0).Select(strDWFilter, strSort)
        ctl = Nothing

        index = -1
        m_dsDGStyle = ds
        m_strDGID = strDGID
        With dg
            .BackgroundColor = ZALRETOCommon.BACKCOLOR
            .TableStyles.Clear()
            m_iColumnCount = 0

            dgts.MappingName = dv.Table.TableName
            dgts.AlternatingBackColor = ZALRETOCommon.ALTERNATINGBACKCOLOR
            dgts.AllowSorting = m_bSort
            dgts.RowHeaderWidth = m_iRowHeadersWidth
            dgts.PreferredRowHeight = m_iRowHeadersHeight
            For Each dr In drs
                Try
                    Dim iColor As Integer = -1
                    ' YS is used only when present; -1 means no colour.
                    If Not dr.IsNull("YS") Then iColor = dr("YS")
                    dgc = GetGridColumnStyle(CommonFun.Obj2Number(dr("XSYS")), dr("YSSX").ToString, iColor)
                    ctl = GetGridColumnControl(dgc)
                    dgc.MappingName = dr("BTZDM").ToString
                    ' A header equal to the field name is looked up in the shared default headers.
                    If dr("BTZDM").ToString = dr("BTZWM").ToString Then
                        dgc.HeaderText = ConvDefDGStyle(dr("BTZDM").ToString)
                    Else
                        dgc.HeaderText = dr("BTZWM").ToString
                    End If
                    ' SFXS 1 uses BTKD as the width; any other value gives width 0, which hides
                    ' the column but keeps it.
                    If CommonFun.Obj2Number(dr("SFXS")) = 1 Then
                        dgc.Width = CommonFun.Obj2Number(dr("BTKD"))
                    Else
                        dgc.Width = 0
                    End If
                    ' DQFS is taken as a HorizontalAlignment value: 0 Left, 1 Right, 2 Center.
                    dgc.Alignment = CommonFun.Obj2Number(dr("DQFS"))
                    ' Only SFKX = 1 makes the column writable; any other value, including a
                    ' missing one, makes it read-only.
                    dgc.ReadOnly = Not (CommonFun.Obj2Number(dr("SFKX")) = 1)

                    '不能设置:0
                    dgc.NullText = String.Empty

                    dgts.GridColumnStyles.Add(dgc)

                    ' Counts visible columns for ColumnCount; later width changes do not update
                    ' the count.
                    If dgc.Width > 0 Then m_iColumnCount += 1

                    ' Each required column grows the array by one with ReDim Preserve, so the list
                    ' keeps BTXH order.
                    If dr("SFWK").ToString = "0" Then index += 1 : ReDim Preserve strNoNullCols(index) : strNoNullCols(index) = dr("BTZDM").ToString
                    ' Each new column style reports width changes to ColWidthChanged, which keeps
                    ' its style row current.
                    AddHandler dgc.WidthChanged, AddressOf ColWidthChanged
                    If strNoNullCols IsNot Nothing AndAlso strNoNullCols.Length > 0 Then NotNullColumns = strNoNullCols
                Catch ex As Exception
                    m_strLastError = ex.Message
                End Try
            Next
            .TableStyles.Add(dgts)
        End With
    End Sub
    ''' <summary>
    ''' Creates the column style for an XSYS kind and applies the YS colour to its text or combo. A
    ''' colour conversion error leaves the colour empty, and an empty colour is skipped for the
    ''' text, date and name-combo kinds.
    ''' </summary>
    Private Function GetGridColumnStyle(ByVal iXSYS As Integer, ByVal strYSSX As String, ByVal iColor As Integer) As DataGridColumnStyle
        Dim dcs As DataGridColumnStyle
        Dim clr As Color = New Color
        Try
            If iColor <> -1 Then clr = CommonFun.GetColorFromRGB(iColor)
        Catch ex As Exception
            clr = Nothing
        End Try

        Select Case iXSYS
            Case 单元格样式.文本框
                dcs = New DataGridTextBoxColumn
                If clr <> Nothing Then
                    CType(dcs, DataGridTextBoxColumn).TextBox.ForeColor = clr
                End If
            Case 单元格样式.日期型
                dcs = New DataGridTextDateColumn
                If clr <> Nothing Then
                    CType(dcs, DataGridTextDateColumn).TextBox.ForeColor = clr
                End If
            Case 单元格样式.不可编辑保存名称下拉列表框
                dcs = GetDGComboStyle(strYSSX, 下拉框样式.不可编辑)
                If clr <> Nothing Then
                    With CType(dcs, DataGridComboBoxColumn)
                        .ForeColor = clr
                        .Combo.ForeColor = clr
                    End With
                End If
            Case 单元格样式.不可编辑保存编码下拉列表框
                dcs = GetDGComboStyle(strYSSX, 下拉框样式.编码值不可编辑)
                With CType(dcs, DataGridComboBoxColumn)
                    .ForeColor = clr
                    .Combo.ForeColor = clr
                End With
            Case 单元格样式.可编辑下拉列表框
                dcs = GetDGComboStyle(strYSSX, 下拉框样式.可编辑)
                CType(dcs, DataGridNBComboBoxColumn).Combo.ForeColor = clr
            Case 单元格样式.复选框
                dcs = GetChkComboStyle()
            Case Else
                dcs = New DataGridTextBoxColumn
                With CType(dcs, DataGridTextBoxColumn)
                    .TextBox.ForeColor = clr
                End With
        End Select

        Return dcs
    End Function

    ''' <summary>
    ''' Returns the hosted TextBox for text and date columns and Nothing for any other kind.
    ''' </summary>
    Private Function GetGridColumnControl(ByVal colStyle As DataGridColumnStyle) As Control
        Dim ctl As Control = Nothing
        If TypeOf colStyle Is DataGridTextBoxColumn Then
            ctl = CType(colStyle, DataGridTextBoxColumn).TextBox
        ElseIf TypeOf colStyle Is DataGridTextDateColumn Then
            ctl = CType(colStyle, DataGridTextDateColumn).TextBox
        End If
        Return ctl
    End Function
    ''' <summary>
    ''' Runs only while StyleSaveFile is on. Width 0 sets SFXS to 0 and keeps BTKD, so showing the
    ''' column again restores its last width; any other width sets SFXS 1 and stores it. Example: a
    ''' 120-wide column dragged to 0 keeps BTKD 120, and the show item later restores 120.
    ''' </summary>
    Private Sub ColWidthChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_bStlyeSaveFile Then Exit Sub
        Dim dcs As DataGridColumnStyle, strBTZDM As String, strColFilter As String
        Dim drs() As DataRow, dr As DataRow
        dcs = CType(sender, DataGridColumnStyle)
        strBTZDM = dcs.MappingName
        strColFilter = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strBTZDM)

        drs = m_dsDGStyle.Tables(0).Select(strColFilter)

        If drs IsNot Nothing AndAlso drs.Length > 0 Then
            For Each dr In drs
                If dcs.Width = 0 Then
                    drs(0)("SFXS") = 0
                Else
                    drs(0)("SFXS") = 1
                    drs(0)("BTKD") = dcs.Width
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one default row per data column with BTXH counting from 0, then accepts them as
    ''' unchanged.
    ''' </summary>
    Private Sub FillStyleDSFromDataSrc(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView)
        Dim dr As DataRow, j As Integer

        With ds.Tables(0)
            For j = 0 To dv.Table.Columns.Count - 1
                dr = .NewRow
                dr("DGID") = strDGID
                dr("BTXH") = j
                dr("BTZDM") = dv.Table.Columns(j).ColumnName
                dr("BTZWM") = dr("BTZDM")
                dr("BTKD") = 100
                dr("XSYS") = 0
                dr("SFXS") = 1
                dr("SFKX") = 0
                dr("DQFS") = 0
                dr("SFWK") = 1
                .Rows.Add(dr)
            Next
            .AcceptChanges()
        End With
    End Sub
    ''' <summary>
    ''' Copies the current width and visibility of every column style into the style rows, by the
    ''' same rule as ColWidthChanged; with no table style or no style set it does nothing.
    ''' </summary>
    Private Sub WriteDSFromStyle(ByRef ds As DataSet, ByVal strDGID As String, ByRef dg As DataGrid)
        Dim dw As DataGridColumnStyle, strFilter As String, drs() As DataRow, dr As DataRow
        Dim i As Integer
        If dg.TableStyles Is Nothing OrElse dg.TableStyles.Count = 0 Then
        ElseIf ds Is Nothing Then
        Else
            Dim dgts As DataGridTableStyle
            dgts = dg.TableStyles.Item(0)
            For i = 0 To dgts.GridColumnStyles.Count - 1
                dw = dgts.GridColumnStyles(i)

                strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", strDGID, dw.MappingName)
                drs = ds.Tables(0).Select(strFilter)

                If drs IsNot Nothing AndAlso drs.Length > 0 Then
                    For Each dr In drs
                        If dw.Width = 0 Then
                            drs(0)("SFXS") = 0
                        Else
                            drs(0)("SFXS") = 1
                            drs(0)("BTKD") = dw.Width
                        End If
                    Next
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Row-header menu: the insert items need AllowNew, delete needs AllowDelete and paste needs
    ''' AllowEdit on the view, each only on a writable grid; copy, select-all and detail are always
    ''' enabled. Every item goes to ColSetMenuClick, which acts on its text.
    ''' </summary>
    Private Sub AddRowSetMenu(ByRef dg As DataGrid)
        Dim b3 As Boolean = FCDataSource.AllowEdit AndAlso Not [ReadOnly]
        Dim b As Boolean = FCDataSource.AllowNew AndAlso Not [ReadOnly], b4 As Boolean
        b4 = FCDataSource.AllowDelete AndAlso Not [ReadOnly]
        Dim cms As ContextMenu
        cms = New ContextMenu()
        Dim cm As MenuItem = Nothing
        cm = New MenuItem("在前面插入", AddressOf ColSetMenuClick)
        cm.Enabled = b
        cms.MenuItems.Add(cm)
        cm = New MenuItem("在后面插入", AddressOf ColSetMenuClick)
        cm.Enabled = b
        cms.MenuItems.Add(cm)
        cm = New MenuItem("删除(&D)", AddressOf ColSetMenuClick)
        cm.Enabled = b4
        cms.MenuItems.Add(cm)
        cms.MenuItems.Add("-")

        cm = New MenuItem("全选(&A)", AddressOf ColSetMenuClick)
        cms.MenuItems.Add(cm)

        cm = New MenuItem("复制(&C)", AddressOf ColSetMenuClick)
        cm.Enabled = True
        cms.MenuItems.Add(cm)

        cm = New MenuItem("粘贴(&V)", AddressOf ColSetMenuClick)
        cm.Enabled = b3
        cms.MenuItems.Add(cm)

        cms.MenuItems.Add("-")
        cm = New MenuItem("详细信息(&I)...", AddressOf ColSetMenuClick)
        cm.Enabled = True
        cms.MenuItems.Add(cm)

        cms.Show(Me, PointToClient(System.Windows.Forms.Control.MousePosition))

    End Sub

    ''' <summary>
    ''' Column-header menu. The show/hide items come first, one per column style in style order, so
    ''' a menu item's Index equals its column index, which ColSetMenuClick relies on.
    ''' </summary>
    Private Sub AddColSetMenu(ByRef dg As DataGrid)
        If dg.TableStyles.Count = 0 Then Exit Sub
        Dim dgts As DataGridTableStyle, column As DataGridColumnStyle
        dgts = dg.TableStyles.Item(0)
        If dgts Is Nothing Then Exit Sub
        Dim cms As ContextMenu, cm As MenuItem
        cms = New ContextMenu()
        If m_bStlyeSaveFile Then

            ' Show/hide items need both StyleSaveFile and CanDefField; each item is checked when
            ' its column is visible.
            If m_bCanDefField Then
                For Each column In dgts.GridColumnStyles
                    cm = New MenuItem
                    cm.Text = column.HeaderText
                    cm.Checked = column.Width > 0
                    cms.MenuItems.Add(cm)
                    AddHandler cm.Click, AddressOf ColSetMenuClick
                Next
                cms.MenuItems.Add("-")
                cm = New MenuItem("自定义...")
                cms.MenuItems.Add(cm)
                AddHandler cm.Click, AddressOf ColSetMenuClick
            End If
        End If

        cm = New MenuItem("查询定位(&F)...")
        cm.Shortcut = Shortcut.CtrlF
        cms.MenuItems.Add(cm)
        AddHandler cm.Click, AddressOf ColSetMenuClick

        ' The replace items appear only on a writable grid with BatchReplace on.
        If Not [ReadOnly] AndAlso m_bBatchReplace Then
            cm = New MenuItem("批替代(&B)...")
            cm.Shortcut = Shortcut.CtrlB
            cms.MenuItems.Add(cm)
            AddHandler cm.Click, AddressOf ColSetMenuClick

            cm = New MenuItem("查找替换(&R)...")
            cm.Shortcut = Shortcut.CtrlR
            cms.MenuItems.Add(cm)
            AddHandler cm.Click, AddressOf ColSetMenuClick
        End If


        If ZALRETOCommon.IsDeveloper Then
            cms.MenuItems.Add("-")

            cm = New MenuItem("查看开发信息")
            cms.MenuItems.Add(cm)
            AddHandler cm.Click, AddressOf ColSetMenuClick
        End If

        cms.Show(Me, PointToClient(System.Windows.Forms.Control.MousePosition))
    End Sub

    ''' <summary>
    ''' Dispatches a menu item by its exact text, so renaming an item needs the same change in its
    ''' Case. Items with no matching Case are the column show/hide items: an unchecked item restores
    ''' the column to its stored BTKD width (0 when no style row is found), a checked one hides it
    ''' with width 0, and the width change then reaches ColWidthChanged.
    ''' </summary>
    Private Sub ColSetMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim dgcs As DataGridColumnStyle, iW As Integer
        Dim cm As MenuItem = CType(sender, MenuItem), iIndex As Integer
        iIndex = cm.Index
        Select Case cm.Text
            Case "自定义..."
                Dim frms As Frm设置显示项 = New Frm设置显示项
                With frms
                    .DSStyle = m_dsDGStyle
                    .CtlID = m_strDGID
                    .ShowDialog(Me)
                    .Dispose()
                    ' The dialog may have changed m_dsDGStyle, so the style is matched and applied
                    ' again afterwards.
                    SetDGStyle(m_dsDGStyle, m_strDGID, Me.FCDataSource, Me)
                End With
            Case "查询定位(&F)..."
                Dim frmSearch As New Frm查询定位
                With frmSearch
                    ' The search form is modeless and owned by the top-level form; it starts from
                    ' the current row and the last right-clicked column.
                    .uGrid = Me
                    .CurIndex = CurrentRowIndex
                    .CurSelCol = m_iColIndex
                    .Owner = CType(TopLevelControl, Form)
                    .Show()
                End With
            Case "批替代(&B)..."
                SetEditColTxt()
            Case "查找替换(&R)..."
                SetEditColTxt()
            Case "导出到Excel(&E)"
                Dg2Excel()
            Case "复制(&C)"
                CopyData()
            Case "粘贴(&V)"
                PasteData()
            Case "详细信息(&I)..."
                ShowDetail()
            Case "在前面插入"
                InsertBefore()
            Case "在后面插入"
                InsertAfter()
            Case "删除(&D)"
                Delete选定行()
            Case "全选(&A)"
                SelectAll()
            Case "查看开发信息"
                If TableStyles Is Nothing OrElse TableStyles.Count = 0 Then Exit Sub
                ' Uses the column recorded by the last column-header right-click.
                dgcs = TableStyles(0).GridColumnStyles(m_iColIndex)
                MessageShow.ShowMsg(ZALRETOCommon.GetCtrlDevInfo(dgcs), MsgStyle.MsgInfomation)
            Case Else
                If TableStyles Is Nothing OrElse TableStyles.Count = 0 Then Exit Sub
                dgcs = TableStyles.Item(0).GridColumnStyles(iIndex)
                If Not cm.Checked Then
                    Dim strColName As String, strFilter As String
                    Dim drs() As DataRow
                    strColName = dgcs.MappingName
                    strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strColName)
                    drs = m_dsDGStyle.Tables(0).Select(strFilter)
                    If Not drs Is Nothing AndAlso drs.Length > 0 Then
                        iW = CommonFun.Obj2Number(drs(0)("BTKD"))
                    End If
                Else
                    iW = 0
                End If
                TableStyles.Item(0).GridColumnStyles(iIndex).Width = iW
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Sources for combo columns, indexed by each style row's YSSX; it has to be set before a style
    ''' is applied, because combo columns are built then.
    ''' </summary>
    Public WriteOnly Property BindDataSource() As Object()
        Set(ByVal value As Object())
            m_objBindDS = value
        End Set
    End Property

    Private m_menuSetCol As ContextMenu
    Private m_objBindDS As Object()
    ''' <summary>
    ''' m_strDGStyleFile is the path Dispose saves to, m_strDGID the ID of the rows in use, and
    ''' m_dsDGStyle the current style set.
    ''' </summary>
    Private m_strDGStyleFile As String, m_strDGID As String, m_dsDGStyle As DataSet
    ''' <summary>
    ''' Loads the style file and applies it for strDGID; the grid must already be bound, since the
    ''' matching reads the view's columns.
    ''' </summary>
    Public Function SetDGStyle(ByVal strFileName As String, ByVal strDGID As String) As Boolean

        m_strDGStyleFile = strFileName
        m_strDGID = strDGID

        m_dsDGStyle = GetDGStyleDS(strFileName)

        If m_dsDGStyle Is Nothing Then
            m_strLastError = "配置样式表为空!"
            Return False
        End If

        SetDGStyle(m_dsDGStyle, strDGID, FCDataSource, Me)
        Return True
    End Function
    ''' <summary>
    ''' With StyleSaveFile on, ds is matched to the data and applied; with it off, the rows are
    ''' applied as they are, with none added or removed, and a Nothing ds returns False.
    ''' </summary>
    Public Function SetDGStyle(ByRef ds As DataSet, ByVal strDGID As String) As Boolean

        If m_bStlyeSaveFile Then
            SetDGStyle(ds, strDGID, FCDataSource, Me)
        Else
            If ds Is Nothing Then
                m_strLastError = "样式表数据源为空!"
                Return False
            End If
            SetDGStyleFromDS(ds, strDGID, FCDataSource, Me)

        End If
        Return True
    End Function
    ''' <summary>
    ''' Applies the current style set again under the given ID; a style set must already be loaded.
    ''' </summary>
    Public Sub ReSetDGStyle(ByVal strDGID As String)
        SetDGStyle(m_dsDGStyle, strDGID, FCDataSource, Me)
    End Sub
    ''' <summary>
    ''' Last right-clicked column and row; protected, so subclasses can read them.
    ''' </summary>
    Protected m_iColIndex As Integer = 0, m_iRowIndex As Integer = 0

    ''' <summary>
    ''' Uses "&lt;top-level control name&gt;.&lt;grid name&gt;.xml" inside strDir with grid ID
    ''' "0001"; a grid dgList on a form frmMain uses frmMain.dgList.xml. The grid must be on a form,
    ''' because TopLevelControl is read without a null test.
    ''' </summary>
    Public Function SetDGStyle(ByVal strDir As String) As Boolean
        Dim ctlTop As Control = TopLevelControl
        Dim strctlName As String, strDWName As String
        strctlName = FileLib.CombineFilePath(strDir, String.Format("{0}.{1}.xml", ctlTop.Name, Me.Name))

        strDWName = "0001"
        m_strDGStyleFile = strctlName
        m_strDGID = strDWName

        m_dsDGStyle = GetDGStyleDS(strctlName)

        If m_dsDGStyle Is Nothing Then
            m_strLastError = "配置样式表为空!"
            Return False
        End If

        SetDGStyle(m_dsDGStyle, strDWName, FCDataSource, Me)
        Return True
    End Function

    ''' <summary>
    ''' Copies the current widths into the style set and writes it with its schema, so GetDGStyleDS
    ''' can read it back in ReadSchema mode; the file's base name is also kept for the export log.
    ''' Exceptions from WriteXml are not caught.
    ''' </summary>
    Public Function SaveDGStyle(ByVal strFileName As String, ByVal strDGID As String) As Boolean
        m_strCtlName = System.IO.Path.GetFileNameWithoutExtension(strFileName)
        WriteDSFromStyle(m_dsDGStyle, strDGID, Me)
        If Not m_dsDGStyle Is Nothing Then m_dsDGStyle.WriteXml(strFileName, XmlWriteMode.WriteSchema)
        Return True
    End Function

    ''' <summary>
    ''' Clears every row of the underlying table, which empties every view over it, not just this
    ''' grid.
    ''' </summary>
    Public Sub ClearData()
        If Not FCDataSource Is Nothing Then
            FCDataSource.Table.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Mapping names of the visible column styles, or every table column when there is no table
    ''' style or it has no columns.
    ''' </summary>
    Private Function GetVisibleColumns() As String()
        Dim sCol As New Collections.ArrayList, column As DataGridColumnStyle
        Dim dc As DataColumn
        If TableStyles.Count = 0 OrElse TableStyles(0).GridColumnStyles.Count = 0 Then


            For Each dc In FCDataSource.Table.Columns
                sCol.Add(dc.ColumnName)
            Next
        Else
            For Each column In TableStyles(0).GridColumnStyles
                If column.Width > 0 Then sCol.Add(column.MappingName)
            Next
        End If

        sCol.TrimToSize()

        Dim col(sCol.Count - 1) As String
        sCol.CopyTo(col)

        Return col
    End Function

    ''' <summary>
    ''' Builds an OR filter over the visible columns: a LIKE test for string columns, and an
    ''' equality test for Decimal or Int32 columns when the text is numeric; other types are
    ''' skipped. Example: "ab" over string columns NAME and CODE gives "NAME like '%ab%' or CODE
    ''' like '%ab%'". An empty target clears the filter; when no column qualifies, the old filter
    ''' stays.
    ''' </summary>
    Public Sub Filter(ByVal strTarget As String)
        Dim strFilter As String, col As DataColumn, sSourceFilter As String, sColumn As String
        Dim sCols As String()

        If String.IsNullOrEmpty(strTarget) Then
            RowFilter = String.Empty
            Exit Sub
        End If

        ' Quotes are doubled and wildcard and bracket characters bracketed, so the text matches literally.
        strTarget = Frm下拉值筛选.EscapeLikeText(strTarget)

        sSourceFilter = String.Empty
        strFilter = String.Empty

        sCols = GetVisibleColumns()

        col = Nothing

        For Each sColumn In sCols
            col = FCDataSource.Table.Columns(sColumn)
            strFilter = String.Empty

            If col.DataType Is GetType(String) Then

                strFilter = String.Format("{0} like '%{1}%'", sColumn, strTarget)

            ElseIf col.DataType Is GetType(Decimal) OrElse col.DataType Is GetType(Integer) Then

                If IsNumeric(strTarget) Then

                    strFilter = String.Format("{0} = {1}", sColumn, strTarget)
                End If
            End If

            If Not String.IsNullOrEmpty(strFilter) Then

                ' Each clause is followed by " or ", so the joined text always ends with a
                ' dangling OR.
                sSourceFilter = String.Format("{0} {1} or ", sSourceFilter, strFilter)
            End If
        Next

        If sSourceFilter.Length > 0 Then
            ' Cutting the last three characters removes that final "or ".
            sSourceFilter = sSourceFilter.Substring(0, sSourceFilter.Length - 3)

            Me.RowFilter = sSourceFilter
        End If

    End Sub

    ''' <summary>
    ''' Visual Basic compares Nothing as equal to an empty string, so a grid that never loaded a
    ''' style file skips the save.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        '-------绑定数据表,保存列顺序-----------
        If disposing AndAlso m_bStlyeSaveFile AndAlso m_strDGStyleFile <> String.Empty Then
            SaveDGStyle(m_strDGStyleFile, m_strDGID)
        End If

        MyBase.Dispose(disposing)
    End Sub


    ''' <summary>
    ''' Sets the bound view's RowStateFilter to CurrentRows, which stays set on the view, and counts
    ''' its rows, so deleted rows are not counted.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            Dim dv As DataView = Me.FCDataSource
            dv.RowStateFilter = DataViewRowState.CurrentRows
            Return dv.Count
        End Get
    End Property

    Private m_iColumnCount As Integer

    ''' <summary>
    ''' Visible columns counted by the last SetDGStyleFromDS; resizing a column afterwards does not
    ''' change it.
    ''' </summary>
    Public ReadOnly Property ColumnCount() As Integer
        Get
            Return m_iColumnCount
        End Get
    End Property


    ''' <summary>
    ''' Indexes of the selected view rows; with none selected, the current row alone, and Nothing
    ''' when there is no current row either.
    ''' </summary>
    Public Function GetSelIndex() As Integer()
        Dim i As Integer = 0, iSel As Integer = -1, iArr() As Integer = Nothing
        Dim als As New Collections.ArrayList
        For i = 0 To RowCount - 1
            If IsSelected(i) Then als.Add(i)
        Next

        If als.Count = 0 Then
            If CurrentRowIndex >= 0 Then
                ReDim iArr(0)
                iArr(0) = CurrentRowIndex
            End If
        Else
            ReDim iArr(als.Count - 1)
            als.CopyTo(iArr)
        End If
        Return iArr
    End Function
    ''' <summary>
    ''' Same selection rule as GetSelIndex, but returns the DataRows behind the view rows.
    ''' </summary>
    Public Function GetSelectedRows() As DataRow()
        Dim i As Integer = 0, iSel As Integer = -1, dRows() As DataRow = Nothing
        Dim als As New Collections.ArrayList
        For i = 0 To RowCount - 1
            If IsSelected(i) Then als.Add(FCDataSource.Item(i).Row)
        Next

        If als.Count = 0 Then
            If CurrentRowIndex >= 0 Then
                ReDim dRows(0)
                dRows(0) = FCDataSource.Item(CurrentRowIndex).Row
            End If
        Else
            ReDim dRows(als.Count - 1)
            als.CopyTo(dRows)
        End If
        Return dRows
    End Function

    ''' <summary>
    ''' Every row of the view, in view order, after RowCount has set the CurrentRows filter.
    ''' </summary>
    Public Function GetAllRows() As DataRow()
        Dim drlist As New List(Of DataRow)
        For i = 0 To RowCount - 1
            drlist.Add(FCDataSource.Item(i).Row)
        Next
        Return drlist.ToArray
    End Function

    ''' <summary>
    ''' Returns the first selected row's value of the field, or an empty string when
    ''' GetSelFieldValues returns nothing.
    ''' </summary>
    Public Function GetSelFieldValue(ByVal strFieldName As String) As String
        Dim values As String() = GetSelFieldValues(strFieldName)
        If values Is Nothing OrElse values.Length = 0 Then
            Return String.Empty
        End If
        Return values(0)
    End Function

    ''' <summary>
    ''' Returns the field's text for each selected row, or Nothing with LastError2 filled in when
    ''' unbound, when the field is missing or when nothing is selected. A DBNull value makes the
    ''' String conversion throw, and that exception is not caught here.
    ''' </summary>
    Public Function GetSelFieldValues(ByVal strFieldName As String) As String()
        If DataSource Is Nothing Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "当前视图数据为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        If Not FCDataSource.Table.Columns.Contains(strFieldName) Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = String.Format("数据没有[{0}]信息!", strFieldName)
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If

        Dim rows As DataRow() = GetSelectedRows()

        If rows Is Nothing OrElse rows.Length = 0 Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "当前未选中任何数据!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If

        Dim values As New List(Of String)
        Dim value As String
        For Each dr As DataRow In rows
            value = CType(dr(strFieldName), String)
            values.Add(value)
        Next
        Return values.ToArray
    End Function

    ''' <summary>
    ''' A private clipboard format shared by CopyData and PasteData, so a paste accepts only the
    ''' jagged string array copied from one of these grids.
    ''' </summary>
    Private Const DataGridDataFormat As String = "DataGridDataFormat"

    ''' <summary>
    ''' Copies the selected rows, or the current row, as a jagged array of cell text read through
    ''' the grid indexer, columns 0 to ColumnCount − 1. Example: two selected rows with three
    ''' visible columns give a 2 × 3 array.
    ''' </summary>
    Private Sub CopyData()
        Dim i As Integer, iRowCount() As Integer, iColCount As Integer
        Dim selData()() As String
        Try
            iRowCount = GetSelIndex()
            If iRowCount Is Nothing OrElse iRowCount.Length = 0 Then
                If CurrentRowIndex < 0 Then Exit Sub
                ReDim iRowCount(0)
                iRowCount(0) = CurrentRowIndex
            End If

            iColCount = ColumnCount

            ReDim selData(iRowCount.Length - 1)

            For i = 0 To iRowCount.Length - 1
                ReDim selData(i)(iColCount - 1)
                For col = 0 To iColCount - 1
                    selData(i)(col) = Item(iRowCount(i), col).ToString()
                Next
            Next

            Clipboard.SetData(DataGridDataFormat, selData)
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a copied array and adds one new row per copied row through Insert行, then writes its
    ''' values by column index. iFirstRow and the current row move down with each insert, so the
    ''' next row goes in after the last one: with the current row at 3, two copied rows land at 4
    ''' and 5. EndEdit数据表格 then validates and shows any warning.
    ''' </summary>
    Private Sub PasteData()
        Dim bRmoveRow As Boolean, bIsFirst As Boolean
        Dim iCurrow, iRowCount As Integer
        Dim dataformats As Object

        Try
            dataformats = Clipboard.GetData(DataGridDataFormat)
            ' Anything other than the jagged string array from CopyData is ignored.
            If dataformats Is Nothing OrElse Not TypeOf dataformats Is String()() Then Exit Sub
            bRmoveRow = False
            bIsFirst = True
            iCurrow = CurrentRowIndex
            iRowCount = RowCount
            If iRowCount = 0 OrElse iCurrow = iRowCount - 1 Then
            ElseIf iRowCount = 1 Then
                If CurrentRowIndex = 0 Then bIsFirst = False
            End If

            Dim i, j, iFirstRow As Integer, selData()() As String, sValue As String

            selData = DirectCast(dataformats, String()())

            iFirstRow = CurrentRowIndex
            sValue = String.Empty
            For i = 0 To selData.GetLength(0) - 1 Step 1
                If bIsFirst OrElse (Not bIsFirst AndAlso i > 0) Then
                    Insert行()
                    iFirstRow += 1
                End If
                For j = 0 To selData(i).Length - 1
                    sValue = selData(i)(j)
                    Try
                        ' An empty copied value is written as DBNull; a cell that rejects its
                        ' value is skipped without a message.
                        Item(iFirstRow, j) = IIf(String.IsNullOrEmpty(sValue), DBNull.Value, sValue)
                    Catch ex As Exception
                    End Try
                Next j
                CurrentRowIndex = iFirstRow
            Next i
            If bRmoveRow Then
                CurrentRowIndex = IIf(iCurrow = -1, 0, iCurrow)
                Delete选定行()
            End If
            EndEdit数据表格()
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        '在列头和内容区都可显示内容，点某一单元格时，提示此列的值

        Try

            ' The tooltip is worked out again only when the pointer has moved; m_ex and m_ey hold
            ' the last position.
            If m_ex = e.X AndAlso m_ey = e.Y Then Exit Sub

            m_ex = e.X
            m_ey = e.Y

            ShowColTips(e.X, e.Y)
        Catch ex As Exception
        End Try
        MyBase.OnMouseMove(e)
    End Sub

    Private m_ex As Integer, m_ey As Integer

    ''' <summary>
    ''' Over a selected row the tip lists every column as header:value; over an unselected cell it
    ''' shows the cell text only when the text is wider than the column. Example: text measuring 90
    ''' in a 75-wide column is shown, and text measuring 60 clears the tip.
    ''' </summary>
    Public Sub ShowColTips(ByVal x As Integer, ByVal y As Integer)
        Dim sht As HitTestInfo, iRow As Integer, iCol As Integer, strTips As String
        Try

            sht = HitTest(x, y)

            iRow = sht.Row
            iCol = sht.Column

            strTips = String.Empty

            If iRow >= 0 AndAlso iRow < RowCount AndAlso iCol >= 0 Then

                If IsSelected(iRow) Then
                    strTips = GetRowContentDes(iRow)
                Else
                    strTips = Me.Item(iRow, iCol).ToString
                    If CtrlFun.GetTextWidth(strTips, Me) <= GetColWidth(iCol) Then
                        strTips = String.Empty
                    End If
                End If

            End If
            m_pToolTips.SetToolTip(Me, strTips)
        Catch ex As Exception
            OutputLog(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Lists every column style, hidden ones included, as "header:value" lines under a fixed
    ''' caption.
    ''' </summary>
    Private Function GetRowContentDes(ByVal iRow As Integer) As String
        Dim strTips As String = "详细信息:", strFieldName As String, strValue As String, strDiaplayName As String
        Dim drRet As DataRow

        strValue = String.Empty
        strDiaplayName = String.Empty
        strFieldName = String.Empty

        drRet = FCDataSource.Item(iRow).Row

        If TableStyles.Count > 0 Then
            Dim dgts As DataGridTableStyle = TableStyles.Item(0), column As DataGridColumnStyle

            For Each column In dgts.GridColumnStyles
                strFieldName = column.MappingName
                strDiaplayName = column.HeaderText
                strValue = drRet(strFieldName).ToString

                strTips &= vbCrLf & String.Format("{0}:{1}", strDiaplayName, strValue)
            Next
        End If

        Return strTips
    End Function

    Private m_iSelectionMode As DGSelectionMode = DGSelectionMode.CellSelect

    Public Enum DGSelectionMode
        RowSelect = 0
        CellSelect = 1
    End Enum

    Public Property SelectionMode() As DGSelectionMode
        Get
            Return m_iSelectionMode
        End Get
        Set(ByVal value As DGSelectionMode)
            m_iSelectionMode = value
        End Set
    End Property

    ''' <summary>
    ''' Converts a screen point to a view row index; cells, row headers and row-resize areas give
    ''' their row and anything else gives -1.
    ''' </summary>
    Public Function GetIndexFromPoint(ByVal p As Point) As Integer
        Dim shf As HitTestInfo = HitTest(PointToClient(p))

        Select Case shf.Type
            Case HitTestType.Cell, HitTestType.RowHeader, HitTestType.RowResize
                Return shf.Row
        End Select

        Return -1
    End Function

    ''' <summary>
    ''' Row header width and row height are read only when SetDGStyleFromDS builds a table style, so
    ''' a later change needs the style to be applied again.
    ''' </summary>
    Private m_iRowHeadersWidth As Integer = 30

    Public Property RowHeadersWidth() As Integer
        Get
            Return m_iRowHeadersWidth
        End Get
        Set(ByVal value As Integer)
            m_iRowHeadersWidth = value
        End Set
    End Property

    Private m_iRowHeadersHeight As Integer = 23

    Public Property RowHeadersHeight() As Integer
        Get
            Return m_iRowHeadersHeight
        End Get
        Set(ByVal value As Integer)
            m_iRowHeadersHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Controls the column show/hide items and the 自定义 item in the column-header menu;
    ''' StyleSaveFile must also be on.
    ''' </summary>
    Private m_bCanDefField As Boolean = True
    Public Property CanDefField() As Boolean
        Get
            Return m_bCanDefField
        End Get
        Set(ByVal value As Boolean)
            m_bCanDefField = value
        End Set
    End Property

    ''' <summary>
    ''' Searches from the row after the current one to the last row, with no wrap to the top, across
    ''' columns 0 to ColumnCount − 1. A cell matches when its text contains the search text, or when
    ''' its clsString.GetPYByZW form contains the upper-cased search text. The first hit clears the
    ''' selection and becomes the current, selected row. Example: with current row 4 the search
    ''' starts at 5; with no current row it starts at 0.
    ''' </summary>
    Public Sub FindItem(ByVal strValue As String) Implements IControlFind.FindItem
        If FCDataSource Is Nothing Then Exit Sub
        Dim i, iCurr As Integer, j As Integer, iObj As Object, str As String, strPY As String
        iCurr = CurrentRowIndex
        If iCurr < 0 Then iCurr = -1
        strPY = strValue.ToUpper

        For i = iCurr + 1 To RowCount - 1
            For j = 0 To ColumnCount - 1
                iObj = Item(i, j)
                If Not iObj Is Nothing Then
                    str = iObj.ToString
                    If clsString.IsStrContains(str, strValue) OrElse clsString.IsStrContains(clsString.GetPYByZW(str), strPY) Then
                        UnSelectAll()
                        CurrentRowIndex = i
                        [Select](i)
                        Exit Sub
                    End If
                End If
            Next j
        Next i

        ShowMsg("查找完毕,没发现符合条件的纪录.", MsgStyle.MsgInfomation)

    End Sub

    ''' <summary>
    ''' Looks only in the current row, for the first column whose text equals strValue exactly, and
    ''' moves the current cell there; it shows a message when none matches and does nothing with no
    ''' current row.
    ''' </summary>
    Public Sub FindValueInCol(ByVal strValue As String)
        If FCDataSource Is Nothing Then Exit Sub
        Dim iCurr As Integer, j As Integer, iObj As Object, str As String
        iCurr = CurrentRowIndex
        If iCurr < 0 Then Exit Sub

        For j = 0 To ColumnCount - 1
            iObj = Item(iCurr, j)
            If Not iObj Is Nothing Then
                str = iObj.ToString
                If str = strValue Then
                    CurrentCell = New DataGridCell(iCurr, j)
                    Exit Sub
                End If
            End If
        Next j

        ShowMsg(String.Format("查找完毕,未找到等于值等于[{0}]的列!", strValue), MsgStyle.MsgInfomation)

    End Sub
End Class
