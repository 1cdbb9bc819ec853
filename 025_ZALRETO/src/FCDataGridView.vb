' Extends the WinForms DataGridView so that its columns come from a style table rather than from
' the data. The style table is a DataSet whose first table has one row per grid column, keyed by
' DGID and BTZDM. SetDGStyle loads that table from an XML file or takes it from the caller, aligns
' it with the bound data's columns, and hands it to SetDGStyleFromDS, which rebuilds every column
' from it; SaveDGStyle writes the live widths, visibility and order back. Right-click menus are
' rebuilt on each mouse-up and offer column show/hide, customisation, find, batch replace and .xls
' export, and that export runs through Exp2ExcelNoByExcel while a progress dialog can raise the
' shared cancel flag. EndEdit数据表格 checks non-empty fields and the style table's patterns, and
' OnRowPrePaint colours rows from delegates or from a value-to-colour list.
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DalteTia
Imports DalteTia.LogModule
Imports UICommon

''' <summary>
''' 非临床用数据表格控件
''' </summary>
''' <remarks></remarks>
Public Class FCDataGridView
    Inherits DataGridView
    Implements IControlFind

    ''' <summary>
    ''' Values match the XSYS column of the style table; GetGridColumnStyle turns each one into a
    ''' column type, and 空 (-1) has no case of its own, so it falls through to a plain text box
    ''' column.
    ''' </summary>
    Public Enum 单元格样式
        空 = -1
        文本框 = 0
        日期型 = 1
        不可编辑保存名称下拉列表框 = 2
        不可编辑保存编码下拉列表框 = 3
        可编辑下拉列表框 = 4
        复选框 = 5
        字符串复选框 = 6
    End Enum

    ''' <summary>
    ''' Chooses how GetDGVComboStyle binds a combo column: 不可编辑 and 可编辑 store the displayed text as
    ''' the cell value, while 编码值不可编辑 shows the second source column and stores the first.
    ''' </summary>
    Public Enum 下拉框样式
        不可编辑 = 0
        可编辑 = 1
        编码值不可编辑 = 2
    End Enum

    ''' <summary>
    ''' Polled throughout Exp2ExcelNoByExcel, which stops at the next check once it is True;
    ''' Dg2Excel clears it before each export and IsCancelExp sets it from outside.
    ''' </summary>
    Private m_bIsCancelExp As Boolean = False
    ''' <summary>
    ''' Switches between two modes. When True, the column menu lists every column, users may reorder
    ''' columns, width changes are written back to the style table, and the SetDGStyle overloads
    ''' first align the style rows with the data's columns. When False, a passed style table is
    ''' applied as given, and right-clicking a cell records its row and column.
    ''' </summary>
    Private m_bStlyeSaveFile As Boolean = True       '样式文件/数据表方式,默认为文件方式
    Private m_strCtlName As String                   '控件文件名称
    ''' <summary>
    ''' Shared by every instance of the grid; ConvDefDGStyle fills it the first time from
    ''' sharedParasLib.TbCommentsTable when it is still Nothing, then uses it to turn a field name
    ''' into header text.
    ''' </summary>
    Private Shared m_defDGStyle As DataSet           '默认表格样式表

    ''' <summary>
    ''' 上次表格错误
    ''' </summary>	
    ''' <remarks></remarks>
    Private m_strLastError As String
    ''' <summary>
    ''' Structured error that GetSelFieldValues and OnRowPrePaint fill and LastError exposes; export
    ''' and styling errors go to the string m_strLastError instead, and LastError does not return
    ''' that string.
    ''' </summary>
    Private m_sLastError As DalteTia.LogModule.YWMessage

    ''' <summary>
    ''' Called with this grid before a Delete key press is processed; returning False cancels the
    ''' key.
    ''' </summary>
    Public Delegate Function ConfirmDel(ByRef dgDes As FCDataGridView) As Boolean

    ''' <summary>
    ''' Nothing means Delete is never confirmed and passes straight to the base key processing.
    ''' </summary>
    Public ConfirmDelFun As ConfirmDel = Nothing

    ''' <summary>
    ''' Lets ProcessCmdKey confirm on the key-down message only, so a single press triggers one
    ''' confirmation.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100    'KEYDOWN消息
    Private Const WM_KEYUP As Integer = &H101      'KEYUP消息

    ''' <summary>
    ''' m_dvSrc is overwritten each time FCDataSource is read, and m_strFilter holds the last text
    ''' given to RowFilter.
    ''' </summary>
    Private m_dvSrc As DataView, m_strFilter As String          'FCDataGridView数据源/条件    
    ''' <summary>
    ''' m_dtSrc is the cache behind 数据源表.
    ''' </summary>
    Private m_dtChg As DataTable, m_dtSrc As DataTable          '修改数据表格/FCDataGridView数据源
    ''' <summary>
    ''' Field names, matching DataPropertyName and BTZDM, that CheckNotNullColumns requires to be
    ''' non-empty in every non-deleted row; SetDGStyleFromDS fills the list from style rows whose
    ''' SFWK is "0".
    ''' </summary>
    Private m_strNotNullCols() As String                        '不可为空列数组

    Private m_bSort As Boolean = True                           '是否允许排序
    ''' <summary>
    ''' Set when a column header is right-clicked, or a cell when file mode is off; batch replace
    ''' and the find dialog take it as the chosen column, and it stays 0 until a right-click sets
    ''' it.
    ''' </summary>
    Protected m_iColIndex As Integer = 0                        '右击时的列索引
    Protected m_iRowIndex As Integer = 0                        '右击时的行索引
    Private m_bInputCheckNull As Boolean = False

    ''' <summary>
    ''' Kept so GetSortFileName can place the sort ini file in the same folder as the style file.
    ''' </summary>
    Private m_strDGStyleFile As String                          '表格样式文件
    Private m_strDGID As String                                 '表格ID
    ''' <summary>
    ''' Style table read by validation, the column menu and width tracking; SetDGStyleFromDS and the
    ''' file-based SetDGStyle overloads set it.
    ''' </summary>
    Private m_dsDGStyle As DataSet                              '/列显示信息
    Private m_menuSetCol As ContextMenu                         '弹出菜单

    ''' <summary>
    ''' Combo sources indexed by the number in a style row's YSSX field; GetDGVComboStyle reads it
    ''' while columns are built, so it has to be set before a style is applied.
    ''' </summary>
    Private m_objBindDS() As Object                             '绑定的数据
    Private m_bDoubleClickModify As Boolean = True              '是否允许双击修改
    ''' <summary>
    ''' Number of columns that were both visible and wider than zero when the style was last
    ''' applied.
    ''' </summary>
    Private m_iColumnCount As Integer                           '显示列数
    Private m_bShowRowNum As Boolean = False                    '是否显示行号    
    ''' <summary>
    ''' When True, the sorted column and its direction are saved to and restored from an ini file;
    ''' this also needs AllowDGSorting to be True.
    ''' </summary>
    Private m_bSaveSort As Boolean = False                      '是否固定保存列排序
    Private Const SortColumnName = "SortColumnName"
    Private Const SortOrderWay = "SortOrder"

    ''' <summary>
    ''' Setting this to False also builds a DataGridViewFun over this grid; the instance is not
    ''' kept, so only its constructor has any effect.
    ''' </summary>
    Public WriteOnly Property StyleSaveFile() As Boolean
        Set(ByVal value As Boolean)
            m_bStlyeSaveFile = value
            '取消文件方式就恢复默认的controlcolumndropdownTable
            If value = False Then
                Dim dsf As New DataGridViewFun(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this affects every instance: headers whose BTZWM equals BTZDM take their text from
    ''' it the next time a style is applied, and setting it to Nothing lets ConvDefDGStyle rebuild
    ''' it from the comments table.
    ''' </summary>
    Public Shared Property DefDGStyle() As DataSet
        Get
            Return m_defDGStyle
        End Get
        Set(ByVal value As DataSet)
            '强制其它控件设置默认表格样式
            m_defDGStyle = value
        End Set
    End Property

    Public WriteOnly Property IsCancelExp() As Boolean
        Set(ByVal value As Boolean)
            m_bIsCancelExp = value
        End Set
    End Property

    Public ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' AutoGenerateColumns is off, so only the columns built from the style table appear, and
    ''' binding a DataSource alone shows no columns.
    ''' </summary>
    Public Sub New()
        BackgroundColor = ZALRETOCommon.BACKCOLOR
        RowHeadersWidth = 30
        ' AllowUserToOrderColumns is set here for the period before any style is applied;
        ' SetDGStyleFromDS later sets it to match the file-mode flag.
        AutoGenerateColumns = False
        AllowUserToOrderColumns = False
        AlternatingRowsDefaultCellStyle.BackColor = ZALRETOCommon.ALTERNATINGBACKCOLOR
        ShowCellToolTips = True
    End Sub

    ''' <summary>
    ''' Only a Delete press on a selected current row is intercepted: when ConfirmDelFun returns
    ''' False, the method returns True, so the key counts as handled and the base never deletes.
    ''' Every other key goes on to MyBase.ProcessCmdKey, and an exception is logged and the key
    ''' still passes on.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim keyCode As Keys
        Try
            ' The low 16 bits of WParam hold the virtual key code; for example, a WParam of &H2E
            ' gives Keys.Delete.
            keyCode = CType(msg.WParam.ToInt32() And 65535, Keys)
            ' Without a current table row the key goes straight to the base command-key processing.
            If CurrentRowIndex < 0 OrElse CurrentRowIndex >= 数据源表.Rows.Count Then Exit Try
            ' SelectedRows is the shadowed property, which selects the current row when nothing is
            ' selected, so with no explicit selection the current row always counts as selected
            ' here.
            If SelectedRows.Contains(CurrentRow) And msg.Msg = WM_KEYDOWN And keyCode = Keys.Delete Then
                '删除前确认,未确认则不删除
                If Not ConfirmDelFun Is Nothing AndAlso Not ConfirmDelFun.Invoke(Me) Then Return True
            End If
        Catch ex As Exception
            OutputLog(ex)
        End Try
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' 表格数据视图
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected ReadOnly Property FCDataSource() As DataView
        Get
            ' The view is resolved again on every read, so a new binding is picked up at once;
            ' with no DataSource it returns Nothing, and callers that go on to use .Table or
            ' .AllowDelete depend on a binding being present.
            If DataSource Is Nothing Then
                m_dvSrc = Nothing
                Return m_dvSrc
            Else
                m_dvSrc = CType(clsDataSource.GetDesDataSrc(DataSource, clsDataSource.数据源.DataView), DataView)
                Return m_dvSrc
            End If
        End Get
    End Property

    ''' <summary>
    ''' 获取或设置数据过滤条件
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RowFilter() As String
        Get
            Return m_strFilter
        End Get
        Set(ByVal value As String)
            ' The text is stored even when nothing is bound, but it reaches a view only when it is
            ' set while a source exists; the getter returns the stored text, not the view's
            ' current RowFilter.
            m_strFilter = value
            If Not FCDataSource Is Nothing Then
                FCDataSource.RowFilter = m_strFilter
                Me.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the DataTable behind the binding; ProcessCmdKey uses it to bound the current row
    ''' and Insert行 uses it to insert.
    ''' </summary>
    Private ReadOnly Property 数据源表() As DataTable
        Get
            ' The first table resolved is kept until EndEdit数据表格 or a rebinding of DataSource
            ' clears it.
            If Not m_dtSrc Is Nothing Then
                Return m_dtSrc
            ElseIf DataSource Is Nothing Then
                m_dtSrc = Nothing
                Return m_dtSrc
            Else
                m_dtSrc = CType(clsDataSource.GetDesDataSrc(DataSource, clsDataSource.数据源.DataTable), DataTable)
                Return m_dtSrc
            End If
        End Get
    End Property

    Protected Overrides Sub OnDataSourceChanged(ByVal e As System.EventArgs)
        ' A rebinding drops the cached table, so 数据源表 resolves the one now bound.
        m_dtSrc = Nothing
        MyBase.OnDataSourceChanged(e)
    End Sub

    ''' <summary>
    ''' 不可为空列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NotNullColumns() As String()
        Get
            Return m_strNotNullCols
        End Get
        Set(ByVal value As String())
            m_strNotNullCols = value
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置当前行序号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CurrentRowIndex() As Integer
        Get
            ' Returns -1 when there is no current cell, which callers treat as no row.
            Dim dgr As DataGridViewRow = CurrentRow
            If dgr Is Nothing Then Return -1
            Return dgr.Index
        End Get
        Set(ByVal value As Integer)
            Dim dgr As DataGridViewRow
            Dim iCount As Integer = Rows.Count
            ' Indexes outside 0 to Rows.Count - 1 are ignored without an error.
            If value < 0 OrElse value >= iCount Then Exit Property

            dgr = CurrentRow
            If Not dgr Is Nothing AndAlso dgr.Index = value Then Exit Property
            ' Making the first visible cell current is what moves the current row.
            CurrentCell = Rows(value).Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
        End Set
    End Property

    ''' <summary>
    ''' 移动当前行
    ''' </summary>
    ''' <param name="flag">移动方向</param>
    ''' <remarks></remarks>
    Public Sub Move选定行(ByVal flag As clsDataSource.移动方向)
        ' clsDataSource.MoveRow computes the target index in the view for the given direction; a
        ' negative result leaves the current row unchanged, and any other result becomes the
        ' current row, after which the grid takes focus and repaints.
        Dim iRow As Integer = CurrentRowIndex
        Dim dv As DataView
        If iRow < 0 Then Exit Sub

        dv = FCDataSource
        iRow = clsDataSource.MoveRow(iRow, dv, flag)
        If iRow >= 0 Then
            CurrentRowIndex = iRow
            Me.Select()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' 在当前行插入新行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Insert行()
        ' A missing current row is passed to clsDataSource.InsertRow as -1; the row it reports
        ' becomes current, and a negative result changes nothing.
        Dim iRow As Integer = CurrentRowIndex
        Dim dt As DataTable
        If iRow < 0 Then iRow = -1

        dt = 数据源表
        iRow = clsDataSource.InsertRow(iRow, dt)
        If iRow >= 0 Then
            CurrentRowIndex = iRow
            Me.Select()
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' 删除选中行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Delete选定行()
        ' Removes every selected grid row. The view's AllowDelete is forced on during the loop and
        ' set back afterwards, so deletion works even on a view that normally forbids it. An
        ' exception is logged rather than raised.
        Dim bAllowDelete As Boolean
        Dim aiSel() As Integer
        Dim i As Integer
        Try
            aiSel = GetSelIndex()
            If aiSel.Length < 1 Then Exit Sub

            bAllowDelete = FCDataSource.AllowDelete
            FCDataSource.AllowDelete = True
            ' GetSelIndex returns indexes in ascending order, so removal runs from last to first
            ' and earlier removals never shift the ones still to come; with rows 2 and 5 selected,
            ' row 5 goes first and row 2 is still row 2.
            For i = aiSel.Length - 1 To 0 Step -1
                Me.Focus()
                Rows.RemoveAt(aiSel(i))
            Next
            Me.Refresh()
            FCDataSource.AllowDelete = bAllowDelete
        Catch ex As Exception
            OutputLog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 结束编辑并检查数据
    ''' </summary>
    ''' <returns>数据合法返回True</returns>
    ''' <remarks></remarks>
    Public Function EndEdit数据表格() As Boolean
        ' Both caches are cleared before checking, so the next read of 数据源表 resolves the table
        ' again.
        m_dtSrc = Nothing
        m_dtChg = Nothing
        Try
            ' With AllowNew on, the grid always shows the new-row placeholder, so a RowCount of 1
            ' means there are no data rows; either way an empty grid passes without any checks.
            If FCDataSource.AllowNew Then
                If RowCount = 1 Then Return True
            Else
                If RowCount = 0 Then Return True
            End If

            ' EndEdit commits the cell being edited before any check runs; the non-empty check
            ' runs first, and the pattern check runs only if it passes.
            EndEdit()
            Return CheckNotNullColumns() AndAlso IsColumnValueValidate()
        Catch ex As Exception
            OutputLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when the point hits a cell or the top-left header; hits on column or row headers
    ''' and on empty space return False.
    ''' </summary>
    Public Function IsMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        Dim hti As DataGridView.HitTestInfo = HitTest(e.X, e.Y)
        Select Case hti.Type
            Case DataGridViewHitTestType.Cell, DataGridViewHitTestType.TopLeftHeader
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' 检查所有行的非空列
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckNotNullColumns() As Boolean
        ' Scans the underlying table's Rows rather than the view, so rows hidden by RowFilter are
        ' checked as well; the first failure shows its message and stops the scan.
        Dim i As Integer
        If m_strNotNullCols Is Nothing Then Return True

        For i = 0 To FCDataSource.Table.Rows.Count - 1
            If Not CheckOneNotNullColumns(i) Then Return False
        Next
        Return True
    End Function

    Private Function CheckOneNotNullColumns(ByVal index As Integer) As Boolean
        Dim dr As DataRow
        Dim strColName As String
        If m_strNotNullCols Is Nothing Then Return True

        dr = FCDataSource.Table.Rows(index)
        For Each strCol As String In m_strNotNullCols
            ' Deleted rows are skipped because reading their fields throws; DBNull.ToString gives
            ' an empty string, so a null field and an empty string fail the same way.
            If dr.RowState <> DataRowState.Deleted AndAlso dr(strCol).ToString = String.Empty Then
                strColName = GetColName(strCol)
                MessageShow.ShowMsg(String.Format("列[{0}]不能为空!", strColName), MessageShow.MsgStyle.Msg_Error)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 按样式表中的校验表达式检查各列值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsColumnValueValidate() As Boolean
        ' Runs only when the style table has a YZBDS column; each style row's BTZDM is checked
        ' through the single-column overload, which looks up the pattern under the current DGID.
        Dim strColMapName As String
        Dim i As Integer
        If m_dsDGStyle.Tables(0).Columns.Contains("YZBDS") Then
            For i = 0 To m_dsDGStyle.Tables(0).Rows.Count - 1
                strColMapName = m_dsDGStyle.Tables(0).Rows(i)("BTZDM").ToString
                If Not IsColumnValueValidate(strColMapName) Then Return False
            Next
        Else
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tests every non-deleted row's field against the pattern stored for the column, and returns
    ''' True at once when the column has no style row.
    ''' </summary>
    Private Function IsColumnValueValidate(ByVal strColMapName As String) As Boolean
        Dim astrRegExp() As String = GetColRegExp(strColMapName)
        Dim strMsg As String, strValue As String

        If astrRegExp Is Nothing Then Return True

        For Each dr As DataRow In FCDataSource.Table.Rows
            If dr.RowState = DataRowState.Deleted Then Continue For
            strValue = dr(strColMapName).ToString
            Try
                ' IsMatch is not anchored, so a pattern matches anywhere in the value unless it
                ' carries ^ and $; for example, \d+ accepts "ab1". An invalid pattern throws, and
                ' the exception text is shown and the check fails.
                If Not Regex.IsMatch(strValue, astrRegExp(0)) Then
                    strMsg = String.Format("列[{0}]值非法!" & vbCrLf & "列值格式为:{1}", GetColName(strColMapName), astrRegExp(1))
                    MessageShow.ShowMsg(strMsg, MessageShow.MsgStyle.Msg_Error)
                    Return False
                End If
            Catch ex As Exception
                MessageShow.ShowMsg(ex.Message, MessageShow.MsgStyle.Msg_Error)
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' 获取列的校验表达式及提示
    ''' </summary>
    ''' <param name="strColName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColRegExp(ByVal strColName As String) As String()
        Dim drs() As DataRow
        ' Only the first style row matching this DGID and field is used.
        Dim strFilter As String = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strColName)
        drs = m_dsDGStyle.Tables(0).Select(strFilter)
        If drs Is Nothing OrElse drs.Length <= 0 Then Return Nothing

        ' An array with upper bound 1 holds two items: the pattern at index 0 and the hint shown
        ' on failure at index 1.
        Dim astrRes(1) As String
        astrRes(0) = drs(0)("YZBDS").ToString
        astrRes(1) = drs(0)("YZTS").ToString
        Return astrRes
    End Function

    ''' <summary>
    ''' Columns are named after BTZDM when they are built, so looking a column up by field name
    ''' finds its header. When no column has that name, reading HeaderText throws, and the method
    ''' falls back to the DataTable's column name.
    ''' </summary>
    Private Function GetColName(ByVal strCol As String) As String
        Try
            Return Columns(strCol).HeaderText
        Catch ex As Exception
            OutputLog(ex)
            Return FCDataSource.Table.Columns(strCol).ColumnName
        End Try
    End Function

    ''' <summary>
    ''' An index beyond the grid's columns throws and falls back to the table column at the same
    ''' position.
    ''' </summary>
    Private Function GetColMappingName(ByVal iCol As Integer) As String
        Try
            Return Columns(iCol).DataPropertyName
        Catch ex As Exception
            OutputLog(ex)
            Return FCDataSource.Table.Columns(iCol).ColumnName
        End Try
    End Function

    ''' <summary>
    ''' 获取或设置是否允许排序
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllowDGSorting() As Boolean
        Get
            Return m_bSort
        End Get
        Set(ByVal value As Boolean)
            ' Changes SortMode only on the columns that exist now; columns built by a later
            ' SetDGStyleFromDS keep their default SortMode. The getter also decides whether a
            ' saved sort is loaded or saved.
            m_bSort = value
            For Each dgc As DataGridViewColumn In Columns
                If m_bSort Then
                    dgc.SortMode = DataGridViewColumnSortMode.Automatic
                Else
                    dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                End If
            Next
        End Set
    End Property

    Private Function GetTextBoxColumnStyle() As DataGridViewTextBoxColumn
        Dim dgtc As New DataGridViewTextBoxColumn
        Return dgtc
    End Function

    ''' <summary>
    ''' 添加列设置菜单
    ''' </summary>
    ''' <param name="dg">DataGridView</param>
    ''' <remarks></remarks>
    Private Sub AddColSetMenu(ByRef dg As DataGridView)
        ' Builds a new ContextMenu on each call and shows it at the cursor. In file mode, each
        ' column gets a checkable item placed at the position given by its DisplayIndex, so the
        ' items follow the on-screen order; ColSetMenuClick relies on this by reading an item's
        ' Index back as a DisplayIndex. For example, a column shown third has DisplayIndex 2,
        ' becomes the third item, and clicking that item finds the column again by DisplayIndex 2.
        Dim dmColset As MenuItem, times As Integer
        Dim subMenu() As MenuItem


        Dim dc As DataGridViewColumn
        If dg.Columns.Count = 0 Then Exit Sub
        Dim ctmenu As New ContextMenu

        '列
        If Me.m_bStlyeSaveFile Then
            times = Me.Columns.Count
            ' The array has exactly one slot per column, and DisplayIndex values run from 0 to
            ' Count - 1, so every slot is filled before AddRange.
            ReDim subMenu(times - 1)
            For Each dc In Me.Columns
                dmColset = New MenuItem
                dmColset.Text = dc.HeaderText
                dmColset.Checked = dc.Visible
                AddHandler dmColset.Click, AddressOf ColSetMenuClick
                subMenu(dc.DisplayIndex) = dmColset
            Next

            ctmenu.MenuItems.AddRange(subMenu)
            ctmenu.MenuItems.Add("-")

            ' Every item here shares ColSetMenuClick, which dispatches on the item's Text, so
            ' changing any menu caption also requires changing the matching Case label; any
            ' caption without a match is treated as a column item.
            dmColset = New MenuItem("自定义...")
            ctmenu.MenuItems.Add(dmColset)
            AddHandler dmColset.Click, AddressOf ColSetMenuClick
        End If

        '查询定位
        dmColset = New MenuItem("查询定位(&F)...")
        dmColset.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        ctmenu.MenuItems.Add(dmColset)
        AddHandler dmColset.Click, AddressOf ColSetMenuClick

        ' Uses the shadowed ReadOnly property, so the batch-replace items appear only when the
        ' whole grid is editable.
        If Me.ReadOnly = False Then
            '批替代
            dmColset = New MenuItem("批替代(&B)...")
            dmColset.Shortcut = System.Windows.Forms.Shortcut.CtrlB
            ctmenu.MenuItems.Add(dmColset)
            AddHandler dmColset.Click, AddressOf ColSetMenuClick

            '批替代选中行
            dmColset = New MenuItem("批替代选中行(&S)...")
            dmColset.Shortcut = System.Windows.Forms.Shortcut.CtrlB
            ctmenu.MenuItems.Add(dmColset)
            AddHandler dmColset.Click, AddressOf ColSetMenuClick
        End If


        ' Control.MousePosition is in screen coordinates, so it is converted to client coordinates
        ' before Show.
        ctmenu.Show(Me, Me.PointToClient(Control.MousePosition))
    End Sub

    ''' <summary>
    ''' 获取ComboBox风格的DataGridViewComboBoxColumn
    ''' </summary>
    ''' <param name="strIndex">ComboBox绑定源在控件绑定源中的序号</param>
    ''' <param name="cstyle">下拉框风格</param>
    ''' <returns>返回DataGridViewComboBoxColumn</returns>
    ''' <remarks></remarks>
    Public Function GetDGVComboStyle(ByVal strIndex As String, ByVal cstyle As 下拉框样式) As DataGridViewColumn
        ' strIndex comes from the style row's YSSX field. A non-numeric value leaves
        ' Integer.MaxValue, which always exceeds the array length, so the column falls back to an
        ' empty source with DM and MC columns; for example, "1" with two bound sources selects
        ' m_objBindDS(1).
        Dim iBindDS As Integer = Integer.MaxValue
        Dim dt As DataTable = Nothing
        Dim strValueMember, strDisplayMember As String

        ' IsNumeric accepts decimal text, and CInt rounds it to the nearest index.
        If IsNumeric(strIndex) Then iBindDS = CInt(strIndex)

        ' When the source is neither a DataSet, a DataTable nor a DataView, dt stays Nothing,
        ' reading its columns below throws, and the catch returns a text box column with the
        ' message kept in m_strLastError.
        If m_objBindDS Is Nothing OrElse m_objBindDS.Length <= iBindDS Then
            dt = New DataTable()
            With dt
                .Columns.Add("DM")
                .Columns.Add("MC")
            End With
        ElseIf TypeOf m_objBindDS(iBindDS) Is DataSet OrElse TypeOf m_objBindDS(iBindDS) Is DataTable OrElse _
        TypeOf m_objBindDS(iBindDS) Is DataView Then
            dt = clsDataSource.GetDesDataSrc(m_objBindDS(iBindDS), clsDataSource.数据源.DataTable)
            If dt Is Nothing Then
                dt = New DataTable()
                With dt
                    .Columns.Add("DM")
                    .Columns.Add("MC")
                End With
            End If
        End If

     

        Dim dgcc As DataGridViewComboBoxColumn
        dgcc = New DataGridViewComboBoxColumn
        dgcc.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
        Try
            ' The source must have at least two columns: the first is the stored code and the
            ' second the displayed name. With fewer, the catch again returns a text box column.
            strValueMember = dt.Columns(0).ColumnName
            strDisplayMember = dt.Columns(1).ColumnName
            Select Case cstyle
                Case 下拉框样式.不可编辑
                    dgcc.DataSource = dt
                    dgcc.DisplayMember = strDisplayMember
                    dgcc.ValueMember = strDisplayMember
                Case 下拉框样式.可编辑
                    ' The editable style swaps in a DataGridViewComboEditBoxColumn, held in a
                    ' DataGridViewComboBoxColumn variable, and binds it the same way as the
                    ' non-editable style.
                    dgcc = New DataGridViewComboEditBoxColumn
                    dgcc.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    dgcc.DataSource = dt
                    dgcc.DisplayMember = strDisplayMember
                    dgcc.ValueMember = strDisplayMember
                Case 下拉框样式.编码值不可编辑
                    dgcc.DataSource = dt
                    dgcc.DisplayMember = strDisplayMember
                    dgcc.ValueMember = strValueMember
                Case Else
                    dgcc.DataSource = dt
                    dgcc.DisplayMember = strDisplayMember
                    dgcc.ValueMember = strDisplayMember
            End Select
            Return dgcc
        Catch ex As Exception
            m_strLastError = ex.Message
            Return GetTextBoxColumnStyle()
        End Try
    End Function

    ''' <summary>
    ''' 获取组合ComboBox列风格
    ''' </summary>
    ''' <returns>DataGridComboBoxColumn</returns>
    ''' <remarks></remarks>
    Public Function GetZXComboStyle() As DataGridColumnStyle
        ' Builds a column for the older DataGrid control, not DataGridView: a two-row lookup that
        ' displays 是/否 and stores Y/N, with a text box column returned if building it fails.
        Dim dt As DataTable = New DataTable()
        Dim dr As DataRow
        Try
            dt.Columns.Add("name")
            dt.Columns.Add("dm")
            dr = dt.NewRow
            dr("name") = "是"
            dr("dm") = "Y"
            dt.Rows.Add(dr)
            dr = dt.NewRow
            dr("name") = "否"
            dr("dm") = "N"
            dt.Rows.Add(dr)


            Return New DataGridComboBoxColumn(dt.DefaultView, "name", "dm")
        Catch ex As Exception
            OutputLog(ex)
            Return New System.Windows.Forms.DataGridTextBoxColumn
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Older DataGrid checkbox column that maps Y to checked and N to unchecked; AllowNull is
    ''' False, so there is no third state.
    ''' </summary>
    Public Function GetChkComboStyle() As DataGridColumnStyle
        Dim cbxcol As New System.Windows.Forms.DataGridBoolColumn
        cbxcol.TrueValue = "Y"
        cbxcol.FalseValue = "N"
        cbxcol.NullValue = "X"
        cbxcol.AllowNull = False
        Return cbxcol
    End Function

    ''' <summary>
    ''' 非临床用数据表格导出成Excel文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dg2Excel()
        '检查是否有导出权限
        If Not sharedParasLib.IsCanExpXls Then
            ' The permission check comes before the file dialog, so a user without the right is
            ' never asked for a file name.
            m_strLastError = "您没有导出xls的权限"
            MessageShow.ShowMsg(m_strLastError, MessageShow.MsgStyle.Msg_Error)
            Exit Sub
        End If

        ' An empty name from the save dialog ends the export before any file is written.
        Dim filename As String = LocalSel.SaveFile("Excel文件", "*.xls")
        If filename = String.Empty Then Exit Sub

        ' The progress dialog receives the target file and this grid; its OK result is the only
        ' success signal used here.
        Dim fProcess As New frm导出文件进度
        fProcess.FileName = filename
        fProcess.OpObject = Me

        ' Clearing the flag first keeps a cancel from an earlier export from stopping this one.
        m_bIsCancelExp = False
        Dim bOK As Boolean = (fProcess.ShowDialog = Windows.Forms.DialogResult.OK)
        fProcess.Dispose()
        If bOK Then
            '写入导出操作日志
            If sharedParasLib.IsWriteExpXlsLog Then
                ' With export logging on, the finished file's bytes are passed to the log callback
                ' together with user and application details and m_strCtlName, which only
                ' SaveDGStyle sets. If the callback returns False, the file is deleted so that no
                ' unlogged export remains.
                Dim bytBuff() As Byte = Nothing
                bytBuff = FileLib.ReadFile(filename)
                If sharedParasLib.WriteLogWhenExpXlsFun.Invoke(sharedParasLib.SysName, sharedParasLib.AppName, sharedParasLib.StaffID, sharedParasLib.StaffName, m_strCtlName, bytBuff) = False Then
                    FileLib.DeleteFile(filename)
                    MessageShow.ShowMsg("写入XLS导出日志失败,导出XLS操作终止", MessageShow.MsgStyle.Msg_Error)
                    Exit Sub
                End If
            End If
            ' The file is opened only when the user answers Yes.
            If MessageShow.ShowMsg("导出成功!是否打开文件?", MessageShow.MsgStyle.Msg_Question) = MsgBoxResult.Yes Then _
                FileLib.ViewFileFromPath(Handle.ToInt32, filename)
        ElseIf m_strLastError <> String.Empty Then
            MessageShow.ShowMsg(m_strLastError, MessageShow.MsgStyle.Msg_Error)
        End If
    End Sub

    ''' <summary>
    ''' Writes each visible column (Visible and wider than zero) as one .xls column: a bold header
    ''' in row 1, then one cell per view row, so the view's filter and sort order apply. The
    ''' progress maximum is visible columns × (rows + 1) + 10, because each column advances once for
    ''' its header and once per row, with 5 added after setup and 5 after closing; for example, 3
    ''' columns and 4 rows give 3 × 5 + 10 = 25. The cancel flag is checked before setup, per column
    ''' and per cell.
    ''' </summary>
    Public Function Exp2ExcelNoByExcel(ByVal FileName As String, ByVal pb As System.Windows.Forms.ProgressBar) As Boolean
        Dim i, j As Integer
        Dim iColr As Integer '列计数器
        Dim bDbl As Boolean, db As Double
        Dim bVisible As Boolean
        Dim [cstr] As String, ds As String
        Dim celalign As cExcelFile.CellAlignment
        Dim ef As cExcelFile = Nothing

        Try
            Dim DataRowView As DataView = FCDataSource
            Dim iColCount As Integer = Me.Columns.Count
            Dim iVisCol As Integer = 0, iRow As Integer = 0

            '计算列数
            For i = 0 To iColCount - 1
                '当可见性为False或宽度<=0时视为不可见
                If Columns.Item(i).Width <= 0 OrElse Not Columns.Item(i).Visible Then
                    bVisible = False
                Else
                    bVisible = True
                End If
                If bVisible Then iVisCol += 1
            Next

            ' pb is updated through Invoke so this method can run off the UI thread while the bar
            ' stays on it.
            pb.Invoke(New MethodInvoker(Sub() pb.Minimum = 0))
            pb.Invoke(New MethodInvoker(Sub() pb.Maximum = iVisCol * (DataRowView.Count + 1) + 10))

            If m_bIsCancelExp Then
                m_strLastError = "用户取消!"
                Return False
            End If

            ef = New cExcelFile
            ef.CreateFile(FileName)
            With ef
                .SetMargin(cExcelFile.MarginTypes.xlTopMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlLeftMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlRightMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlBottomMargin, 1.5)
                .SetFont("宋体", "12", cExcelFile.FontFormatting.xlFormat)
                .SetFont("宋体", "12", cExcelFile.FontFormatting.xlUnderlin)
            End With
            pb.Invoke(New MethodInvoker(Sub() pb.Value = 5))
            If m_bIsCancelExp Then
                m_strLastError = "用户取消!"
                Return False
            End If

            bDbl = False

            ' Starting at -1 makes the first visible column index 0, written as sheet column 1;
            ' hidden columns leave no gap in the sheet.
            iColr = -1
            '写表头
            For j = 0 To iColCount - 1
                If Columns(j).Width <= 0 OrElse Not Columns(j).Visible Then
                    bVisible = False
                Else
                    bVisible = True
                End If
                If bVisible Then
                    If m_bIsCancelExp Then
                        m_strLastError = "用户取消!"
                        Return False
                    End If
                    ' The sheet column width set next is the grid width divided by 6; for example,
                    ' a 100-pixel column becomes about 16.7.
                    iColr += 1
                    '设置列宽
                    ef.SetColumnWidth(iColr + 1, iColr + 1, Columns(j).Width / 6)
                    '设置对齐方式
                    Select Case Columns(j).DefaultCellStyle.Alignment
                        ' NotSet is grouped with the centre alignments, and SetDGStyleFromDS
                        ' leaves columns at NotSet when DQFS is null or outside 0 to 2.
                        Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.NotSet
                            celalign = cExcelFile.CellAlignment.xlCenter
                        Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                            celalign = cExcelFile.CellAlignment.xlLeft
                        Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                            celalign = cExcelFile.CellAlignment.xlRight
                    End Select
                    '写数据
                    ef.WriteValue(cExcelFile.ValueTypes.xllntValues, cExcelFile.CellFont.xlCellBold, celalign, 0, 1, iColr + 1, _
                    Columns(j).HeaderText, 0)
                    ' One progress step for the header of each visible column.
                    pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                    '写数据
                    ds = Columns(j).DataPropertyName
                    ' ds is the field name, so each value is read from the underlying row rather
                    ' than from the cell; combo columns therefore export the stored code, not the
                    ' shown text.
                    If m_bIsCancelExp Then
                        m_strLastError = "用户取消!"
                        Return False
                    End If

                    ' An empty view writes only the header row.
                    If DataRowView.Count > 0 Then
                        For i = 0 To DataRowView.Count - 1
                            If m_bIsCancelExp Then
                                m_strLastError = "用户取消!"
                                Return False
                            End If
                            bDbl = False
                            ' DBNull gives an empty string, which fails to parse and is written as
                            ' empty text.
                            [cstr] = DataRowView(i).Row.Item(ds).ToString
                            Try
                                ' Any parse failure simply marks the value as text; the exception
                                ' is not recorded.
                                db = Double.Parse([cstr])
                                bDbl = True
                            Catch ex As Exception
                                bDbl = False
                            End Try
                            '设置对齐方式
                            Select Case Columns(j).DefaultCellStyle.Alignment
                                Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.NotSet
                                    celalign = cExcelFile.CellAlignment.xlCenter
                                Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft
                                    celalign = cExcelFile.CellAlignment.xlLeft
                                Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                                    celalign = cExcelFile.CellAlignment.xlRight
                            End Select
                            ' A value is written as a number only when it parses and the field is
                            ' not String-typed, so "007" in a string field stays text while a
                            ' Decimal 3.5 is written as a number.
                            If bDbl AndAlso Not DataRowView(i).Row.Item(ds).GetType Is GetType(String) Then
                                ef.WriteValue(cExcelFile.ValueTypes.xldblValues, 0, celalign, 0, i + 2, iColr + 1, db, 0)
                            Else
                                ef.WriteValue(cExcelFile.ValueTypes.xllntValues, 0, celalign, 0, i + 2, iColr + 1, [cstr], 0)
                            End If
                            pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                        Next
                    End If
                End If
            Next
            If m_bIsCancelExp Then
                m_strLastError = "用户取消!"
                Return False
            End If
            ef.CloseFile()
            pb.Invoke(New MethodInvoker(Sub() pb.Value += 5))
            Return True
        Catch ex As Exception
            ' ex.ToString includes the stack trace, and Dg2Excel shows the whole text to the user.
            m_strLastError = "导出失败!" & vbCrLf & ex.ToString
            Return False
        Finally
            ' CloseFile does nothing once the file is closed; a cancel or an error closes it here.
            If ef IsNot Nothing Then ef.CloseFile()
        End Try
    End Function

    ''' <summary>
    ''' 获取某行数据指定字段值
    ''' </summary>
    ''' <param name="iRow">行序号</param>
    ''' <param name="colStyle">col</param>
    ''' <returns>返回strValue</returns>
    ''' <remarks></remarks>
    Public Function GetColumnValue(ByVal iRow As Integer, ByVal colStyle As DataGridColumnStyle) As String
        ' Works with the older DataGrid column styles: a combo column supplies its own value for
        ' the row, and any other column reads its MappingName field from view row iRow.
        If TypeOf colStyle Is DataGridComboBoxColumn Then
            Return CType(colStyle, DataGridComboBoxColumn).GetColValue(iRow)
        End If
        ' iRow is a view position, so it follows the view's current sort and filter.
        Return FCDataSource(iRow).Row(colStyle.MappingName).ToString
    End Function

    ''' <summary>
    ''' 表格右键处理函数
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub GridRightClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Decides which menu a right-click opens from what lies under the cursor, and records the
        ' column (and, outside file mode, the row) that later menu actions work on.
        Dim hti As DataGridView.HitTestInfo
        hti = Me.HitTest(e.X, e.Y)

        ' Both indexes are -1 for empty space and also for the top-left header, so a right-click
        ' on the top-left header reaches both GridPointClick and GridColumnRightClk.
        If hti.RowIndex = -1 AndAlso hti.ColumnIndex = -1 AndAlso Not Me.DataSource Is Nothing Then
            GridPointClick(Me)
        End If

        ' A column-header hit records its column before the column menu opens; a top-left hit
        ' keeps the previously recorded column.
        Select Case hti.Type
            Case System.Windows.Forms.DataGridViewHitTestType.ColumnHeader
                m_iColIndex = hti.ColumnIndex
                '右击列处理
                GridColumnRightClk(e)
            Case System.Windows.Forms.DataGridViewHitTestType.TopLeftHeader
                GridColumnRightClk(e)
            Case System.Windows.Forms.DataGridViewHitTestType.Cell
                If Not m_bStlyeSaveFile Then
                    m_iColIndex = hti.ColumnIndex
                    m_iRowIndex = hti.RowIndex
                End If

        End Select
    End Sub

    ''' <summary>
    ''' 设置批替代值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEditColTxt()
        ' Opens the batch-replace dialog for column m_iColIndex; it refuses when there is no
        ' current row or when the grid or that column is read-only.
        Try
            If Me.CurrentRowIndex < 0 Then
                MessageShow.ShowMsg("没有需要批替代的行!", MessageShow.MsgStyle.Msg_Error)
                Exit Sub
            End If
            ' Uses the shadowed ReadOnly together with the column's own ReadOnly, which
            ' SetDGStyleFromDS derived from SFKX.
            If Me.ReadOnly OrElse Me.Columns(m_iColIndex).ReadOnly Then
                MessageShow.ShowMsg("列只读,无法修改!", MessageShow.MsgStyle.Msg_Error)
                Exit Sub
            End If
            ' The dialog is modal and is disposed once it closes.
            With New Frm批替代值dgv
                .FCDG = Me
                .SelColIndex = m_iColIndex
                .ShowDialog()
                .Dispose()
            End With
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 批替代选定行对应列
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetEditSelColTxt()
        ' The shadowed SelectedRows selects the current row when nothing is selected, so this
        ' message appears only when the grid has no current row.
        Try
            If Me.SelectedRows.Count < 1 Then
                MessageShow.ShowMsg("请先选中行.")
                Exit Sub
            End If
            With New Frm批替代值dgv
                .FCDG = Me
                ' ReplaceType 0 limits the replacement to the selected rows; SetEditColTxt leaves
                ' ReplaceType unset.
                .ReplaceType = 0  '批替代选定行
                .SelColIndex = m_iColIndex
                .ShowDialog()
                .Dispose()
            End With
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the position in the column collection of the first column bound to the field, or -1
    ''' when nothing is bound, there are no columns, no column matches, or an exception is logged.
    ''' </summary>
    Private Function GetFirstColIndex(ByVal mappingName As String) As Integer
        Try
            Dim i, iCount As Integer
            If Not DataSource Is Nothing AndAlso Columns.Count > 0 Then
                iCount = Columns.Count
                If iCount > 0 Then
                    For i = 0 To iCount - 1
                        If Columns(i).DataPropertyName = mappingName Then
                            Return i
                        End If
                    Next
                End If
            End If
            Return -1
        Catch ex As Exception
            Dim strErrInfo As String = ex.ToString()
            OutputLog(strErrInfo)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Builds a one-table DataSet pairing each column's header (CNWORD) with its field (DBWORD).
    ''' Columns are taken when their width is above zero, which also includes hidden columns that
    ''' kept their width. With nothing bound, the table is returned empty.
    ''' </summary>
    Private Function GetComDs() As DataSet
        Try
            Dim ds As New DataSet
            Dim dt As New DataTable
            Dim dc_CNWORD As New DataColumn
            Dim dc_DBWORD As New DataColumn
            Dim i As Integer
            Dim dr As DataRow
            dc_CNWORD.ColumnName = "CNWORD"
            dc_CNWORD.DataType = GetType(String)
            dc_DBWORD.ColumnName = "DBWORD"
            dc_DBWORD.DataType = GetType(String)
            dt.Columns.Add(dc_CNWORD)
            dt.Columns.Add(dc_DBWORD)
            ds.Tables.Add(dt)

            If Not DataSource Is Nothing AndAlso Columns.Count > 0 Then
                For i = 0 To Columns.Count - 1
                    ' The filter is on width only; Visible is not checked.
                    If Columns(i).Width > 0 Then
                        dr = ds.Tables(0).NewRow
                        dr("CNWORD") = Columns(i).HeaderText
                        dr("DBWORD") = Columns(i).DataPropertyName
                        ds.Tables(0).Rows.Add(dr)
                    End If
                Next
            End If
            Return ds
        Catch ex As Exception
            Dim strError As String = ex.ToString()
            OutputLog(strError)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' 右击列处理
    ''' </summary>
    ''' <param name="e">右击事件参数</param>
    ''' <remarks></remarks>
    Private Sub GridColumnRightClk(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The column menu is rebuilt on every right-click, so it always reflects the current
        ' columns and visibility.
        AddColSetMenu(Me)
    End Sub

    ''' <summary>
    ''' 鼠标右击,处理右键菜单
    ''' </summary>
    ''' <param name="dg"></param>
    ''' <remarks></remarks>
    Private Sub GridPointClick(ByRef dg As DataGridView)
        ' Shows the export menu; outside file mode it also adds an item showing the grid's DGID,
        ' which has no click handler.
        Dim ctmenu As ContextMenu
        Dim dmColset As MenuItem
        Dim dgTbStyle As DataGridTableStyle

        If dg.Columns.Count = 0 Then Exit Sub

        ctmenu = New ContextMenu

        dmColset = New MenuItem("导出到Excel(&E)")
        dmColset.Shortcut = Shortcut.CtrlE
        ctmenu.MenuItems.Add(dmColset)
        AddHandler dmColset.Click, AddressOf ColSetMenuClick

        ' In file mode the DGID item is omitted.
        If Not Me.m_bStlyeSaveFile Then
            ctmenu.MenuItems.Add("-")
            dmColset = New MenuItem(String.Format("表格ID:{0}", m_strDGID))
            ctmenu.MenuItems.Add(dmColset)
        End If

        ctmenu.Show(Me, Me.PointToClient(Control.MousePosition))
    End Sub

    ''' <summary>
    ''' 列查询
    ''' </summary>
    ''' <param name="iCol"></param>
    ''' <remarks></remarks>
    Private Sub ColumnSearch(ByVal iCol As Integer)
        Dim strMappingName As String = GetColMappingName(iCol)
        Dim strColName As String = GetColName(strMappingName)

    End Sub

    ''' <summary>
    ''' The right-click menus are handled before the base MouseUp, so they open before any MouseUp
    ''' handlers run.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            '右击
            GridRightClick(e)
        End If
        MyBase.OnMouseUp(e)
    End Sub

    ''' <summary>
    ''' The tooltip is computed from the current mouse position, not from e's row and column; any
    ''' exception leaves the text the base would have used.
    ''' </summary>
    Protected Overrides Sub OnCellToolTipTextNeeded(ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs)
        Try
            ' MousePosition is in screen coordinates, so it is converted before the hit test.
            Dim pt As Point = Me.PointToClient(Control.MousePosition)
            e.ToolTipText = GetColTipText(pt.X, pt.Y)
        Catch ex As Exception
        End Try
        MyBase.OnCellToolTipTextNeeded(e)
    End Sub

    ''' <summary>
    ''' A selected row shows every visible field; otherwise a cell's text is shown only when it is
    ''' wider than its column. For example, text measuring 150 pixels in a 100-pixel column gets a
    ''' tooltip, while 80 pixels gets none.
    ''' </summary>
    Private Function GetColTipText(ByVal x As Integer, ByVal y As Integer) As String
        Dim hti As DataGridView.HitTestInfo = Me.HitTest(x, y)
        Dim strTip As String = String.Empty

        Dim iRow As Integer = hti.RowIndex
        Dim iCol As Integer = hti.ColumnIndex
        ' Row indexes at or past the view's count, such as the new-row placeholder, get no
        ' tooltip.
        If iRow < 0 OrElse iRow >= FCDataSource.Count OrElse iCol < 0 Then Return strTip
        Dim o As Object

        '当行被选中时,提示信息显示所有列
        If Me.Rows(iRow).Selected Then
            ' Selected rows list every visible field instead of the single cell.
            Return GetRowContentDes(iRow)
        Else
            o = Me.Rows(iRow).Cells(iCol).Value
            If Not o Is Nothing Then strTip = o.ToString

            '当数据为0长度或者文本宽度已经小于当前列宽,文本框内容就是完整显示的,不用提示
            If Not String.IsNullOrEmpty(strTip) AndAlso CtrlFun.GetTextWidth(strTip, Me) <= Me.Columns(iCol).Width Then
                ' Short text is already fully visible, so no tooltip is needed.
                strTip = String.Empty
            End If

            Return strTip
        End If
    End Function

    ''' <summary>
    ''' Lists header:value pairs, one per line after the heading, for each visible column in
    ''' collection order rather than display order, reading from the view row at iRow.
    ''' </summary>
    Private Function GetRowContentDes(ByVal iRow As Integer) As String
        Dim strDes As String = "详细信息:"
        Dim dr As DataRow
        Dim strCol As String = String.Empty, strCName As String = String.Empty
        Dim strCVal As String = String.Empty

        dr = FCDataSource(iRow).Row
        If Me.Columns.Count > 0 Then
            ' Hidden columns are left out, but columns that are visible with zero width are still
            ' listed.
            For Each dgc As DataGridViewColumn In Me.Columns
                If Not dgc.Visible Then Continue For

                strCol = dgc.DataPropertyName
                strCName = dgc.HeaderText
                strCVal = dr(strCol).ToString
                strDes = strDes & vbCrLf & String.Format("{0}:{1}", strCName, strCVal)
            Next
        End If

        Return strDes
    End Function

    ''' <summary>
    ''' 设置输入非空列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InputCheckNull() As Boolean
        Get
            Return m_bInputCheckNull
        End Get
        Set(ByVal value As Boolean)
            m_bInputCheckNull = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards an event to the double-click override, so it behaves exactly like a double-click on
    ''' the grid.
    ''' </summary>
    Private Sub CellDBClick(ByVal sender As Object, ByVal e As System.EventArgs)
        OnDoubleClick(e)
    End Sub

    ''' <summary>
    ''' A double-click on a row opens the record editor when double-click editing is allowed and the
    ''' grid is editable. The base DoubleClick event is raised only when there is a current row and
    ''' the click did not land on empty space.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        Dim pt As Point = Me.PointToClient(Control.MousePosition)
        Dim hti As DataGridView.HitTestInfo = Me.HitTest(pt.X, pt.Y)
        ' Both indexes -1 means the cursor is over empty space or the top-left header, and the
        ' method returns without calling the base.
        If hti.RowIndex = -1 AndAlso hti.ColumnIndex = -1 Then Exit Sub

        Dim fModify As Frm数据修改dgv
        '当双击时，弹出可编辑窗体供编辑
        If Me.CurrentRowIndex >= 0 Then
            ' The inner check of CurrentRowIndex repeats the outer one, so the editor opens
            ' whenever both flags allow it.
            If Me.m_bDoubleClickModify AndAlso Not Me.ReadOnly Then
                If Me.CurrentRowIndex >= 0 Then
                    fModify = New Frm数据修改dgv
                    With fModify
                        .BindCtl = Me
                        ' The editor uses two controls per line when the grid has 8 or more
                        ' columns, and one otherwise.
                        .RowCtlCount = IIf(Me.Columns.Count >= 8, 2, 1)
                        ' When loading fails, the form's own LastError is shown and the dialog
                        ' never opens.
                        If Not .FrmBeloaded() Then
                            MessageShow.ShowMsg(.LastError, MessageShow.MsgStyle.Msg_Error)
                        Else
                            .ShowDialog()
                        End If
                        .Dispose()
                    End With
                End If
            End If

            ' Called whether or not the editor was shown, as long as there is a current row.
            MyBase.OnDoubleClick(e)
        End If
    End Sub

    ''' <summary>
    ''' For Ctrl+C, MyBase.OnKeyDown is skipped, so the KeyDown event is not raised for it; the
    ''' clipboard copy offered instead is the right-click copy in OnCellMouseUp.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.Control AndAlso e.KeyCode = Keys.C Then
            e.Handled = True
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub

    ''' <summary>
    ''' 取消选中所有行
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnSelectAll()
        ' Clears the Selected flag of every row, including the new-row placeholder.
        Dim i As Integer
        For i = 0 To Me.Rows.Count - 1
            Me.Rows(i).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' 从XML文本文件获取样式表
    ''' </summary>
    ''' <param name="strFileName">样式文件名称</param>
    ''' <returns>返回dsDGStyle</returns>
    ''' <remarks></remarks>
    Public Function GetDGStyleDS(ByVal strFileName As String) As DataSet
        ' An existing file is read as XML into a new DataSet; SaveDGStyle writes it with its
        ' schema, so the column types come back too.
        If FileLib.IsFileExists(strFileName) Then
            Dim dsDGStyle As New DataSet
            dsDGStyle.ReadXml(strFileName)
            Return dsDGStyle
        Else
            ' A missing file gets its folder prepared and a blank style table instead, which is
            ' written to disk only by SaveDGStyle.
            FileLib.CreateDirectory(strFileName)
            Return GetDGStyleDS()
        End If
    End Function

    ''' <summary>
    ''' GetDGStyleDS()创建一个表格样式表DataSet
    ''' </summary>
    ''' <returns>DataSet</returns>
    ''' <remarks></remarks>
    Public Function GetDGStyleDS() As DataSet
        ' Builds the empty style table with 13 columns. As the code uses them: BTXH orders the
        ' columns, BTZDM is the bound field, BTZWM the header, BTKD the width, XSYS a 单元格样式 value,
        ' YSSX an index into BindDataSource, SFXS 1 for visible, SFKX 1 for editable, DQFS the
        ' alignment, SFWK "0" for must not be empty, and YZBDS and YZTS the validation pattern and
        ' its hint.
        Dim dsDGStyle As New DataSet

        dsDGStyle.Tables.Add(New DataTable)
        With dsDGStyle.Tables(0).Columns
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
        End With
        Return dsDGStyle
    End Function

    ''' <summary>
    ''' 根据样式表获取表格的外观样式
    ''' </summary>
    ''' <param name="ds">样式表</param>
    ''' <param name="strDGID">表格ID</param>
    ''' <param name="dv">表格数据源</param>
    ''' <param name="dg">DataGridView控件</param>
    ''' <remarks></remarks>
    Public Sub SetDGStyle(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView, _
                     ByRef dg As DataGridView)
        ' Aligns the style rows of one DGID with the data's columns and then applies them. With no
        ' rows for the DGID, defaults are filled for every data column. Otherwise data columns
        ' missing from the style get default rows, and style rows for fields no longer in the data
        ' are deleted. dv must be non-null because its Table is read.
        Dim dberCols() As DataRow
        Dim strFilter As String, strSort As String
        Dim dcDBER() As DataRow

        '筛选指定列
        strFilter = String.Format("DGID='{0}'", strDGID)
        '按升序
        strSort = "BTXH asc"

        ' Sorted by BTXH, but only used here to see whether the DGID has any rows at all.
        dberCols = ds.Tables(0).Select(strFilter, strSort)
        If dberCols Is Nothing OrElse dberCols.Length = 0 Then
            FillStyleDSFromDataSrc(ds, strDGID, dv)
        Else
            '自动模式样式表操作
            Dim colCount As Integer = dv.Table.Columns.Count, i As Integer
            Dim PosFilter As String
            Dim dr As DataRow
            Dim maxVal As Integer
            Dim dt As DataTable
            Dim strCol As String
            Dim astrCol(colCount - 1) As String
            Dim strNotInColFilter As String

            dt = ds.Tables(0)
            ' The maximum BTXH is taken over the whole table, all DGIDs included; new rows
            ' continue after it, so with a maximum of 7, two new data columns get 8 and 9.
            maxVal = CInt(clsDataSource.GetColMaxVal(dt, "BTXH"))
            For i = 0 To colCount - 1
                strCol = dv.Table.Columns(i).ColumnName
                astrCol(i) = strCol
                PosFilter = String.Format("DGID='{0}' and BTZDM='{1}'", strDGID, strCol)
                dcDBER = ds.Tables(0).Select(PosFilter)
                ' Rows are matched by DGID and field name, so existing rows keep their width,
                ' order and header.
                If dcDBER Is Nothing OrElse dcDBER.Length = 0 Then
                    dt = ds.Tables(0)
                    dr = dt.NewRow
                    dr("DGID") = strDGID
                    maxVal += 1
                    dr("BTXH") = maxVal
                    dr("BTZDM") = strCol
                    dr("BTZWM") = strCol
                    dr("BTKD") = 100
                    dr("XSYS") = 0
                    dr("SFXS") = 1
                    dr("SFKX") = 0
                    dr("DQFS") = 0
                    dr("SFWK") = 1
                    dt.Rows.Add(dr)
                End If
            Next

            ' astrCol holds every data column name, so the filter selects this DGID's rows whose
            ' field is not among them.
            strNotInColFilter = "DGID='" & strDGID & "' and BTZDM not in " & clsSQL.GetMultiValCond(astrCol, clsSQL.字段类型.文本)
            dt = ds.Tables(0)
            clsDataSource.DeleteFilterRow(dt, strNotInColFilter, True)

        End If

        ' Applied as editable, so combo columns get their sources.
        SetDGStyleFromDS(ds, strDGID, dv, dg, False)
    End Sub

    '根据样式表设置表格列样式
    Private Sub SetDGStyleFromDS(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView, ByRef dg As DataGridView, Optional ByVal bReadOnly As Boolean = False)
        ' Clears every grid column and rebuilds one column per style row of the DGID, in BTXH
        ' order. It also stores ds and the DGID in the fields that validation, the menus and width
        ' tracking read later. Each row is built inside its own Try, so a bad row only leaves its
        ' message in m_strLastError and the remaining columns are still built.
        Me.AllowUserToOrderColumns = m_bStlyeSaveFile

        Dim dberCols() As DataRow
        Dim strFilter As String, strSort As String
        Dim dcDBER As DataRow

        Dim dgColumn As DataGridViewColumn
        Dim iNotNullCol As Integer = -1
        Dim astrNotNullCol() As String = Nothing

        '筛选指定列
        strFilter = String.Format("DGID='{0}'", strDGID)
        '按升序
        strSort = "BTXH asc"

        ' BTXH ascending sets the order of the column collection, and therefore the initial
        ' display order.
        dberCols = ds.Tables(0).Select(strFilter, strSort)
        m_dsDGStyle = ds
        m_strDGID = strDGID
        With dg
            .BackgroundColor = ZALRETOCommon.BACKCOLOR
            ' Clearing first means applying a style twice never duplicates columns.
            .Columns.Clear()
            m_iColumnCount = 0
            For Each dcDBER In dberCols
                Try


                    ' Read-only mode turns the combo styles into text boxes; see
                    ' GetGridColumnStyle.
                    dgColumn = GetGridColumnStyle(CommonFun.Obj2Number(dcDBER("XSYS")), dcDBER("YSSX").ToString, bReadOnly)

                    dgColumn.Name = dcDBER("BTZDM").ToString
                    dgColumn.DataPropertyName = dcDBER("BTZDM").ToString
                    '非只读时需要设置下拉列表数据源
                    If Not bReadOnly Then
                        ' For combo styles 4 and 2, every distinct value already in the bound
                        ' field is added to the combo source when missing, so existing cell values
                        ' are among the items. This step needs DataSource to be a DataView; any
                        ' other binding throws and the row is skipped.
                        If CommonFun.Obj2Number(dcDBER("XSYS")) = 单元格样式.可编辑下拉列表框 OrElse _
                        CommonFun.Obj2Number(dcDBER("XSYS")) = 单元格样式.不可编辑保存名称下拉列表框 Then
                            Dim dtSrc As DataTable = CType(DataSource, DataView).Table
                            Dim vals() As Object = clsDataSource.GetDistinctColValue(dtSrc, dgColumn.Name)
                            InitDropDownList(dgColumn, vals)
                        End If
                    End If
                    ' A header equal to its field name is treated as not customised, and is looked
                    ' up in the shared default style.
                    If dcDBER("BTZDM").ToString = dcDBER("BTZWM").ToString Then
                        dgColumn.HeaderText = ConvDefDGStyle(dcDBER("BTZDM").ToString)
                    Else
                        dgColumn.HeaderText = dcDBER("BTZWM").ToString
                    End If
                    ' The width comes straight from BTKD, and a width of 0 is allowed.
                    dgColumn.Width = CommonFun.Obj2Number(dcDBER("BTKD"))
                    dgColumn.Visible = CommonFun.Obj2Number(dcDBER("SFXS")) = 1
                    dgColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Dim alignCol As DataGridViewContentAlignment = DataGridViewContentAlignment.NotSet
                    ' DQFS 0 is left, 1 right and 2 centre; null or any other value leaves NotSet.
                    If Not dcDBER.IsNull("DQFS") Then
                        Select Case CInt(dcDBER("DQFS"))
                            Case 0
                                alignCol = DataGridViewContentAlignment.MiddleLeft
                            Case 2
                                alignCol = DataGridViewContentAlignment.MiddleCenter
                            Case 1
                                alignCol = DataGridViewContentAlignment.MiddleRight
                        End Select
                    End If
                    dgColumn.DefaultCellStyle.Alignment = alignCol
                    ' Only SFKX = 1 makes the column editable; null, 0 or any other value makes it
                    ' read-only.
                    dgColumn.ReadOnly = Not CommonFun.Obj2Number(dcDBER("SFKX")) = 1


                    Me.Columns.Add(dgColumn)
                    ' Counts columns that are both visible and wider than zero.
                    If dgColumn.Width > 0 AndAlso dgColumn.Visible Then
                        m_iColumnCount += 1
                    End If

                    ' SFWK is compared as text, so DBNull (which becomes "") does not mark the
                    ' field as non-empty.
                    If dcDBER("SFWK").ToString = "0" Then
                        iNotNullCol = iNotNullCol + 1
                        ReDim Preserve astrNotNullCol(iNotNullCol)
                        astrNotNullCol(iNotNullCol) = dcDBER("BTZDM").ToString
                    End If

                    AddHandler Me.ColumnWidthChanged, AddressOf ColWidthChanged

                    ' The property is replaced only once a non-empty list exists, so a style with
                    ' no SFWK = "0" rows keeps whatever list was set before.
                    If Not (astrNotNullCol Is Nothing OrElse astrNotNullCol.Length <= 0) Then
                        Me.NotNullColumns = astrNotNullCol
                    End If
                Catch ex As Exception
                    ' Only the last row failure's message survives, because each one overwrites
                    ' the previous.
                    m_strLastError = ex.Message
                End Try
            Next
        End With

        ' The saved sort is reapplied only when sorting is allowed and SaveSort is on, after all
        ' the columns exist.
        If AllowDGSorting Then
            If Me.SaveSort Then SetDataGridViewSort()
        End If
    End Sub

    ''' <summary>
    ''' Maps a field name to a header. The shared table is built lazily from the comments table's
    ''' COLUMN_NAME and COMMENTS when no default style has been set, and the first row with a
    ''' matching BTZDM supplies the text. For example, with a row (ABC, Alpha), "ABC" returns
    ''' "Alpha", and an unmatched name is returned unchanged.
    ''' </summary>
    Private Function ConvDefDGStyle(ByVal strBTZDM As String) As String
        Dim strFilter As String = String.Empty

        ' The table is built only when the shared style is still Nothing, so a style assigned
        ' through DefDGStyle is never overwritten.
        If Not sharedParasLib.TbCommentsTable Is Nothing AndAlso FCDataGridView.m_defDGStyle Is Nothing Then
            Dim dt As New DataTable()
            dt.Columns.Add("BTZDM")
            dt.Columns.Add("BTZWM")
            Dim dr As DataRow

            For Each drSrc As DataRow In sharedParasLib.TbCommentsTable.Rows
                dr = dt.NewRow
                dr("BTZDM") = drSrc("COLUMN_NAME")
                dr("BTZWM") = drSrc("COMMENTS")
                dt.Rows.Add(dr)
            Next
            FCDataGridView.m_defDGStyle = New DataSet
            FCDataGridView.m_defDGStyle.Tables.Add(dt)
        End If

        If FCDataGridView.m_defDGStyle Is Nothing Then Return strBTZDM

        ' The field name is inserted into the filter as is.
        strFilter = String.Format("BTZDM = '{0}'", strBTZDM)
        Dim drs() As DataRow = FCDataGridView.m_defDGStyle.Tables(0).Select(strFilter)
        If drs.Length = 0 Then Return strBTZDM
        Return drs(0)("BTZWM").ToString
    End Function

    ''' <summary>
    ''' Maps an XSYS value to a new column; the read-only path has no combo cases, so no bound
    ''' source is needed there.
    ''' </summary>
    Private Function GetGridColumnStyle(ByVal iXSYS As Integer, ByVal strYSSX As String, _
    ByVal bReadOnly As Boolean) As DataGridViewColumn
        ' In read-only mode only the date and checkbox styles keep their own column types;
        ' everything else becomes a text box.
        If bReadOnly Then
            Select Case iXSYS
                Case 单元格样式.日期型
                    Return New DataGridViewTextDateColumn
                Case 单元格样式.复选框
                    Return New DataGridViewCheckBoxColumn
                Case 单元格样式.字符串复选框
                    Return New DataGridViewStrCheckBoxColumn
                Case Else
                    Return GetTextBoxColumnStyle()
            End Select
        Else
            ' 文本框, 空 and unknown values all give a text box column.
            Select Case iXSYS
                Case 单元格样式.文本框
                    Return GetTextBoxColumnStyle()
                Case 单元格样式.日期型
                    Return New DataGridViewTextDateColumn
                Case 单元格样式.不可编辑保存名称下拉列表框
                    Return GetDGVComboStyle(strYSSX, 下拉框样式.不可编辑)
                Case 单元格样式.不可编辑保存编码下拉列表框
                    Return GetDGVComboStyle(strYSSX, 下拉框样式.编码值不可编辑)
                Case 单元格样式.可编辑下拉列表框
                    Return GetDGVComboStyle(strYSSX, 下拉框样式.可编辑)
                Case 单元格样式.复选框
                    Return New DataGridViewCheckBoxColumn
                Case 单元格样式.字符串复选框
                    Return New DataGridViewStrCheckBoxColumn
                Case Else
                    Return GetTextBoxColumnStyle()
            End Select
        End If
    End Function

    ''' <summary>
    ''' In file mode, copies a column's new width into its style row in memory, to be written to
    ''' disk by SaveDGStyle. A zero width or a hidden column sets SFXS to 0 and keeps the stored
    ''' width, so showing the column again restores that width.
    ''' </summary>
    Private Sub ColWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
        If m_bStlyeSaveFile Then
            Dim dgcTmp As DataGridViewColumn, dr() As DataRow, dcPos As DataRow
            Dim strMap As String, strFilter As String


            dgcTmp = e.Column
            strMap = dgcTmp.DataPropertyName
            strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strMap)
            dr = m_dsDGStyle.Tables(0).Select(strFilter)

            If (Not dr Is Nothing AndAlso dr.Length > 0) Then
                For Each dcPos In dr
                    ' Changing Visible does not raise ColumnWidthChanged, so a column hidden from
                    ' the menu has its SFXS updated by WriteDSFromStyle at save time.
                    If dgcTmp.Width = 0 OrElse Not dgcTmp.Visible Then
                        dr(0)("SFXS") = 0
                    Else
                        dr(0)("SFXS") = 1
                        dr(0)("BTKD") = dgcTmp.Width
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one default style row per data column, in data order starting at BTXH 0: header equal
    ''' to the field name, width 100, a text box, visible, read-only (SFKX 0), left-aligned and
    ''' allowed to be empty.
    ''' </summary>
    Private Sub FillStyleDSFromDataSrc(ByRef ds As DataSet, ByVal strDGID As String, ByRef dv As DataView)
        Dim i, iCount As Integer
        Dim dr As DataRow


        With ds.Tables(0)
            iCount = dv.Table.Columns.Count
            For i = 0 To iCount - 1
                dr = .NewRow
                dr("DGID") = strDGID
                dr("BTXH") = i
                dr("BTZDM") = dv.Table.Columns(i).ColumnName
                dr("BTZWM") = dr("BTZDM")
                dr("BTKD") = 100
                dr("XSYS") = 0
                dr("SFXS") = 1
                dr("SFKX") = 0
                dr("DQFS") = 0
                dr("SFWK") = 1
                .Rows.Add(dr)
            Next
            ' AcceptChanges marks the new rows as unchanged, unlike the rows SetDGStyle appends
            ' for newly added data columns.
            .AcceptChanges()
        End With
    End Sub

    '将表格样式写入样式表
    Private Sub WriteDSFromStyle(ByRef ds As DataSet, ByVal strDGID As String, ByRef dg As DataGridView)
        ' Copies each column's visibility, width and display position into the matching style rows
        ' so they can be saved. The width is stored only for visible columns, so a hidden column
        ' keeps its last width for when it is shown again.
        If dg.Columns.Count = 0 Then Exit Sub
        If ds Is Nothing Then Exit Sub
        Dim dcDBER As DataGridViewColumn, i, Count As Integer
        Dim dberCols() As DataRow
        Dim strMap As String, strFilter As String
        Dim dcPos As DataRow

        For i = 0 To Columns.Count - 1
            dcDBER = Columns(i)
            strMap = dcDBER.DataPropertyName
            strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", strDGID, strMap)
            dberCols = ds.Tables(0).Select(strFilter)
            If Not dberCols Is Nothing AndAlso dberCols.Length > 0 Then
                For Each dcPos In dberCols
                    ' Only Visible is checked here, so a visible column with zero width is saved
                    ' as shown with width 0.
                    If Not dcDBER.Visible Then
                        dberCols(0)("SFXS") = 0
                    Else
                        dberCols(0)("SFXS") = 1
                        dberCols(0)("BTKD") = dcDBER.Width
                    End If
                    ' Storing DisplayIndex in BTXH makes columns the user dragged reload in their
                    ' new order.
                    dberCols(0)("BTXH") = dcDBER.DisplayIndex
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Text. The column items are matched through Case Else, so a
    ''' column whose header equals another item's caption would run that action instead.
    ''' </summary>
    Private Sub ColSetMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mi As MenuItem = CType(sender, MenuItem)
        Dim idx As Integer = mi.Index
        Dim dgColumn As DataGridViewColumn, impHid As Integer
        Dim strMap As String, strFilter As String
        Dim dr() As DataRow

        Select Case mi.Text
            ' The customise dialog edits the style table directly, so the style is aligned and
            ' reapplied afterwards, which rebuilds every column.
            Case "自定义..."
                With New Frm设置显示项
                    .DSStyle = Me.m_dsDGStyle
                    .CtlID = m_strDGID
                    .ShowDialog(Me)
                    .Dispose()
                End With
                ' Reapplying rebuilds all columns, so any edits the dialog made to widths, order
                ' or headers take effect at once.
                SetDGStyle(m_dsDGStyle, m_strDGID, FCDataSource, Me)
            Case "查询定位(&F)..."
                ' The find dialog is modeless and owned by the top-level form; it is not disposed
                ' here.
                With New Frm查询定位
                    .uGrid = Me
                    .CurIndex = Me.CurrentRowIndex
                    .CurSelCol = m_iColIndex
                    ' TopLevelControl must be a Form for this cast to work.
                    .Owner = CType(TopLevelControl, Form)
                    .Show()
                End With

            Case "批替代(&B)..."
                SetEditColTxt()

            Case "批替代选中行(&S)..."
                SetEditSelColTxt()

            Case "导出到Excel(&E)"
                Dg2Excel()

            ' A column item's Index matches the DisplayIndex it was placed at in AddColSetMenu,
            ' and the loop below finds the column showing there.
            Case Else '列
                If Me.Columns.Count <= 0 Then Exit Sub
                '菜单项按列的显示顺序排列
                dgColumn = Me.Columns.Item(idx)
                ' Columns(idx) above is only a starting value; the column whose DisplayIndex
                ' equals idx replaces it.
                For Each dgc As DataGridViewColumn In Me.Columns
                    If dgc.DisplayIndex = idx Then dgColumn = dgc
                Next
                ' Checked reflects Visible at the moment the menu was built, so clicking toggles
                ' the column.
                If mi.Checked Then
                    dgColumn.Visible = False
                Else
                    strMap = dgColumn.DataPropertyName
                    strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", m_strDGID, strMap)
                    dr = m_dsDGStyle.Tables(0).Select(strFilter)
                    If Not dr Is Nothing AndAlso dr.Length > 0 Then
                        ' The width saved in BTKD is restored; for example, a column hidden with
                        ' BTKD 120 comes back 120 pixels wide. A column without a style row stays
                        ' hidden.
                        impHid = CommonFun.Obj2Number(dr(0)("BTKD"))
                        dgColumn.Width = impHid
                        dgColumn.Visible = True
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' 绑定数据源
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property BindDataSource() As Object()
        Set(ByVal value As Object())
            ' The array is indexed by the YSSX numbers of the style rows.
            m_objBindDS = value
        End Set
    End Property

    ''' <summary>
    ''' 从表格样式文件获取外观样式
    ''' </summary>
    ''' <param name="strFileName">样式文件</param>
    ''' <param name="strDGID">表格ID</param>
    ''' <returns>成功返回True,失败返回false</returns>
    ''' <remarks></remarks>
    Public Function SetDGStyle(ByVal strFileName As String, ByVal strDGID As String) As Boolean
        ' Records the file and DGID, loads or creates the style table, then aligns it with the
        ' data and applies it.
        m_strDGStyleFile = strFileName
        m_strDGID = strDGID

        ' The returned table is stored before it is applied, so later saves write back this same
        ' object.
        m_dsDGStyle = GetDGStyleDS(strFileName)
        If m_dsDGStyle Is Nothing Then
            m_strLastError = "配置样式表为空!"
            Return False
        Else
            SetDGStyle(m_dsDGStyle, strDGID, FCDataSource, Me)
            Return True
        End If
    End Function

    ''' <summary>
    ''' 请使用SetDGStyle(ref ds, strDGID, bReadOnly)
    ''' 设置只读表格样式
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="strDGID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDGStyle(ByRef ds As DataSet, ByVal strDGID As String) As Boolean
        ' In file mode the table is aligned with the data first, which can add or delete style
        ' rows; otherwise it is applied exactly as passed, as an editable grid.
        If m_bStlyeSaveFile Then
            SetDGStyle(ds, strDGID, FCDataSource, Me)
        Else
            ' A null table is reported through m_strLastError only outside file mode.
            If ds Is Nothing Then
                m_strLastError = "样式表数据源为空!"
                Return False
            Else
                SetDGStyleFromDS(ds, strDGID, FCDataSource, Me, False)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' 设置只读表格样式
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="strDGID"></param>
    ''' <param name="bReadOnly"></param>
    ''' <returns>bool true:成功 false:失败</returns>
    ''' <remarks></remarks>
    Public Function SetDGStyle(ByRef ds As DataSet, ByVal strDGID As String, ByVal bReadOnly As Boolean) As Boolean
        ' In file mode bReadOnly has no effect, because the aligning path always applies the style
        ' as editable.
        If m_bStlyeSaveFile Then
            SetDGStyle(ds, strDGID, FCDataSource, Me)
        Else
            If ds Is Nothing Then
                m_strLastError = "样式表数据源为空!"
                Return False
            Else
                SetDGStyleFromDS(ds, strDGID, FCDataSource, Me, bReadOnly)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' 重新设置表格样式
    ''' </summary>
    ''' <param name="strDGID"></param>
    ''' <remarks></remarks>
    Public Sub ReSetDGStyle(ByVal strDGID As String)
        ' Aligns and reapplies the current style table under the given DGID, which
        ' SetDGStyleFromDS then stores as the current one.
        SetDGStyle(Me.m_dsDGStyle, strDGID, FCDataSource, Me)
    End Sub

    ''' <summary>
    ''' 从表格样式文件获取外观样式
    ''' </summary>
    ''' <param name="strDir">表格样式文件夹</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Function SetDGStyle(ByVal strDir As String) As Boolean
        ' The file is named "<grid name>.<top-level control name>.xml" in the given folder, with a
        ' fixed DGID of "0001"; for example, grid dgvList on form frmMain uses
        ' dgvList.frmMain.xml. The grid must already sit inside a top-level control, because that
        ' control's Name is read.
        Dim cTopParent As Control = TopLevelControl
        Dim strFile As String = FileLib.CombineFilePath(strDir, String.Format("{0}.{1}.xml", Me.Name, cTopParent.Name))
        Dim strDGID As String = "0001"
        m_strDGStyleFile = strFile
        m_strDGID = strDGID

        m_dsDGStyle = GetDGStyleDS(strFile)
        If m_dsDGStyle Is Nothing Then
            m_strLastError = "配置样式表为空!"
            Return False
        Else
            SetDGStyle(m_dsDGStyle, strDGID, FCDataSource, Me)
            Return True
        End If
    End Function

    ''' <summary>
    ''' 保存样式表,自动模式无法调用该方法
    ''' </summary>
    ''' <param name="strFileName">样式文件文件</param>
    ''' <param name="strDGID">表格ID</param>
    ''' <returns>成功返回True</returns>
    ''' <remarks></remarks>
    Public Function SaveDGStyle(ByVal strFileName As String, ByVal strDGID As String) As Boolean
        ' The file name without its extension becomes the control name that Dg2Excel passes to the
        ' export log.
        m_strCtlName = Path.GetFileNameWithoutExtension(strFileName)

        ' The live widths, visibility and order are written into the table before it is saved.
        WriteDSFromStyle(m_dsDGStyle, strDGID, Me)
        If (Not m_dsDGStyle Is Nothing) Then
            ' WriteSchema keeps the column types, so GetDGStyleDS reads integers back as integers.
            m_dsDGStyle.WriteXml(strFileName, XmlWriteMode.WriteSchema)
        End If
        ' The sort is saved only when sorting is allowed and SaveSort is on; the method returns
        ' True in every case.
        If AllowDGSorting Then
            If Me.SaveSort Then SaveDataGridViewSort()
        End If
        Return True
    End Function

    ''' <summary>
    ''' 清除数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearData()
        ' Clears the whole underlying table, including rows hidden by RowFilter.
        If (Not FCDataSource Is Nothing) Then
            FCDataSource.Table.Clear()
        End If
    End Sub

    ''' <summary>
    ''' 写属性,是否允许双击修改
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property DoublicClickModify() As Boolean
        Set(ByVal value As Boolean)
            m_bDoubleClickModify = value
        End Set
    End Property

    ''' <summary>
    ''' 获取选中行数组
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelIndex() As Integer()
        ' Returns the selected grid row indexes in ascending order, or Nothing when none are
        ' selected; through the shadowed SelectedRows, the current row counts as selected when
        ' nothing else is.
        Dim i As Integer, intSelRwCnt As Integer

        intSelRwCnt = -1
        Dim astrSelIdx() As Integer = Nothing
        For i = 0 To Me.RowCount - 1
            ' Contains is a linear search, so the cost grows with rows × selected rows.
            If (SelectedRows.Contains(Me.Rows(i))) Then
                intSelRwCnt = intSelRwCnt + 1
                ReDim Preserve astrSelIdx(intSelRwCnt)
                astrSelIdx(intSelRwCnt) = i
            End If
        Next
        Return astrSelIdx
    End Function

    Public Shadows ReadOnly Property SelectedRows() As DataGridViewSelectedRowCollection
        Get
            ' Reading this property has a side effect: with no selection, the current row becomes
            ' selected and the refreshed collection is returned. Because the property is Shadows,
            ' code that holds the control as a plain DataGridView gets the base collection without
            ' this behaviour.
            Dim drvs As DataGridViewSelectedRowCollection = MyBase.SelectedRows
            Dim dgr As DataGridViewRow
            If drvs Is Nothing OrElse drvs.Count = 0 Then
                dgr = Me.CurrentRow
                If Not dgr Is Nothing Then
                    ' Setting Selected changes the visible selection as well as the returned
                    ' collection.
                    dgr.Selected = True
                    drvs = MyBase.SelectedRows
                End If
            End If
            Return drvs
        End Get
    End Property

    ''' <summary>
    ''' 获取或设置是否显示行号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ShowRowNum() As Boolean
        Get
            Return m_bShowRowNum
        End Get
        Set(ByVal value As Boolean)
            m_bShowRowNum = value
        End Set
    End Property

    ''' <summary>
    ''' 自定义行号
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnRowPostPaint(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        ' Draws the 1-based row number right-aligned in the row header, 4 pixels short of its
        ' edge; for example, row index 0 shows "1".
        With e
            If m_bShowRowNum Then
                Dim rect As Rectangle = New Rectangle(.RowBounds.Location.X, _
                    .RowBounds.Location.Y, Me.RowHeadersWidth - 4, .RowBounds.Height)
                TextRenderer.DrawText(.Graphics, (.RowIndex + 1).ToString(), _
                    Me.RowHeadersDefaultCellStyle.Font, rect, Me.RowHeadersDefaultCellStyle.ForeColor, _
                    TextFormatFlags.VerticalCenter Or TextFormatFlags.Right)
            End If
        End With
        MyBase.OnRowPostPaint(e)
    End Sub

    ''' <summary>
    ''' 设置只读时能复制
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnCellMouseUp(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' A right-click on a read-only grid copies the current selection to the clipboard,
        ' following ClipboardCopyMode; clipboard failures are ignored.
        If Me.ReadOnly AndAlso e.Button = System.Windows.Forms.MouseButtons.Right Then
            Try
                My.Computer.Clipboard.SetDataObject(GetClipboardContent)
            Catch ex As Exception

            End Try
        End If
        MyBase.OnCellMouseUp(e)
    End Sub

    ''' <summary>
    ''' 获取或设置DataGridView是否只读属性
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Setting this also turns row numbers on when read-only and off when editable, and
            ' disables adding and deleting rows while read-only; because the property is Shadows,
            ' these side effects are skipped when it is set through a base DataGridView reference.
            MyBase.ReadOnly = value
            Me.m_bShowRowNum = value
            With Me
                .AllowUserToAddRows = Not value
                .AllowUserToDeleteRows = Not value
            End With

        End Set
    End Property

    ''' <summary>
    ''' 获取选中的行
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelectedRows() As DataRow()
        ' Returns the DataRows behind the selected grid rows, in the order of the selected-rows
        ' collection, leaving out the new-row placeholder; Nothing when there is no selection.
        Dim dgr As DataGridViewRow, drvs As DataGridViewSelectedRowCollection
        Dim dre As IEnumerator


        drvs = SelectedRows()
        If drvs Is Nothing OrElse drvs.Count = 0 Then Return Nothing

        Dim ldr As New List(Of DataRow)
        dre = drvs.GetEnumerator
        While dre.MoveNext
            dgr = CType(dre.Current, DataGridViewRow)
            If dgr.IsNewRow Then Continue While
            ' A grid row index is used as a view position, which relies on the grid rows following
            ' the view's order.
            ldr.Add(FCDataSource(dgr.Index).Row)
        End While
        Return ldr.ToArray
    End Function

    ''' <summary>
    ''' Builds an OR filter across the grid's columns. String fields match by containment, Decimal
    ''' and Integer fields match by equality when the text is numeric, and fields of other types are
    ''' skipped. For example, "12" over a string NAME and an integer AGE gives " NAME like '%12%' or
    ''' AGE = 12 ".
    ''' </summary>
    Public Sub Filter(ByVal strTarget As String)
        ' Empty text clears the filter.
        If String.IsNullOrEmpty(strTarget) Then
            Me.RowFilter = String.Empty
            Exit Sub
        End If

        ' Quotes are doubled and wildcard and bracket characters bracketed, so the text matches literally.
        strTarget = Frm下拉值筛选.EscapeLikeText(strTarget)

        Dim strCondition As String = String.Empty
        Dim strCell As String = String.Empty
        Dim strCol As String = String.Empty
        Dim dc As DataColumn = Nothing

        For Each dg As DataGridViewColumn In Me.Columns
            strCol = dg.DataPropertyName
            dc = FCDataSource.Table.Columns(strCol)
            ' Each field's DataType decides which kind of condition it gets.
            strCell = String.Empty

            If dc.DataType Is GetType(String) Then
                '当列数据类型为字符串时，查询条件为包含
                strCell = String.Format("{0} like '%{1}%'", strCol, strTarget)
            ElseIf dc.DataType Is GetType(Decimal) OrElse dc.DataType Is GetType(Integer) Then
                ' Non-numeric text adds no condition for numeric fields.
                If IsNumeric(strTarget) Then strCell = String.Format("{0} = {1}", strCol, strTarget)
            End If
            If Not String.IsNullOrEmpty(strCell) Then
                ' Each condition is followed by "or ", which is trimmed once after the loop.
                strCondition = String.Format("{0} {1} or ", strCondition, strCell)
            End If
        Next

        ' When no column produced a condition, the existing filter is left unchanged.
        If strCondition.Length > 0 Then
            ' Removing the last three characters drops the final "or " and leaves a trailing
            ' space, which the filter syntax ignores.
            strCondition = strCondition.Substring(0, strCondition.Length - 3)
            Me.RowFilter = strCondition
        End If
    End Sub

    Public Sub FindItem(ByVal strValue As String) Implements IControlFind.FindItem
    End Sub

    ''' <summary>
    ''' 获取或设置是否保存列的排序信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveSort() As Boolean
        Get
            Return m_bSaveSort
        End Get
        Set(ByVal value As Boolean)
            m_bSaveSort = value
        End Set
    End Property

    ''' <summary>
    ''' 获取保存排序的文件全名称路径
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSortFileName() As String
        ' Places DataGridViewSort.ini next to the style file, or in the application folder when no
        ' style file is known. Entries are kept per grid Name, so grids with the same Name share
        ' one entry.
        Dim strDir As String = String.Empty
        If Not String.IsNullOrEmpty(m_strDGStyleFile) Then strDir = FileLib.GetPathProperty(m_strDGStyleFile, FileLib.路径属性.无文件名路径)
        If String.IsNullOrEmpty(strDir) Then strDir = Application.StartupPath
        Return String.Format("{0}\DataGridViewSort.ini", strDir)
    End Function

    ''' <summary>
    ''' 设置排序列
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDataGridViewSort()
        ' Restores the saved sort only when both the column and the direction keys are present and
        ' a column is still bound to the saved field.
        Dim strFile As String = GetSortFileName()
        Dim strSortCol As String = FileLib.GetIniKey(strFile, Me.Name, SortColumnName)
        If String.IsNullOrEmpty(strSortCol) Then Exit Sub
        ' The sort is saved under the column's DataPropertyName, so the column is found by it.
        Dim dgc As DataGridViewColumn = Me.Columns.Cast(Of DataGridViewColumn)().FirstOrDefault(Function(c) c.DataPropertyName = strSortCol)
        If dgc Is Nothing Then Exit Sub

        Dim strSortWay As String = FileLib.GetIniKey(strFile, Me.Name, SortOrderWay)
        If String.IsNullOrEmpty(strSortWay) Then Exit Sub

        ' SaveDataGridViewSort stores SortOrder as a number (Ascending 1, Descending 2), so "1"
        ' sorts ascending and any other value descending.
        Dim enumSort As System.ComponentModel.ListSortDirection = CInt(IIf(strSortWay = "1", System.ComponentModel.ListSortDirection.Ascending, System.ComponentModel.ListSortDirection.Descending))
        Me.Sort(dgc, enumSort)
    End Sub

    ''' <summary>
    ''' 保存排序列
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveDataGridViewSort()
        ' With no sorted column nothing is written, so the previously saved sort stays.
        Dim dgc As DataGridViewColumn = Me.SortedColumn
        If Not dgc Is Nothing Then
            Dim strSortCol As String = dgc.DataPropertyName
            ' SortOrder is stored as its numeric value.
            Dim iSortOrder As Integer = Me.SortOrder
            Dim strFile As String = GetSortFileName()

            FileLib.WriteIniKey(strFile, Me.Name, SortColumnName, strSortCol)
            FileLib.WriteIniKey(strFile, Me.Name, SortOrderWay, iSortOrder)
        End If

    End Sub
    ''' <summary>
    ''' 获取选中行中指定字段的值
    ''' </summary>
    ''' <param name="strFieldName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelFieldValue(ByVal strFieldName As String) As String
        ' Returns the first selected row's value in selection order, or an empty string when
        ' GetSelFieldValues fails; the reason is then in LastError.
        Dim res() As String = GetSelFieldValues(strFieldName)
        If res Is Nothing OrElse res.Length = 0 Then Return String.Empty

        Return res(0)
    End Function

    ''' <summary>
    ''' 获取选中行中指定字段值数组
    ''' </summary>
    ''' <param name="strFieldName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSelFieldValues(ByVal strFieldName As String) As String()
        ' Each failure (nothing bound, unknown field, no selection) records its reason in
        ' m_sLastError and returns Nothing; on success it returns one text value per selected row.
        If DataSource Is Nothing Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.Ex_Errer
            m_sLastError.Message = "当前视图数据为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If

        If Not FCDataSource.Table.Columns.Contains(strFieldName) Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.Ex_Errer
            m_sLastError.Message = String.Format("数据没有[{0}]信息!", strFieldName)
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If

        ' The new-row placeholder is excluded, and the current row counts as selected when nothing
        ' else is.
        Dim drs() As DataRow = GetSelectedRows()
        If drs Is Nothing OrElse drs.Length = 0 Then
            m_sLastError.Type = DalteTia.LogModule.消息类型.Ex_Errer
            m_sLastError.Message = "当前未选中任何数据!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If

        Dim ls As New List(Of String)
        For Each dr As DataRow In drs
            ls.Add(dr(strFieldName).ToString)
        Next

        Return ls.ToArray

    End Function

    ''' <summary>
    ''' With ColorFieldName set, OnRowPrePaint colours each row by looking up that field's value in
    ''' ValueList and taking the colour at the same position in ColorList.
    ''' </summary>
    Private m_strColorFieldName As String
    Public Property ColorFieldName() As String
        Get
            Return m_strColorFieldName
        End Get
        Set(ByVal value As String)
            m_strColorFieldName = value
        End Set
    End Property


    ''' <summary>
    ''' Parallel to ColorList; for example, values {"A","B"} with colours {Red} colour "A" rows red,
    ''' while "B" has no colour at position 1 and gets Color.Empty.
    ''' </summary>
    Private m_lstValue As List(Of String)
    Public Property ValueList() As List(Of String)
        Get
            Return m_lstValue
        End Get
        Set(ByVal value As List(Of String))
            m_lstValue = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the whole list with a single value; the getter returns the first item,
    ''' or an empty string when the list is empty.
    ''' </summary>
    Public Property Value() As String
        Get
            If m_lstValue Is Nothing OrElse m_lstValue.Count <= 0 Then Return String.Empty
            Return m_lstValue(0)
        End Get
        Set(ByVal value As String)
            If m_lstValue Is Nothing Then
                m_lstValue = New List(Of String)
            Else
                m_lstValue.Clear()
            End If

            m_lstValue.Add(value)
        End Set
    End Property

    ''' <summary>
    ''' Parallel to ValueList; it must be set whenever ColorFieldName is, because OnRowPrePaint
    ''' reads both lists.
    ''' </summary>
    Private m_lstColor As List(Of Color)
    Public Property ColorList() As List(Of Color)
        Get
            Return m_lstColor
        End Get
        Set(ByVal value As List(Of Color))
            m_lstColor = value
        End Set
    End Property

    Public Property Color() As Color
        Get
            If m_lstColor Is Nothing OrElse m_lstColor.Count <= 0 Then Return Color.Empty
            Return m_lstColor(0)
        End Get
        Set(ByVal value As Color)
            If m_lstColor Is Nothing Then
                m_lstColor = New List(Of Color)
            Else
                m_lstColor.Clear()
            End If

            m_lstColor.Add(value)
        End Set
    End Property


    ''' <summary>
    ''' Called for each painted row with its index; its result is overridden by GetRowColorFun2 and
    ''' by the field lookup when those are set.
    ''' </summary>
    Public Delegate Function GetRowColor(ByVal iRow As Integer) As Color
    Public GetRowColorFun As GetRowColor

    ''' <summary>
    ''' Also receives the current view, so the row can be read by its index.
    ''' </summary>
    Public Delegate Function GetRowColor2(ByVal iRow As Integer, ByRef dv As DataView) As Color
    Public GetRowColorFun2 As GetRowColor2

    ''' <summary>
    ''' True applies the computed colour to the row's background; False applies it to the text
    ''' colour.
    ''' </summary>
    Public IsSetBackColor As Boolean = True
    ''' <summary>
    ''' 绘制行
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnRowPrePaint(ByVal e As System.Windows.Forms.DataGridViewRowPrePaintEventArgs)
        ' Later sources overwrite earlier ones: the field lookup overrides GetRowColorFun2, which
        ' overrides GetRowColorFun. An exception is logged as a warning and painting continues.
        If Me.DataSource Is Nothing Then MyBase.OnRowPrePaint(e) : Exit Sub

        Dim iRowIndex As Integer = 0, dec As Color
        Try
            dec = Color.Empty

            iRowIndex = e.RowIndex
            ' Rows at or past the view's count, such as the new-row placeholder, are not coloured.
            If iRowIndex < Me.FCDataSource.Count Then

                If Not GetRowColorFun Is Nothing Then
                    dec = GetRowColorFun.Invoke(iRowIndex)
                End If

                ' Both delegates run when both are set, and only the second result is kept.
                If Not GetRowColorFun2 Is Nothing Then
                    dec = GetRowColorFun2.Invoke(iRowIndex, FCDataSource)
                End If

                ' Empty values are skipped, which keeps whatever colour the delegates returned.
                If Not String.IsNullOrEmpty(m_strColorFieldName) Then
                    Dim dv As DataView = FCDataSource
                    If dv.Table.Columns.Contains(m_strColorFieldName) Then
                        Dim strValue As String = dv(iRowIndex).Row(m_strColorFieldName).ToString
                        If Not String.IsNullOrEmpty(strValue) Then
                            ' ValueList must be set here; a null list throws, and the exception is
                            ' logged through the catch.
                            Dim idxRow As Integer = m_lstValue.IndexOf(strValue)
                            If idxRow >= 0 AndAlso idxRow < m_lstColor.Count Then
                                dec = m_lstColor(idxRow)
                            End If
                        End If
                    End If
                End If

                ' With a colour source set, an empty colour resets a colour set on an earlier paint.
                If dec <> Color.Empty OrElse GetRowColorFun IsNot Nothing OrElse GetRowColorFun2 IsNot Nothing _
                    OrElse Not String.IsNullOrEmpty(m_strColorFieldName) Then
                    ' Color.Empty in a row style is inherited, so an empty result falls back to
                    ' the grid's default or alternating colours.
                    With Me.Rows(iRowIndex).DefaultCellStyle
                        ' Only one of the back and fore colours is ever set for a row, depending
                        ' on IsSetBackColor.
                        If IsSetBackColor Then
                            .BackColor = dec
                        Else
                            .ForeColor = dec
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            ' The details are written to the log and not shown, so a failed colouring never
            ' interrupts painting.
            With m_sLastError
                .Type = LogModule.消息类型.Ex_Warnning
                .Message = "设置行颜色出现异常!"
                .DetailMsg = ex
                MessageShow.WriteLog(m_sLastError)
            End With
        End Try

        MyBase.OnRowPrePaint(e)
    End Sub

    ''' <summary>
    ''' 当ComboBox下拉项不在目前绑定的Dataset集合中时需要自动添加到数据源中
    ''' </summary>
    ''' <param name="dgvc">ComboBox的数据源是一个关系数据表</param>
    ''' <param name="objval">列的不重复值数组</param>
    ''' <remarks></remarks>
    Private Sub InitDropDownList(ByRef dgvc As DataGridViewComboBoxColumn, ByVal objval() As Object)
        ' Adds to the combo source every value that is missing from its MC column, setting both DM
        ' and MC to that value, and then rebinds the source. The source must be a DataTable with
        ' DM and MC columns; any error is ignored and the column is left as it was.
        Try
            Dim dt As System.Data.DataTable = CType(dgvc.DataSource, System.Data.DataTable)
            Dim bflag As Boolean = False
            For Each obj As Object In objval
                bflag = False
                ' Each value is compared as text against every item, so the cost is values ×
                ' items.
                For Each dr As System.Data.DataRow In dt.Rows
                    If dr.Item("MC").ToString = obj.ToString Then
                        bflag = True
                    End If
                Next
                ' Only values with no matching item are added, so duplicates are never created.
                If bflag = False Then
                    Dim drTemp As System.Data.DataRow = dt.NewRow
                    drTemp.Item("DM") = obj.ToString
                    drTemp.Item("MC") = obj.ToString
                    ' The row is added from its ItemArray, which adds a new row with the same
                    ' values; drTemp itself is never attached to the table.
                    dt.Rows.Add(drTemp.ItemArray)
                    bflag = False
                End If
            Next
            dgvc.DataSource = dt
        Catch ex As Exception

        End Try
    End Sub

End Class
