' Fills an MSChart grid from a DataView by grouping its rows: distinct values of one column become
' chart columns, distinct values of another become chart rows, and each cell holds the sum of a
' value column over the matching rows. The caller sets the properties and then calls
' FCChatBeLoadData or ChangeRowToColumn, both of which run FCBeLoadData. That method checks the
' settings, labels the grid through GetRowValues and fills the cells through the GetValue
' overloads. FCGetStatResultDataTable then reads whatever the chart currently holds back into a
' one-row table, optionally followed by a percentage row, so it only makes sense after a load. A
' second path copies chosen numeric columns into the chart row by row without summing, and a
' checkbox subclass exposes its state as the string "1" or "0".
Imports DalteTia

#Region ""
''' <summary>
''' Failures are reported by a False or Nothing return, with the message left in LastError, rather
''' than by exceptions reaching the caller.
''' </summary>
Public Class FCChart
    Inherits AxMSChart20Lib.AxMSChart
    ''' <summary>
    ''' Set by every validation failure and by caught exceptions, but never cleared on success, so
    ''' it may still hold the message from an earlier failed call.
    ''' </summary>
    Private m_strLastError As String
    Private m_dsFCDataSource As DataView
    Private m_strColumnForRow As String
    Private m_strColumnForColumn As String
    Private m_strFCColumnForValue As String
    ''' <summary>
    ''' Label of the single chart row used when FCColumnForRow is empty, so that all totals fall in
    ''' one row.
    ''' </summary>
    Private m_strFCStatOneRowName As String
    ''' <summary>
    ''' Label of the single chart column used when FCColumnForColumn is empty.
    ''' </summary>
    Private m_strFCStatOneColumnName As String
    ''' <summary>
    ''' Sort expression applied to the copied view; because labels are collected in first-seen
    ''' order, it also decides the order of chart rows and columns.
    ''' </summary>
    Private m_strFcSort As String

    Public Sub New()
        m_strLastError = String.Empty
        m_dsFCDataSource = Nothing
        m_strColumnForRow = String.Empty
        m_strColumnForColumn = String.Empty
        m_strFCColumnForValue = String.Empty
        m_strFCStatOneRowName = String.Empty
        m_strFCStatOneColumnName = String.Empty
        m_strFcSort = String.Empty
    End Sub

#Region "统计所需的属性"
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Public Property FCDataSource() As DataView
        Get
            Return m_dsFCDataSource
        End Get
        Set(ByVal value As DataView)
            m_dsFCDataSource = value
        End Set
    End Property

    Public Property FCColumnForRow() As String
        Get
            Return m_strColumnForRow
        End Get
        Set(ByVal value As String)
            m_strColumnForRow = value
        End Set
    End Property

    Public Property FCColumnForColumn() As String
        Get
            Return m_strColumnForColumn
        End Get
        Set(ByVal value As String)
            m_strColumnForColumn = value
        End Set
    End Property

    Public Property FCColumnForValue() As String
        Get
            Return m_strFCColumnForValue
        End Get
        Set(ByVal value As String)
            m_strFCColumnForValue = value
        End Set
    End Property

    Public Property FCStatOneRowName() As String
        Get
            Return m_strFCStatOneRowName
        End Get
        Set(ByVal value As String)
            m_strFCStatOneRowName = value
        End Set
    End Property

    Public Property FCStatOneColumnName() As String
        Get
            Return m_strFCStatOneColumnName
        End Get
        Set(ByVal value As String)
            m_strFCStatOneColumnName = value
        End Set
    End Property

    Public Property FCSort() As String
        Get
            Return m_strFcSort
        End Get
        Set(ByVal value As String)
            m_strFcSort = value
        End Set
    End Property
#End Region

#Region "统计数据私有代码"
    Private Function FCBeLoadData() As Boolean
        Try
            ' An empty view is rejected here, so GetRowValues below always returns at least one
            ' label.
            If m_dsFCDataSource Is Nothing OrElse m_dsFCDataSource.Count = 0 Then
                m_strLastError = "数据源不能是空!"
                Return False
            End If
            ' Each grouping column is optional on its own, but the check further down requires at
            ' least one of them.
            If m_strColumnForColumn <> String.Empty Then
                If Not m_dsFCDataSource.Table.Columns.Contains(m_strColumnForColumn) Then
                    m_strLastError = "需要显示的列不属于数据源!"
                    Return False
                End If
            End If

            If m_strFCColumnForValue = String.Empty Then
                m_strLastError = "需要统计对应的列不能为空!"
                Return False
            ElseIf Not m_dsFCDataSource.Table.Columns.Contains(m_strFCColumnForValue) Then
                m_strLastError = "需要统计对应的列不属于数据源!"
                Return False
            End If

            If m_strColumnForRow <> String.Empty Then
                If Not m_dsFCDataSource.Table.Columns.Contains(m_strColumnForRow) Then
                    m_strLastError = "需要显示的行不属于数据源!"
                    Return False
                End If
            End If
            ' With neither grouping column there is nothing to group by, so loading stops here.
            If m_strColumnForRow = String.Empty AndAlso m_strColumnForColumn = String.Empty Then
                m_strLastError = "需要显示的行和列不能同时为空!"
                Return False
            End If

            ' Sorting is applied to a copy of the rows the caller's view shows, so the caller's view
            ' is left unchanged and its row filter holds for the totals.
            Dim DvAll As DataView = m_dsFCDataSource.ToTable.DefaultView
            If m_strFcSort <> String.Empty Then
                DvAll.Sort = m_strFcSort
            End If

            Dim i, j As Integer
            Dim RowArr As String()
            Dim ColumnArr As String()
            ' Without column grouping the whole chart has one column, and the value loop below
            ' runs in the row-only branch.
            If m_strColumnForColumn = String.Empty Then
                Me.ColumnCount = 1
                Me.Column = 1
                Me.ColumnLabel = Me.m_strFCStatOneColumnName
            Else
                If Not GetRowValues(DvAll, m_strColumnForColumn, ColumnArr) Then
                    Me.m_strLastError = "获取列信息的时候出现错误!"
                    Return False
                End If
                ' MSChart row and column indexes start at 1, hence j + 1; for column values
                ' "A","B","A" this gives ColumnArr {"A","B"} and ColumnCount 2.
                Me.ColumnCount = ColumnArr.Length
                For j = 0 To ColumnCount - 1
                    Me.Column = j + 1
                    Me.ColumnLabel = ColumnArr(j)
                Next
            End If
            If m_strColumnForRow = String.Empty Then
                Me.RowCount = 1
                Me.Row = 1
                Me.RowLabel = Me.m_strFCStatOneRowName
            Else
                If Not GetRowValues(DvAll, m_strColumnForRow, RowArr) Then
                    Me.m_strLastError = "获取行信息的时候出现错误!"
                    Return False
                End If
                Me.RowCount = RowArr.Length
                For i = 0 To RowCount - 1
                    Me.Row = i + 1
                    Me.RowLabel = RowArr(i)
                Next
            End If

            Me.SeriesColumn = Me.ColumnCount
            Dim colSearchForRow, colSearchForColumn As struSearch
            colSearchForRow.ColumnName = m_strColumnForRow
            colSearchForColumn.ColumnName = m_strColumnForColumn

            ' One of three cases is chosen. With only column grouping, row 1 is fixed and each
            ' column cell is the sum over rows whose column value matches that label.
            If m_strColumnForRow = String.Empty Then
                Me.Row = 1
                For j = 0 To ColumnCount - 1
                    Me.Column = j + 1
                    Dim dValue As Double
                    colSearchForColumn.Value = ColumnArr(j)

                    If Not GetValue(DvAll, dValue, colSearchForColumn, m_strFCColumnForValue) Then
                        Me.m_strLastError = "获取数值的时候出现错误!"
                        Return False
                    Else
                        Me.Data = CType(dValue, String)
                    End If
                Next
            ElseIf m_strColumnForColumn = String.Empty Then
                For i = 0 To RowCount - 1
                    Me.Row = i + 1
                    Dim dValue As Double
                    colSearchForRow.Value = RowArr(i)
                    If Not GetValue(DvAll, dValue, colSearchForRow, m_strFCColumnForValue) Then
                        Me.m_strLastError = "获取数值的时候出现错误!"
                        Return False
                    Else
                        Me.Data = CType(dValue, String)
                    End If
                Next
            Else
                ' Both groupings set: cell (i, j) sums the rows matching both labels. For rows
                ' (R1,A,2), (R1,A,3) and (R2,B,5), R1/A is 5, R1/B is 0, R2/A is 0 and R2/B is 5.
                For i = 0 To RowCount - 1
                    Me.Row = i + 1
                    Dim dValue As Double
                    colSearchForRow.Value = RowArr(i)
                    For j = 0 To ColumnCount - 1
                        Me.Column = j + 1

                        colSearchForColumn.Value = ColumnArr(j)

                        If Not GetValue(DvAll, dValue, colSearchForColumn, colSearchForRow, m_strFCColumnForValue) Then
                            Me.m_strLastError = "获取数值的时候出现错误!"
                            Return False
                        Else
                            Me.Data = CType(dValue, String)
                        End If
                    Next
                Next
            End If

            Return True
        Catch ex As Exception
            m_strLastError = ex.Message
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Collects the distinct values of a column, compared as their ToString text, in the order they
    ''' first appear in the view. A DBNull value becomes an empty string and counts as one label.
    ''' ValueArr stays Nothing for an empty view.
    ''' </summary>
    Private Function GetRowValues(ByVal dvDataSource As DataView, _
                                  ByVal ColumnName As String, _
                                  ByRef ValueArr As String()) As Boolean

        Dim Lenth As Integer = 0
        Dim BeNew As Boolean = False
        Try

            ValueArr = Nothing
            Dim i As Integer
            For i = 0 To dvDataSource.Count - 1
                BeNew = False
                Dim Value As String = dvDataSource(i)(ColumnName).ToString
                If ValueArr Is Nothing Then
                    BeNew = True
                ElseIf Not IsInArr(Value, ValueArr) Then
                    BeNew = True
                End If
                If BeNew = True Then
                    ' The array grows by one slot for each new value, and Lenth always equals the
                    ' number of values stored so far.
                    ReDim Preserve ValueArr(Lenth)
                    ValueArr(Lenth) = Value
                    Lenth = Lenth + 1
                End If
            Next
            Return True
        Catch ex As Exception
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Linear exact string match. Any exception, such as a Nothing array, is treated as not found.
    ''' </summary>
    Private Function IsInArr(ByVal sValue As String, ByVal sArr As String()) As Boolean
        Dim i As Integer
        Try
            For i = 0 To sArr.Length - 1
                If sValue = sArr(i) Then Return True
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sums the value column over rows whose text matches both criteria. Val reads only a leading
    ''' number, so "12abc" adds 12 and non-numeric text adds 0 instead of failing. With no matching
    ''' row the result is 0 and the call still succeeds.
    ''' </summary>
    Private Function GetValue(ByVal dvDataSource As DataView, _
    ByRef dValue As Double, _
    ByVal struColumnForColumn As struSearch, _
    ByVal struColumnForRow As struSearch, _
    ByVal strColumnForValue As String) As Boolean
        Try
            dValue = 0
            Dim i As Integer
            For i = 0 To dvDataSource.Count - 1
                If dvDataSource(i)(struColumnForColumn.ColumnName).ToString = struColumnForColumn.Value AndAlso _
                dvDataSource(i)(struColumnForRow.ColumnName).ToString = struColumnForRow.Value Then
                    dValue += Val(dvDataSource(i)(strColumnForValue).ToString)
                End If
            Next
            Return True
        Catch ex As Exception
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Single-criterion overload, used when only one grouping column is set. It sums the same way
    ''' as the two-criterion version.
    ''' </summary>
    Private Function GetValue(ByVal dvDataSource As DataView, _
ByRef dValue As Double, _
ByVal struColumnForColumn As struSearch, _
                            ByVal strColumnForValue As String) As Boolean
        Try
            dValue = 0
            Dim i As Integer
            For i = 0 To dvDataSource.Count - 1
                If dvDataSource(i)(struColumnForColumn.ColumnName).ToString = struColumnForColumn.Value Then
                    dValue += Val(dvDataSource(i)(strColumnForValue).ToString)
                End If
            Next
            Return True
        Catch ex As Exception
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Swaps the row and column grouping settings and their single-row and single-column labels.
    ''' The sort and the value column are unchanged, and a second call restores the original layout.
    ''' </summary>
    Private Sub ChangeRow2Column()
        Dim strTmp As String = String.Empty
        strTmp = Me.m_strColumnForRow
        Me.m_strColumnForRow = Me.m_strColumnForColumn
        Me.m_strColumnForColumn = strTmp

        strTmp = Me.m_strFCStatOneRowName
        Me.m_strFCStatOneRowName = Me.m_strFCStatOneColumnName
        Me.m_strFCStatOneColumnName = strTmp
    End Sub

    '任意统计使用一下函数，从给定的表中抽取需要的列进行统计
    Private Function intFcChartBySetColumns(ByVal DataSource As Data.DataView, _
                                            ByVal FcColumns() As StruColumn, _
                                            ByVal FcRowsColumn As String, _
                                            Optional ByVal FcRowName As String = "") As Boolean
        Try
            If DataSource Is Nothing OrElse DataSource.Count = 0 Then
                m_strLastError = "数据源不能是空!"
                Return False
            End If
            If FcColumns Is Nothing OrElse FcColumns.Length = 0 Then
                m_strLastError = "需要显示的列不能为空!"
                Return False
            End If
            If FcRowsColumn = String.Empty AndAlso FcRowName = String.Empty Then
                m_strLastError = "需要显示的行不能为空!"
                Return False
            End If

            Dim intI As Integer
            Dim intJ As Integer

            ' Without a row-label column the chart has one row, so only the first row of the view
            ' is plotted, under FcRowName.
            If FcRowsColumn = String.Empty Then
                Me.RowCount = 1
                Me.Row = 1
                Me.RowLabel = FcRowName
            Else
                If Not DataSource.Table.Columns.Contains(FcRowsColumn) Then
                    m_strLastError = String.Format("需要显示的行对应的列名不属于数据源!列名:'{0}'。", FcRowsColumn)
                    Return False
                End If
                Me.RowCount = DataSource.Count
                For intI = 0 To DataSource.Count - 1
                    Me.Row = intI + 1
                    ' A DBNull label cannot be converted to String; the exception is caught below
                    ' and reported through LastError.
                    Me.RowLabel = CType(DataSource.Item(intI).Item(FcRowsColumn), String)
                Next
            End If

            Me.ColumnCount = FcColumns.Length
            For intI = 0 To ColumnCount - 1
                ' Columns are checked while labelling, so a missing column is reported after the
                ' earlier columns have already been labelled.
                If Not DataSource.Table.Columns.Contains(FcColumns(intI).ValueName) Then
                    m_strLastError = String.Format("需要显示的列对应的列名不属于数据源!列名:'{0}'。", FcColumns(intI).ValueName)
                    Return False
                End If
                Me.Column = intI + 1
                Me.ColumnLabel = FcColumns(intI).DisplayName
            Next

            For intI = 0 To Me.RowCount - 1
                Me.Row = intI + 1
                For intJ = 0 To Me.ColumnCount - 1
                    Me.Column = intJ + 1
                    Dim strValue As String = _
                    CType(DataSource.Item(intI).Item(FcColumns(intJ).ValueName), String)
                    ' The first non-numeric cell stops the fill and leaves the chart partly
                    ' populated.
                    If IsNumeric(strValue) = False Then
                        m_strLastError = String.Format("项中存在非数值的值,所在列:'{0}'。", FcColumns(intJ).ValueName)
                        Return False
                    Else
                        Me.Data = strValue
                    End If
                Next
            Next
            Me.SeriesColumn = ColumnCount
            Return True
        Catch ex As Exception
            m_strLastError = ex.Message
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return False
        End Try
    End Function
#End Region

#Region "专属结构"
    ''' <summary>
    ''' A column name and the text value it must equal; used as a filter criterion by GetValue.
    ''' </summary>
    Private Structure struSearch
        Dim ColumnName As String
        Dim Value As String
    End Structure

    ''' <summary>
    ''' DisplayName becomes the chart column label and ValueName names the source column in the
    ''' view.
    ''' </summary>
    Public Structure StruColumn
        Dim DisplayName, ValueName As String
    End Structure
#End Region

#Region "统计公开函数"
    ''' <summary>
    ''' Reads the chart's current labels and data, not the DataView, into a table with one data row
    ''' of string columns. The RowCount = 1 test comes first, so a 1x1 chart is keyed by its column
    ''' label. Duplicate labels make Columns.Add throw, which ends in a Nothing result.
    ''' </summary>
    Private Function GetStatResultDataTable(ByVal IsNeedPersent As Boolean) As DataTable
        Try
            Dim dtResult As New DataTable
            Dim dr0 As DataRow
            If RowCount = 0 AndAlso ColumnCount = 0 Then
                m_strLastError = "行和列不能同时为0!"
                Return Nothing
            ElseIf RowCount = 1 Then
                Row = 1
                Dim intColumn As Integer
                For intColumn = 0 To Me.ColumnCount - 1
                    Column = intColumn + 1
                    dtResult.Columns.Add(ColumnLabel, GetType(String))
                Next
                dr0 = dtResult.NewRow
                For intColumn = 0 To Me.ColumnCount - 1
                    Column = intColumn + 1
                    dr0(ColumnLabel) = Me.Data
                Next
            ElseIf ColumnCount = 1 Then
                Column = 1
                Dim intRow As Integer
                For intRow = 0 To Me.RowCount - 1
                    Row = intRow + 1
                    dtResult.Columns.Add(RowLabel, GetType(String))
                Next

                dr0 = dtResult.NewRow
                For intRow = 0 To Me.RowCount - 1
                    Row = intRow + 1
                    dr0(RowLabel) = Me.Data
                Next
            Else
                ' For a full grid, each row label gets the sum across its chart columns. A row
                ' holding 2 and 3 yields 5.
                Dim intRow As Integer
                For intRow = 0 To Me.RowCount - 1
                    Row = intRow + 1
                    dtResult.Columns.Add(RowLabel, GetType(String))
                Next

                dr0 = dtResult.NewRow
                For intRow = 0 To Me.RowCount - 1
                    Row = intRow + 1
                    Dim intColumn As Integer
                    Dim dTotal As Double = 0
                    For intColumn = 0 To Me.ColumnCount - 1
                        Column = intColumn + 1
                        Try
                            ' Val returns 0 for non-numeric text, and any conversion error is
                            ' ignored so that one bad cell does not stop the total.
                            dTotal += Val(Me.Data)
                        Catch ex As Exception
                        End Try
                    Next
                    dr0(RowLabel) = dTotal
                Next
            End If
            dtResult.Rows.Add(dr0)
            ' Each value is shown as its share of the row's total, rounded to two decimals: 30 and
            ' 10 give "75%" and "25%". A zero total yields "0%" everywhere and avoids division by
            ' zero.
            If IsNeedPersent = True Then
                Dim drPersent As DataRow = dtResult.NewRow
                Dim dTotal As Double = 0
                Dim intColumnInTheTable As Integer
                For intColumnInTheTable = 0 To dtResult.Columns.Count - 1
                    dTotal += Val(dtResult.Rows(0)(intColumnInTheTable))
                Next
                If dTotal <> 0 Then
                    For intColumnInTheTable = 0 To dtResult.Columns.Count - 1
                        Dim dPersent As Double = Val(dtResult.Rows(0)(intColumnInTheTable)) / dTotal * 100D
                        dPersent = Math.Round(dPersent, 2)
                        drPersent(intColumnInTheTable) = dPersent.ToString & "%"
                    Next
                Else
                    For intColumnInTheTable = 0 To dtResult.Columns.Count - 1
                        drPersent(intColumnInTheTable) = "0%"
                    Next
                End If
                dtResult.Rows.Add(drPersent)
            End If
            Return dtResult
        Catch ex As Exception
            m_strLastError = ex.Message
            Dim strLogs As String
            strLogs = ex.ToString
            OutputLog(strLogs, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the chart with the current property settings.
    ''' </summary>
    Public Function FCChatBeLoadData() As Boolean
        Return Me.FCBeLoadData
    End Function

    '将Rows和Columns互换并且统计
    Public Function ChangeRowToColumn() As Boolean
        Me.ChangeRow2Column()
        Return Me.FCBeLoadData
    End Function

    ''' <summary>
    ''' Must follow a successful load, since it reads the chart's current contents.
    ''' </summary>
    Public Function FCGetStatResultDataTable(ByVal IsNeedPersent As Boolean) As DataTable
        Return Me.GetStatResultDataTable(IsNeedPersent)
    End Function

    '任意统计道理相同，
    '从给定的表中抽取需要的列，
    '将抽取的列放置于图表中，
    '如果是任意计算，那么行标题只能有一个固定显示的行，
    '列标题可以是抽取的列，
    '如果不是任意计算，列表标题可以是列表名称,行标题可以是抽取的列
    '参数：
    'DataSource：抽取的源
    'FcColumns：需要抽取的的列的数组
    'FcRowsColumn：行标题抽取的列
    'FcRowName：如果不是任意计算，那么此参数为必须，表示图表中行标题的显示的名称
    Public Function IntFcChatDataBySetColumns(ByVal DataSource As Data.DataView, _
     ByVal FcColumns() As StruColumn, _
     ByVal FcRowsColumn As String, _
     Optional ByVal FcRowName As String = "") As Boolean
        Return Me.intFcChartBySetColumns(DataSource, FcColumns, FcRowsColumn, FcRowName)
    End Function
#End Region



End Class
#End Region


#Region "清空"
''' <summary>
''' CheckBox whose state is read and written as a string.
''' </summary>
Public Class FCCheckBox
    Inherits System.Windows.Forms.CheckBox
    Public Property CheckedValue() As String
        Get
            Return CType(IIf(Me.Checked, "1", "0"), String)
        End Get
        Set(ByVal Value As String)
            ' Only the exact string "1" checks the box; any other value, including Nothing, clears
            ' it.
            If Value = "1" Then
                Me.Checked = True
            Else
                Me.Checked = False
            End If
        End Set
    End Property
End Class
#End Region
