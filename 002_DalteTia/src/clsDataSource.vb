''' <summary>
''' 这个类主要用来存储数据和操作数据源的函数
''' </summary>
Public Class clsDataSource
    ''' <summary>
    ''' Shared across every caller, so it holds the message from the most recent failure of any
    ''' method that sets it. No code here clears it after a success, so a stale message can remain
    ''' after later calls that work.
    ''' </summary>
    Private Shared m_strLastError As String
    ''' <summary>
    ''' Only CompareDataSet writes this. It keeps its previous text when CompareDataSet returns
    ''' early for a null input or a DataSet with no changes.
    ''' </summary>
    Private Shared m_strDsCompareResult As String
    ''' <summary>
    ''' Each alias shares the number of its base member. Because of that, Select Case in
    ''' GetDesDataSrc treats, for example, 数据表 exactly like DataTable.
    ''' </summary>
    Public Enum 数据源
        DataSet = 0
        DataTable = 1
        DataView = 2
        数据集 = DataSet
        DataSet_ = DataSet
        数据表 = DataTable
        dv = DataView
        只读 = DataView
    End Enum
    ''' <summary>
    ''' The aliases carry the same values as 上移 and 下移, so MoveRow and MoveRowEdit handle them the
    ''' same way.
    ''' </summary>
    Public Enum 移动方向
        上移 = 0
        下移 = 1
        向上移 = 上移
        向下移 = 下移
    End Enum
    ''' <summary>
    ''' SetXHToDS handles all three base values. SetColValue only has cases for 最大编号开始 and 重新设置, so
    ''' 编码表代码值 leaves the column untouched there. 有序 and 顺序编号 equal 重新设置.
    ''' </summary>
    Public Enum 编号设置方式
        最大编号开始 = 0
        重新设置 = 1
        编码表代码值 = 2
        有序 = 重新设置
        顺序编号 = 重新设置
    End Enum
    ''' <summary>
    ''' MC and DM are the column names of every code table built in the region below, and
    ''' AddAllToBMB writes to them.
    ''' </summary>
    Public Const MC As String = "MC"
    Public Const DM As String = "DM"
    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    Public Shared ReadOnly Property DsCompareResult() As String
        Get
            Return m_strDsCompareResult
        End Get
    End Property
    ''' <summary>
    ''' Returns a new, empty table with the same column names and data types as dtAffect, in the
    ''' same order. It copies no rows, keys, constraints or defaults. A null input is logged and
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function GetDTChg(ByVal dtAffect As DataTable) As DataTable
        Dim ColArr() As DataColumn
        Dim dtChg As DataTable
        If dtAffect Is Nothing Then
            OutputLog("要操作的数据源为空!", Nothing)
            Return Nothing

        End If
        With dtAffect
            ' The primary key array is saved, cleared for the copy loop, and put back at the end,
            ' so dtAffect leaves with the key it came in with.
            ColArr = .PrimaryKey
            .PrimaryKey = Nothing

            dtChg = New DataTable
            For i As Integer = 0 To .Columns.Count - 1
                dtChg.Columns.Add(.Columns(i).ColumnName, .Columns(i).DataType)
            Next
            .PrimaryKey = ColArr
        End With
        Return dtChg
    End Function
    ''' <summary>
    ''' 移动行，从索引1到索引2
    ''' </summary>
    ''' <param name="index">移动的行的索引</param>
    ''' <param name="dvAffect">进行操作的DataView</param>
    ''' <param name="flag">移动方向</param> 
    ''' <returns>移动后所处的索引</returns>
    Public Shared Function MoveRow(ByVal index As Integer, ByRef dvAffect As DataView, ByVal flag As 移动方向) As Integer
        ' Swaps the values of two neighbouring view rows instead of moving DataRow objects. Each
        ' DataRow keeps its place in the table and its identity, and only the contents change. For
        ' an Unchanged row the assignment makes its RowState Modified.
        Dim dtImag As DataTable = dvAffect.Table
        ' AllowEdit is saved here and restored on both return paths, so the view's editing setting
        ' is the same after the call as before.
        Dim bAlloEdit As Boolean = dvAffect.AllowEdit
        dvAffect.AllowEdit = True
        Dim intOrig As Integer = index
        Dim intOpp As Integer = 0
        Select Case flag
            Case 移动方向.上移
                intOpp = intOrig - 1


            Case 移动方向.下移
                intOpp = intOrig + 1


        End Select
        ' Moving up from position 0 gives -1, and moving down from the last position gives Count.
        ' Both return the original index with nothing changed. Example: Count 5, index 4, 下移 gives
        ' intOpp 5, which equals Count, so 4 is returned.
        If intOpp < 0 OrElse intOpp = dvAffect.Count Then
            dvAffect.AllowEdit = bAlloEdit
            Return intOrig
        End If
        Dim values() As Object
        With dvAffect
            ' The first row's values are held in a separate array before being overwritten, so the
            ' second assignment still has them.
            values = .Item(intOrig).Row.ItemArray
            .Item(intOrig).Row.ItemArray = .Item(intOpp).Row.ItemArray
            .Item(intOpp).Row.ItemArray = values
        End With
        dvAffect.AllowEdit = bAlloEdit
        Return intOpp
    End Function
    ''' <summary>
    ''' 使用先删除再插入的方式移动记录
    ''' </summary>
    ''' <param name="index">要移动的索引</param>
    ''' <param name="dvAffect">要操作的DataView</param>
    ''' <param name="flag">移动方向</param>
    ''' <returns>移动之后的索引</returns>
    Public Shared Function MoveRowEdit(ByVal index As Integer, ByRef dvAffect As DataView, ByVal flag As 移动方向) As Integer

        Dim dtImag As DataTable = dvAffect.Table
        Dim intOrig As Integer = dtImag.Rows.IndexOf(dvAffect.Item(index).Row)
        Dim intOpp As Integer = 0
        Select Case flag
            Case 移动方向.上移
                intOpp = index - 1


            Case 移动方向.下移
                intOpp = index + 1


        End Select
        ' No neighbour exists above the first view row or below the last one, so the row is left
        ' in place.
        If intOpp < 0 OrElse intOpp >= dvAffect.Count Then Return intOrig
        intOpp = dtImag.Rows.IndexOf(dvAffect.Item(intOpp).Row)
        Dim dr As DataRow
        dr = dtImag.NewRow
        With dtImag
            ' The earlier row's values are copied before Delete, because the current values of a
            ' row in the Deleted state can no longer be read.
            dr.ItemArray = CType(dtImag.Rows(Math.Min(intOpp, intOrig)).ItemArray.Clone, Object())
            ' The state must be read before Delete. Deleting an Added row removes it at once,
            ' while deleting any other row only marks it Deleted and leaves it in Rows.
            Dim bAdded As Boolean = (dtImag.Rows(Math.Min(intOpp, intOrig)).RowState = DataRowState.Added)
            dtImag.Rows(Math.Min(intOpp, intOrig)).Delete()
            ' Example with the earlier row at 2 and the later at 3. If the earlier row was not
            ' Added, it stays in Rows as Deleted, so the copy goes in at 4, just after row 3, and
            ' AcceptChanges then drops the deleted row, leaving the copy at 3. If it was Added, it
            ' is already gone and row 3 has shifted to 2, so the copy goes in at 3.
            dtImag.Rows.InsertAt(dr, Math.Max(intOpp, intOrig) + If(bAdded, 0, 1))
        End With
        ' AcceptChanges commits every pending change in the whole table, not just this move.
        ' Afterwards all rows are Unchanged and any rows deleted earlier are removed for good.
        dtImag.AcceptChanges()
        Return intOpp
    End Function
    ''' <summary>
    ''' 在DataTable的特定位置插入一个空行
    ''' </summary>
    ''' <param name="index">索引</param>
    ''' <param name="dtAffect">DataTable</param>
    ''' <returns>返回索引值</returns>
    Public Shared Function InsertRow(ByVal index As Integer, ByRef dtAffect As DataTable) As Integer
        ' InsertAt puts a blank row, in the Added state, at the given position in Rows. A position
        ' past the end appends the row, but the index passed in is still returned.
        dtAffect.Rows.InsertAt(dtAffect.NewRow, index)
        Return index
    End Function
    ''' <summary>
    ''' Converts between DataSet, DataTable and DataView. From a DataSet only the first table is
    ''' used, and a DataSet with no tables gives Nothing. A DataTable or DataView turned into a
    ''' DataSet gets a copy of the table. Asking for a DataTable or DataView where the object
    ''' already holds one returns the object itself. Any other object type gives Nothing.
    ''' </summary>
    Public Shared Function GetDesDataSrc(ByVal objSrc As Object, ByVal srcType As 数据源) As Object

        If objSrc Is Nothing Then
            OutputLog("要转换的数据源为空!", Nothing)
            Return Nothing
        End If
        If TypeOf objSrc Is DataSet Then
            Dim ds As DataSet = CType(objSrc, DataSet)
            Select Case srcType
                Case 数据源.DataSet
                    Return objSrc
                Case 数据源.DataTable
                    If ds.Tables.Count > 0 Then
                        Return ds.Tables(0)
                    Else
                        Return Nothing
                    End If
                Case 数据源.DataView
                    If ds.Tables.Count > 0 Then
                        Return ds.Tables(0).DefaultView
                    Else
                        Return Nothing
                    End If
                Case Else
                    Return Nothing
            End Select
        End If
        '*****************************************************************
        If TypeOf objSrc Is DataTable Then
            Dim dt As DataTable = CType(objSrc, DataTable)
            Select Case srcType
                Case 数据源.DataSet
                    Dim ds As New DataSet
                    ' A copy is added because a DataTable that already belongs to a DataSet cannot
                    ' be added to a second one. A table with no DataSet is copied too, so the
                    ' caller's table never becomes owned by the new set.
                    ds.Tables.Add(dt.Copy)
                    Return ds
                Case 数据源.DataTable
                    Return objSrc
                Case 数据源.DataView
                    Return dt.DefaultView
                Case Else
                    Return Nothing
            End Select
        End If
        '*****************************************************************
        If TypeOf objSrc Is DataView Then
            Dim dv As DataView = CType(objSrc, DataView)
            Select Case srcType
                Case 数据源.DataSet
                    Dim ds As New DataSet
                    '因为这时候的Table内的行就是dv显示的数据，可以直接只复制前者'
                    ds.Tables.Add(dv.Table.Copy)
                    Return ds
                Case 数据源.DataTable
                    '只有DataView是设置了行的过滤才能显示DataTable中的内容(详见MSDN)，所以直接返回DT'
                    Return dv.Table
                Case 数据源.DataView
                    Return objSrc
            End Select
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the largest value by sorting the view descending on the column, reading the first row,
    ''' and putting back the view's original Sort string. Only rows the view currently shows count,
    ''' so its RowFilter and RowStateFilter apply. An empty view gives DBNull.Value.
    ''' </summary>
    Public Shared Function GetColMaxVal(ByRef dv As DataView, ByVal strColName As String) As Object
        With dv
            If .Count < 1 Then Return DBNull.Value
            Dim str As String = .Sort
            ' Changing Sort re-sorts the view, and changing it back re-sorts it again. Any control
            ' bound to this view sees both changes.
            .Sort = strColName & " DESC"
            Dim objMax As Object = .Item(0).Row(strColName)
            .Sort = str
            Return objMax
        End With
    End Function
    ''' <summary>
    ''' Goes through the table's DefaultView, so a RowFilter set on that view limits which rows are
    ''' considered.
    ''' </summary>
    Public Shared Function GetColMaxVal(ByRef dt As DataTable, ByVal strColName As String) As Object
        Return GetColMaxVal(dt.DefaultView, strColName)
    End Function
    Public Shared Function GetColTotalVal(ByRef dt As DataTable, ByVal strColName As String) As Object
        Try
            Dim objTotalVal As Object = 0
            Dim dr As DataRow
            ' Deleted rows have to be skipped because reading the current value of a deleted row
            ' throws.
            For Each dr In dt.Rows
                ' Deleted rows are skipped. A missing column throws, which falls into the
                ' catch, so the whole total comes back as 0.
                If dr.RowState = DataRowState.Deleted Then Continue For
                ' Each cell goes through CommonFun.Obj2Dbl before being added. The running total
                ' is an Object that starts at Integer 0 and is summed with late binding.
                objTotalVal += CommonFun.Obj2Dbl(dr(strColName))
            Next
            Return objTotalVal
        Catch ex As Exception
            OutputLog(ex, Nothing)
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Sums the given rows with no RowState check. A deleted row in the array, a missing column or
    ''' a null array raises inside the Try, and the result is then 0. An empty array also gives 0.
    ''' </summary>
    Public Shared Function GetColTotalVal(ByRef drs() As DataRow, ByVal strColName As String) As Object
        Try
            Dim objTotalVal As Object = 0
            For i As Integer = 0 To drs.Length - 1
                objTotalVal += CommonFun.Obj2Dbl(drs(i)(strColName))
            Next
            Return objTotalVal
        Catch ex As Exception
            OutputLog(ex, Nothing)
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Fills the numbering column strColName of dt in one of three modes. Rows are visited in
    ''' dt.Rows order, not in any view's sort order.
    ''' </summary>
    Public Shared Sub SetXHToDS(ByRef dt As DataTable, ByVal strColName As String, ByVal iSZFS As 编号设置方式, Optional ByVal iWS As Integer = -1)
        Dim iMaxXH As Integer
        Dim strXH As String
        Dim iXH As Integer
        Dim dr As DataRow
        Select Case iSZFS
            ' Only Added and Modified rows whose cell is DBNull get a number, counting up from the
            ' current maximum plus one. Example: the largest existing value is 7 and two new rows
            ' are empty, so they receive 8 and 9.
            Case 编号设置方式.最大编号开始
                iMaxXH = CommonFun.Obj2Number(GetColMaxVal(dt, strColName)) + 1
                For Each dr In dt.Rows
                    If dr.RowState = DataRowState.Deleted OrElse dr.RowState = DataRowState.Unchanged Then Continue For
                    If IsDBNull(dr(strColName)) Then
                        dr(strColName) = iMaxXH
                        iMaxXH = iMaxXH + 1
                    End If
                Next
            ' Every non-deleted row is renumbered 1, 2, 3… in table order whatever its state, so
            ' Unchanged rows whose number differs become Modified.
            Case 编号设置方式.重新设置
                iXH = 1
                For Each dr In dt.Rows
                    If dr.RowState = DataRowState.Deleted Then Continue For
                    '给key类型赋值会出现异常,不是null时候不赋值会出现排序错误,这里需重新统一赋值
                    dr(strColName) = iXH
                    iXH = iXH + 1
                Next
            ' Same selection as 最大编号开始, but the number is written as text.
            Case 编号设置方式.编码表代码值
                iMaxXH = CommonFun.Obj2Number(GetColMaxVal(dt, strColName)) + 1
                For Each dr In dt.Rows
                    If dr.RowState = DataRowState.Deleted OrElse dr.RowState = DataRowState.Unchanged Then Continue For
                    If IsDBNull(dr(strColName)) Then
                        If iWS = -1 Then
                            strXH = iMaxXH.ToString
                        Else
                            ' With iWS = 3 and a next number of 8, PadLeft gives "008". A number
                            ' already at least iWS digits long is left as is. iWS = -1 means no
                            ' padding.
                            strXH = iMaxXH.ToString.PadLeft(iWS, "0"c)
                        End If
                        dr(strColName) = strXH
                        iMaxXH = iMaxXH + 1
                    End If
                Next
        End Select
    End Sub
    ''判断DataSet是否为空(dt.rows.count = 0也表示为空)
    Public Shared Function IsDsEmpty(ByRef dt As DataTable) As Boolean
        Dim iCount As Integer
        Dim drs() As DataRow

        With dt
            ' Rows.Count includes rows in the Deleted state. The table counts as empty when it has
            ' no rows, or when the Select over DataViewRowState.Deleted returns as many rows as it
            ' holds. Example: 3 rows with all 3 deleted gives True, while 3 rows with 1 deleted
            ' gives False.
            iCount = .Rows.Count
            If iCount < 1 Then Return True
            drs = .Select(String.Empty, String.Empty, DataViewRowState.Deleted)
            If drs.Length = iCount Then Return True
        End With

        Return False
    End Function
    ''' <summary>
    ''' Wraps the single name and value in one-element arrays. The call resolves to the DataTable
    ''' overload below, which works on dt.DefaultView.
    ''' </summary>
    Public Shared Sub SetColValue(ByRef dt As DataTable, ByVal strColName As String, ByVal objColVal As Object)
        SetColValue(dt, New String() {strColName}, New Object() {objColVal})
    End Sub
    ''' <summary>
    ''' 设置DataView中某列或几列的值
    ''' </summary>
    ''' <param name="dv">DataView</param>
    ''' <param name="strColNames">列名数组</param>
    ''' <param name="objColVals">列值数组,如果值是数字型:0-自动设置为最大顺序+1,1-自动顺序增加1,默认从索引0开始</param>
    ''' <param name="bUnChgModi">是否修改DataRowState为Unchanged的行</param>
    Public Shared Sub SetColValue(ByRef dv As DataView, ByVal strColNames() As String, ByVal objColVals() As Object, Optional ByVal bUnChgModi As Boolean = True)
        ' For each position i, objColVals(i) is matched to strColNames(i), so objColVals needs at
        ' least as many items as strColNames. Numbering only happens when the value is boxed as
        ' 编号设置方式. A plain Integer 0 or 1 is written into the cell literally. Rows are visited in
        ' the view's order and are limited by its filter.
        Dim iMaxXH As Integer = -1
        Dim iXH As Integer
        Dim dr As DataRow
        Dim drv As DataRowView
        Dim i As Integer
        For i = 0 To strColNames.Length - 1
            iXH = 1
            iMaxXH = -1
            If TypeOf objColVals(i) Is 编号设置方式 Then

                For Each drv In dv
                    dr = drv.Row
                    If dr.RowState = DataRowState.Deleted Then Continue For
                    Select Case CType(objColVals(i), 编号设置方式)
                        Case 编号设置方式.最大编号开始
                            ' The maximum is read once per column, on the first non-deleted row,
                            ' and then counted up. Unlike SetXHToDS, Unchanged rows are not
                            ' skipped here, so any visible row with a DBNull cell gets a number.
                            If iMaxXH = -1 Then
                                iMaxXH = CommonFun.Obj2Number(GetColMaxVal(dv, strColNames(i))) + 1
                            End If
                            If IsDBNull(dr(strColNames(i))) Then
                                dr(strColNames(i)) = iMaxXH
                                iMaxXH = iMaxXH + 1
                            End If
                        ' The renumbering follows the view's sort order, so the same table can get
                        ' different numbers here than from SetXHToDS.
                        Case 编号设置方式.重新设置
                            dr(strColNames(i)) = iXH
                            iXH = iXH + 1
                    End Select
                Next
            Else
                For Each drv In dv
                    dr = drv.Row
                    If dr.RowState = DataRowState.Deleted Then Continue For
                    ' bUnChgModi only affects plain values. When it is False, Unchanged rows keep
                    ' their cell, and Added and Modified rows are written.
                    If bUnChgModi Then
                        dr(strColNames(i)) = objColVals(i)
                    ElseIf dr.RowState <> DataRowState.Unchanged Then
                        dr(strColNames(i)) = objColVals(i)
                    End If
                Next
            End If

        Next
    End Sub

    ''' <summary>
    ''' 设置DataTable中某列或几列的值
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    ''' <param name="strColNames">列名数组</param>
    ''' <param name="objColVals">列值数组,如果值是数字型:0-自动设置为最大顺序+1,1-自动顺序增加1,默认从索引0开始</param>
    ''' <param name="bUnChgModi">是否修改DataRowState为Unchanged的行</param>
    Public Shared Sub SetColValue(ByRef dt As DataTable, ByVal strColNames() As String, ByVal objColVals() As Object, Optional ByVal bUnChgModi As Boolean = True)
        SetColValue(dt.DefaultView, strColNames, objColVals, bUnChgModi)
    End Sub
    ''' <summary>
    ''' 根据行状态删除一个数据表里面的部份行
    ''' </summary>
    ''' <param name="dt">数据表</param>
    ''' <param name="RowState">行状态方式</param>
    ''' <param name="bAcceptChg">是否提交更改</param>
    Public Shared Sub DeleteStateRow(ByRef dt As DataTable, ByVal RowState As DataRowState, Optional ByVal bAcceptChg As Boolean = False)
        ' The DataRowState value is cast to DataViewRowState. Unchanged, Added, Deleted and
        ' Modified have the same numbers as the view states Unchanged, Added, Deleted and
        ' ModifiedCurrent, so Select returns rows in that state.
        Dim drs() As DataRow
        Dim i As Integer
        drs = dt.Select(String.Empty, String.Empty, CType(RowState, DataViewRowState))
        ' Select returns an array, so deleting while looping does not disturb the loop. Added rows
        ' disappear at once, and other rows are marked Deleted.
        For i = 0 To drs.Length - 1
            drs(i).Delete()
        Next
        ' With bAcceptChg, deleted rows are removed for good, and every other pending change in
        ' the table is also committed.
        If bAcceptChg Then dt.AcceptChanges()
    End Sub
    ''' <summary>
    ''' 删除DataTable中满足Filter条件的行
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    ''' <param name="strFilter">过滤方式</param>
    ''' <param name="bAcceptChg">是否提交</param>
    Public Shared Sub DeleteFilterRow(ByRef dt As DataTable, ByVal strFilter As String, ByVal bAcceptChg As Boolean)
        ' Select with only a filter looks at current rows, so rows already Deleted are not picked
        ' again. An empty filter selects every current row.
        Dim drs() As DataRow
        Dim i As Integer
        drs = dt.Select(strFilter)
        For i = 0 To drs.Length - 1
            drs(i).Delete()
        Next
        If bAcceptChg Then dt.AcceptChanges()
    End Sub
    ''' <summary>
    ''' 删除DataSet中满足Filter条件的行
    ''' </summary>
    ''' <param name="ds">DataSet</param>
    ''' <param name="strFilter">过滤方式</param>
    ''' <param name="bAcceptChg">是否提交</param>
    Public Shared Sub DeleteFilterRow(ByRef ds As DataSet, ByVal strFilter As String, ByVal bAcceptChg As Boolean)
        ' The same filter is applied to every table in turn. If the expression names a column one
        ' table lacks, Select throws at that table, and the tables already processed keep their
        ' deletions.
        Dim dt As DataTable
        For Each dt In ds.Tables
            DeleteFilterRow(dt, strFilter, bAcceptChg)
        Next
    End Sub
    ''' <summary>
    ''' 删除DataTable中不满足Filter条件的行
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    ''' <param name="strFilter">过滤方式</param>
    ''' <param name="bAcceptChg">是否提交</param>
    Public Shared Sub KeepFilterRow(ByRef dt As DataTable, ByVal strFilter As String, ByVal bAcceptChg As Boolean)
        ' One flag is kept per position in dt.Rows, including deleted positions, and it is set
        ' when that exact DataRow object is among the matches.
        Dim bKeep As Boolean()
        Dim i As Integer
        Dim j As Integer
        Dim drsKeep() As DataRow
        ' drsKeep holds the rows to keep. Every row not matched by identity is deleted, and
        ' the cost grows with rows times matches.
        drsKeep = dt.Select(strFilter)
        ReDim bKeep(dt.Rows.Count - 1)
        For j = 0 To bKeep.Length - 1
            bKeep(j) = False
        Next
        For Each dr As DataRow In drsKeep
            For i = 0 To dt.Rows.Count - 1
                If dr Is dt.Rows(i) Then
                    bKeep(i) = True
                End If
            Next
        Next
        ' The loop runs from the last position down, because deleting an Added row removes it and
        ' shifts every later position. Walking backwards keeps the remaining flags lined up with
        ' their rows. Rows already Deleted are left alone.
        For i = dt.Rows.Count - 1 To 0 Step -1
            If Not bKeep(i) AndAlso dt.Rows(i).RowState <> DataRowState.Deleted Then dt.Rows(i).Delete()
        Next
        If bAcceptChg Then dt.AcceptChanges()
    End Sub
    ''' <summary>
    ''' 删除DataSet中不满足Filter条件的行
    ''' </summary>
    ''' <param name="ds">DataSet</param>
    ''' <param name="strFilter">过滤方式</param>
    ''' <param name="bAcceptChg">是否提交</param>
    Public Shared Sub KeepFilterRow(ByRef ds As DataSet, ByVal strFilter As String, ByVal bAcceptChg As Boolean)
        ' Keeps only the rows that match in every table, using the same filter for each. A column
        ' missing from any table makes Select throw at that table.
        Dim dt As DataTable
        For Each dt In ds.Tables
            KeepFilterRow(dt, strFilter, bAcceptChg)
        Next
    End Sub
    ''' <summary>
    ''' 判断DataTable里是否存在满足strFilter的行
    ''' </summary>
    ''' <param name="dt">datatable</param>
    ''' <param name="strFilter">过滤方式</param>
    ''' <returns>true 存在, false 不存在</returns>
    Public Shared Function IsRecExsits(ByRef dt As DataTable, ByVal strFilter As String) As Boolean
        ' Only current rows are searched, so rows in the Deleted state never count as a match.
        Dim drs() As DataRow
        drs = dt.Select(strFilter)
        If drs.Length > 0 Then Return True
        Return False
    End Function
    Public Shared Function IsTableHasCol(ByRef dt As DataTable, ByVal strCol As String) As Boolean
        Return dt.Columns.Contains(strCol)
    End Function
    ''' <summary>
    ''' Checks the columns of the table that owns the row.
    ''' </summary>
    Public Shared Function IsTableHasCol(ByRef dr As DataRow, ByVal strCol As String) As Boolean
        Return dr.Table.Columns.Contains(strCol)
    End Function

    ''' <summary>
    ''' Moves the matching rows out of dtSource into a new table with the same schema. ImportRow
    ''' copies each row with its values and RowState. Rows.Remove then takes the row out of the
    ''' source completely, rather than marking it Deleted, so the source has no pending delete for
    ''' it. The caller's table is changed even though it is passed ByVal.
    ''' </summary>
    Public Shared Function GetDtFromDtCondtion(ByVal dtSource As DataTable, ByVal sCondition As String) As DataTable
        Dim aRows() As DataRow = dtSource.Select(sCondition)
        Dim dtDestination As DataTable = dtSource.Clone
        ' BeginLoadData on both tables turns off notifications, index upkeep and constraint checks
        ' until EndLoadData, which turns them back on.
        dtDestination.BeginLoadData()
        dtSource.BeginLoadData()

        For Each aRow As DataRow In aRows
            dtDestination.ImportRow(aRow)
            dtSource.Rows.Remove(aRow)
        Next
        dtDestination.EndLoadData()
        dtSource.EndLoadData()
        Return dtDestination
    End Function


    ''' <summary>
    ''' Each row of sFields is one mapping: sFields(i, 0) names the source column and sFields(i, 1)
    ''' names the destination column. Example: {{"A", "B"}} copies the source's A into the
    ''' destination's B.
    ''' </summary>
    Public Shared Sub CopyRow(ByRef aDestRow As DataRow, ByVal aSourceRow As DataRow, ByVal sFields(,) As String)

        With aDestRow

            For i As Integer = 0 To sFields.GetLength(0) - 1

                .Item(sFields(i, 1)) = aSourceRow(sFields(i, 0))

            Next

        End With

    End Sub

    ''' <summary>
    ''' Returns the field from the first matching row, which can be DBNull when that cell is empty,
    ''' and String.Empty when no row matches.
    ''' </summary>
    Public Shared Function GetFirstRowValue(ByVal aDataTable As DataTable, ByVal sCondition As String, ByVal sField As String) As Object
        Dim aRows() As DataRow

        aRows = aDataTable.Select(sCondition)

        If aRows.Length > 0 Then
            Return aRows(0).Item(sField)
        Else
            Return String.Empty
        End If

    End Function
    ''根据查询条件返回第一行
    Public Shared Function GetFirstRow(ByVal dt As DataTable, ByVal strFilter As String) As DataRow

        Dim drs() As DataRow = Nothing

        ' When no row matches, Select gives an empty array, and the function returns Nothing.
        drs = dt.Select(strFilter)
        If drs Is Nothing OrElse drs.Length <= 0 Then
            Return Nothing
        Else
            Return drs(0)
        End If

    End Function
    ''' <summary>
    ''' Replaces the row with a copy added at the end of the table. The copy's RowState is Added,
    ''' and the original is removed outright rather than marked Deleted. The DataRow passed in is
    ''' detached afterwards, and the copy is not returned.
    ''' </summary>
    Public Shared Sub SetRowAdded(ByVal dr As DataRow)
        Dim dt As DataTable = dr.Table
        Dim drNew As DataRow = dt.NewRow()

        drNew.ItemArray = CType(dr.ItemArray.Clone, Object())
        ' The original is removed before the copy is added because the copy has the same key
        ' values, and adding it first would break a unique primary key.
        dt.Rows.Remove(dr)
        dt.Rows.Add(drNew)

    End Sub
    ''' <summary>
    ''' Writes the first column's value back to itself. Assigning through the row's indexer makes an
    ''' Unchanged row Modified even though no value differs.
    ''' </summary>
    Public Shared Sub SetRowChanged(ByVal dr As DataRow)
        Dim objPK As Object = dr.Item(0)

        dr.Item(0) = objPK
    End Sub
    ''' <summary>
    ''' 根据过滤条件更新DataTable中的某些行的某些列的值
    ''' </summary>
    ''' <param name="dt">被更新的DataTable</param>
    ''' <param name="strFilter">过滤条件</param>
    ''' <param name="strCols">列名</param>
    ''' <param name="objVals">相应列值</param>
    ''' <param name="bAcceptChange">是否提交数据</param>
    ''' <returns>boolean</returns>
    Public Shared Function ModifyDesDS(ByRef dt As DataTable, ByVal strFilter As String, ByVal strCols() As String, ByVal objVals() As Object, ByVal bAcceptChange As Boolean) As Boolean
        ' Returns False with LastError set when dt is null or the arrays differ in length. It
        ' returns True, and changes nothing, when no row matches. Column names the table lacks are
        ' skipped one by one. Example: strCols {"A", "X"} where X does not exist writes only A.
        If dt Is Nothing Then
            m_strLastError = "要修改的DataTable为空!"
            Return False
        End If

        If strCols.Length <> objVals.Length Then
            m_strLastError = "列值数组与值数组长度不一致!"
            Return False
        End If
        Dim drs() As DataRow = dt.Select(strFilter)
        If drs Is Nothing OrElse drs.Length = 0 Then Return True
        For Each dr As DataRow In drs
            For i As Integer = 0 To strCols.Length - 1
                If IsTableHasCol(dt, strCols(i)) Then
                    dr.Item(strCols(i)) = objVals(i)
                End If
            Next
        Next
        ' Committing here also commits any other pending changes in dt.
        If bAcceptChange Then dt.AcceptChanges()
        Return True
    End Function
    ''' <summary>
    ''' 拷贝一行的某列的值到另外一行
    ''' </summary>
    ''' <param name="drSrc">源行</param>
    ''' <param name="drDes">目标行</param>
    Public Shared Sub CopyRow(ByVal drSrc As DataRow, ByRef drDes As DataRow)
        ' Copies each source column that also exists, by name, in the destination row. Destination
        ' columns the source lacks keep their values.
        Dim strColName As String
        For i As Integer = 0 To drSrc.Table.Columns.Count - 1
            strColName = drSrc.Table.Columns(i).ColumnName
            If IsTableHasCol(drDes, strColName) Then drDes.Item(strColName) = drSrc.Item(strColName)
        Next
    End Sub
    ''' <summary>
    ''' 得到数据源的所有列名
    ''' </summary>
    Public Shared Function GetDataSourceColumns(ByVal objDS As Object) As String()
        ' The source is first turned into a DataTable by GetDesDataSrc, so a DataSet gives its
        ' first table and a DataView gives its underlying table. Names come back in column order.
        ' A table with no columns gives an empty array.
        Dim dt As DataTable = CType(GetDesDataSrc(objDS, 数据源.DataTable), DataTable)
        Dim strCols() As String

        If dt Is Nothing Then
            m_strLastError = "转换为DataTable为空!"
            Return Nothing
        End If

        Dim intCount As Integer = dt.Columns.Count
        ReDim strCols(intCount - 1)

        For i As Integer = 0 To intCount - 1
            strCols(i) = dt.Columns(i).ColumnName
        Next
        Return strCols
    End Function
    ''' <summary>
    ''' Turns one row into a two-column list with one row per source column. Example: a row with A =
    ''' 1 and B = "x" gives the rows ("A", 1) and ("B", "x"). Reading a row in the Deleted state
    ''' throws.
    ''' </summary>
    Public Shared Function ChangeDRToDT(ByRef dr As DataRow) As DataTable

        If dr Is Nothing Then
            m_strLastError = "要转换的Dr为空!"
            Return Nothing
        End If
        Dim drNew As DataRow
        Dim dt As New DataTable
        With dt.Columns
            .Add(New DataColumn("Column", GetType(String)))
            .Add(New DataColumn("Value", GetType(Object)))
        End With
        Dim strColName As String
        With dt
            For i As Integer = 0 To dr.Table.Columns.Count - 1
                strColName = dr.Table.Columns(i).ColumnName
                drNew = .NewRow
                drNew.Item("Column") = strColName
                drNew.Item("Value") = dr.Item(strColName)
                .Rows.Add(drNew)
            Next
        End With
        ' Accepting the changes leaves every list row Unchanged, so the returned table has no
        ' pending changes.
        dt.AcceptChanges()
        Return dt
    End Function
    ''' <summary>
    ''' 判断两个DataSet的内容是否一致
    ''' </summary>
    ''' <param name="dsSrc">DataSet1</param>
    ''' <param name="dsDes">DataSet2</param>
    ''' <returns>true 一样, false 不一样</returns>
    Public Shared Function IsDsEqual(ByVal dsSrc As DataSet, ByVal dsDes As DataSet) As Boolean

    End Function
#Region "创建各种编码"
    ''' <summary>
    ''' Builds an empty code table with an Int32 DM column and a String MC column, in a new DataSet.
    ''' The code tables below and GetEnumDataSet all start from it.
    ''' </summary>
    Public Shared Function GetBMBDS() As DataSet
        Dim ds As New DataSet
        Dim dtBMB As New DataTable
        dtBMB.Columns.Add(New DataColumn(DM, GetType(System.Int32)))
        dtBMB.Columns.Add(New DataColumn(MC, GetType(System.String)))
        ds.Tables.Add(dtBMB)
        Return ds
    End Function


    ''' <summary>
    ''' Same layout as GetBMBDS, but DM holds text. The font tables use it.
    ''' </summary>
    Public Shared Function GetStrBMBDS() As DataSet
        Dim ds As New DataSet
        Dim dtBMB As New DataTable
        dtBMB.Columns.Add(New DataColumn(DM, GetType(System.String)))
        dtBMB.Columns.Add(New DataColumn(MC, GetType(System.String)))
        ds.Tables.Add(dtBMB)
        Return ds
    End Function
#Region "设置单元格对齐方式的DataSet"
    ''' <summary>
    ''' strCHS and values are paired by position, so both arrays must have the same length.
    ''' </summary>
    Public Shared Function GetDQFSDS() As DataSet

        Dim strCHS() As String = New String() {"左对齐", "右对齐", "居中对齐"}
        Dim values() As Integer = New Integer() {0, 1, 2}
        Dim ds As DataSet = GetBMBDS()
        Dim dr As DataRow = Nothing

        With ds.Tables(0)
            For i As Integer = 0 To strCHS.Length - 1
                dr = .NewRow
                dr.Item(MC) = strCHS(i)
                dr.Item(DM) = values(i)
                .Rows.Add(dr)
            Next
        End With
        ' Accepting the rows leaves them Unchanged, so a caller's change tracking starts from a
        ' clean table.
        ds.AcceptChanges()
        Return ds
    End Function
#End Region
    ''' <summary>
    ''' The first label gets DM 1 and the second gets DM 0.
    ''' </summary>
    Public Shared Function GetYesNoDS() As DataSet

        Dim strCHS() As String = New String() {"是", "否"}
        Dim values() As Integer = New Integer() {1, 0}
        Dim ds As DataSet = GetBMBDS()
        Dim dr As DataRow = Nothing

        With ds.Tables(0)
            For i As Integer = 0 To strCHS.Length - 1
                dr = .NewRow
                dr.Item(MC) = strCHS(i)
                dr.Item(DM) = values(i)
                .Rows.Add(dr)
            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' Adds one row per value that [Enum].GetValues returns, in order of value. Members that share
    ''' a value each produce a row, and GetName gives only one of their names. Example: 移动方向 has
    ''' four members with values 0, 0, 1, 1, so it yields four rows.
    ''' </summary>
    Public Shared Function GetEnumDataSet(ByVal enumType As Type) As DataSet
        Dim ds As DataSet = GetBMBDS()
        Dim dr As DataRow = Nothing
        Dim iValue As Integer
        With ds.Tables(0)
            For Each iValue In [Enum].GetValues(enumType)
                dr = .NewRow
                With dr
                    .Item(DM) = iValue
                    ' A value of -100 gets an empty MC, and every other value gets its member
                    ' name.
                    .Item(MC) = IIf(iValue = -100, String.Empty, [Enum].GetName(enumType, iValue))
                End With
                .Rows.Add(dr)
            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
#End Region
    ''' <summary>
    ''' Collects non-null values from non-deleted rows in the order first seen, using
    ''' ArrayList.Contains for the check. A missing column, or no non-null values, returns Nothing
    ''' with LastError set.
    ''' </summary>
    Public Shared Function GetDistinctColValue(ByRef dt As DataTable, ByVal strColName As String) As Object()
        If Not IsTableHasCol(dt, strColName) Then
            m_strLastError = String.Format("列[{0}]不属于表!", strColName)
            Return Nothing
        End If
        Dim alDistinctVal As New ArrayList
        Dim intIndex As Integer = -1
        Dim objGet As Object
        Dim dr As DataRow
        For Each dr In dt.Rows
            If dr.RowState <> DataRowState.Deleted Then
                objGet = dr(strColName)
                If Not IsDBNull(objGet) AndAlso Not alDistinctVal.Contains(objGet) Then
                    alDistinctVal.Add(objGet)
                End If
            End If
        Next
        alDistinctVal.TrimToSize()
        Dim iCount As Integer
        iCount = alDistinctVal.Count
        If iCount = 0 Then
            m_strLastError = "表内没有值!"
            Return Nothing
        End If
        Dim values(iCount - 1) As Object
        alDistinctVal.CopyTo(values)
        Return values
    End Function
    ''' <summary>
    ''' A new DataView uses the default CurrentRows filter, so deleted rows are left out.
    ''' ToTable(True, …) returns a new table with only the listed columns and one row per distinct
    ''' combination.
    ''' </summary>
    Public Shared Function GetDataTableDistinct(ByRef dataTable As DataTable, ByVal strCols As String()) As DataTable
        Dim dv As New DataView(dataTable)
        Return dv.ToTable(True, strCols)
    End Function
    ''' <summary>
    '''从Datarview获得不重复的列值
    '''注意：在建立DataView时，第二个参数必须传入排序方式，保证给定列具有唯一排序方式
    '''</summary>
    Public Shared Function GetDistinctColValue(ByRef dv As DataView, ByVal strColName As String) As Object()

        ' Same as the DataTable overload, but the view's RowFilter and sort decide which rows are
        ' read and in what order values are first met.
        If Not dv.Table.Columns.Contains(strColName) Then
            m_strLastError = String.Format("列[{0}]不属于表!", strColName)
            Return Nothing
        End If
        Dim alDistinctVal As New ArrayList
        Dim intIndex As Integer = -1
        Dim objGet As Object
        Dim dr As DataRowView
        For Each dr In dv
            If dr.Row.RowState <> DataRowState.Deleted Then
                objGet = dr.Row(strColName)
                If Not IsDBNull(objGet) AndAlso Not alDistinctVal.Contains(objGet) Then alDistinctVal.Add(objGet)
                ''ArrList.Contains() 是顺序查找
                ''这样查找, 如果数据是有序的话 查找的时候应该比升序只找一半
            End If
        Next
        alDistinctVal.TrimToSize()
        Dim iCount As Integer
        iCount = alDistinctVal.Count
        If iCount = 0 Then
            m_strLastError = "表内没有值!"
            Return Nothing
        End If
        Dim values(iCount - 1) As Object
        alDistinctVal.CopyTo(values)
        Return values
    End Function
    ''' <summary>
    ''' Folds all tables of ds into iTableCount tables, whose schemas are cloned from the first
    ''' iTableCount tables. Table i's rows go to output table i Mod iTableCount. Example: 6 tables
    ''' with iTableCount 2 send tables 0, 2 and 4 to output 0, and tables 1, 3 and 5 to output 1.
    ''' ImportRow keeps each row's RowState.
    ''' </summary>
    Public Shared Function ChangeDTS2DT(ByRef ds As DataSet, ByVal iTableCount As Integer) As DataSet

        Try
            Dim dsDes As DataSet
            Dim dsTemp As DataSet
            Dim i As Integer, j As Integer, iRemain As Integer
            dsTemp = New DataSet
            dsDes = New DataSet
            For i = 0 To iTableCount - 1
                dsDes.Tables.Add(ds.Tables(i).Clone)
            Next
            For i = 0 To ds.Tables.Count - 1
                iRemain = i Mod iTableCount
                For Each dr As DataRow In ds.Tables(i).Rows
                    dsDes.Tables(iRemain).ImportRow(dr)
                Next
            Next
            Return dsDes
        Catch ex As Exception
            ' Any exception, such as iTableCount 0 (Mod by zero) or a count larger than
            ' ds.Tables.Count, returns the untouched input DataSet.
            Return ds
        End Try

    End Function

    ''' <summary>
    ''' Merges only the schema. Source columns missing from dtDes are added with their type and
    ''' default. A same-named column with a different type is removed and added again at the end of
    ''' the column list, so the existing rows lose that column's data. No rows are copied, and
    ''' columns only in dtDes stay.
    ''' </summary>
    Public Shared Sub UpdateDataTable(ByRef dtDes As DataTable, ByVal dtSrc As DataTable)
        Dim strColName As String = String.Empty
        Dim dc As DataColumn = Nothing
        Dim dctemp As DataColumn
        For Each dctemp In dtSrc.Columns
            strColName = dctemp.ColumnName
            If Not dtDes.Columns.Contains(strColName) Then
                dc = New DataColumn(strColName, dctemp.DataType)
                dc.DefaultValue = dctemp.DefaultValue
                dtDes.Columns.Add(dc)
            Else
                If Not dtDes.Columns(strColName).DataType Is dctemp.DataType Then
                    dtDes.Columns.Remove(strColName)
                    dtDes.Columns.Add(strColName, dctemp.DataType)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Tables are matched by name. A matching table only gets the schema merge, while a table
    ''' missing from dsDes is copied in with its rows.
    ''' </summary>
    Public Shared Sub UpdateDataSet(ByRef dsDes As DataSet, ByVal dsSrc As DataSet)
        Dim strTableName As String = String.Empty
        Dim dtTemp As DataTable
        For Each dtTemp In dsSrc.Tables
            strTableName = dtTemp.TableName
            If dsDes.Tables.Contains(strTableName) Then
                UpdateDataTable(dsDes.Tables(strTableName), dsSrc.Tables(strTableName))
            Else
                dsDes.Tables.Add(dtTemp.Copy)
            End If
        Next
    End Sub
    ''' <summary>
    '''比较两个dateset，返回一个能显示出两个dateset不同的字符串  
    ''' </summary>
    ''' <param name="dsInput">被修改后的dataset </param>
    Public Shared Function CompareDataSet(ByVal dsInput As DataSet) As Boolean

        ' Builds a text report of the pending changes in dsInput, stores it for DsCompareResult,
        ' and returns True when the report is not empty. The row numbers in the report are
        ' positions within the GetChanges result, not within dsInput.
        If dsInput Is Nothing Then Return False

        Dim ds As DataSet = dsInput.GetChanges
        Dim sResult As String = ""
        Dim iRowOpeNum As String
        Dim sColName As String
        Dim sColOldValue As String
        Dim sColNewValue As String
        If ds Is Nothing OrElse ds.Tables.Count < 1 Then
            Return False
        End If
        ' A second copy supplies the original values. RejectChanges on the copy's row rolls it
        ' back while ds keeps the current values. Because ds_temp is a copy, positions match row
        ' for row.
        Dim ds_temp As DataSet = ds.Copy
        For iTable As Integer = 0 To ds.Tables.Count - 1
            iRowOpeNum = ""
            For iRow As Integer = 0 To ds.Tables(iTable).Rows.Count - 1
                If ds.Tables(iTable).GetChanges Is Nothing Then
                    Continue For
                End If
                Select Case ds.Tables(iTable).Rows(iRow).RowState
                    Case DataRowState.Added
                        Dim strTitle As String
                        strTitle = String.Format("    行号：{0}  操作类型：增加    " & vbCrLf & "    增加内容 [  ", iRow)
                        Dim sValue As String = ""
                        For iCol_i As Integer = 0 To ds.Tables(iTable).Columns.Count - 1
                            sColName = ds.Tables(iTable).Columns(iCol_i).ColumnName.ToString
                            sColNewValue = ds.Tables(iTable).Rows(iRow)(iCol_i).ToString
                            sValue = String.Format("{0}{1}：{2}；  ", sValue, sColName, sColNewValue)
                        Next
                        iRowOpeNum = iRowOpeNum + strTitle + sValue + "]" + vbCrLf
                    ' Modified rows are rolled back in the copy only, so old and new values can be
                    ' read at the same position. Cells are compared by their ToString text. A row
                    ' whose cells all print the same as before adds nothing to the report.
                    Case DataRowState.Modified
                        ''不要再此处添加代码XZGXUPD
                        ds_temp.Tables(iTable).Rows(iRow).RejectChanges()
                        Dim strTitle As String
                        strTitle = String.Format("    行号：{0}  操作类型：修改    " & vbCrLf & "    修改内容 [  ", iRow)
                        Dim sValue As String = ""
                        For iCol_i As Integer = 0 To ds.Tables(iTable).Columns.Count - 1
                            sColNewValue = ds.Tables(iTable).Rows(iRow)(iCol_i).ToString
                            sColOldValue = ds_temp.Tables(iTable).Rows(iRow)(iCol_i).ToString
                            If sColNewValue.CompareTo(sColOldValue) <> 0 Then
                                sColName = ds.Tables(iTable).Columns(iCol_i).ColumnName.ToString
                                sValue = String.Format("{0}字段{1}由{2}改为{3}；  ", sValue, sColName, IIf(String.IsNullOrEmpty(sColOldValue), "<空>", sColOldValue), sColNewValue)
                            End If
                        Next
                        If Not String.IsNullOrEmpty(sValue) Then
                            iRowOpeNum = iRowOpeNum + strTitle + sValue + "]" + vbCrLf
                        End If
                    ' RejectChanges turns a Deleted row in the copy back to Unchanged, which makes
                    ' its old values readable at the same position. Added rows are never rolled
                    ' back, since that would remove them and shift the positions of the rows after
                    ' them.
                    Case DataRowState.Deleted
                        ds_temp.Tables(iTable).Rows(iRow).RejectChanges()
                        Dim strTitle As String
                        strTitle = String.Format("    行号：{0}  操作类型：删除    " & vbCrLf & "    删除内容 [  ", iRow)
                        Dim sValue As String = ""
                        For iCol_i As Integer = 0 To ds.Tables(iTable).Columns.Count - 1
                            sColName = ds.Tables(iTable).Columns(iCol_i).ColumnName.ToString
                            sColOldValue = ds_temp.Tables(iTable).Rows(iRow)(iCol_i).ToString
                            sValue = String.Format("{0}{1}：{2}；  ", sValue, sColName, IIf(String.IsNullOrEmpty(sColOldValue), "<空>", sColOldValue))
                        Next
                        iRowOpeNum = iRowOpeNum + strTitle + sValue + "]" + vbCrLf

                End Select
            Next
            If Not String.IsNullOrEmpty(iRowOpeNum) Then
                Dim strTableName As String = String.Format("表格名字: {0}" & vbCrLf, ds.Tables(iTable).TableName)
                sResult = sResult + strTableName + "{" + vbCrLf + iRowOpeNum + "}" + vbCrLf + vbCrLf
            End If

        Next
        ' Stored before returning, so DsCompareResult reflects this call whenever there were
        ' changes to walk through.
        m_strDsCompareResult = sResult
        Return Not String.IsNullOrEmpty(m_strDsCompareResult)

    End Function


    Public Shared Function GetFontNameDS() As DataSet
        Dim dr As DataRow = Nothing
        Dim ds As DataSet = GetStrBMBDS()
        Dim afFonts As System.Drawing.FontFamily()
        ' The Using block disposes of the font collection once its family array has been read.
        Using pfc As New System.Drawing.Text.InstalledFontCollection()
            afFonts = pfc.Families
        End Using
        With ds.Tables(0)
            For i As Integer = 0 To afFonts.Length - 1
                dr = .NewRow
                ' DM and MC both get the family name, so the value and the label are the same
                ' text.
                dr.Item(DM) = afFonts(i).Name
                dr.Item(MC) = afFonts(i).Name
                .Rows.Add(dr)
            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' Sizes 1 to 40 are stored as text in both DM and MC, to fit the string code table.
    ''' </summary>
    Public Shared Function GetFontSizeDS() As DataSet
        Dim dr As DataRow = Nothing
        Dim ds As DataSet = GetStrBMBDS()
        With ds.Tables(0)
            For i As Integer = 1 To 40
                dr = .NewRow
                dr.Item(DM) = i.ToString
                dr.Item(MC) = i.ToString
                .Rows.Add(dr)
            Next
        End With
        ds.AcceptChanges()
        Return ds
    End Function
    ''' <summary>
    ''' Returns the typed array for the field, or Nothing when no row matches. It also returns
    ''' Nothing when the column's type is not one of the types handled below, because then the
    ''' Hashtable has no entry for the field.
    ''' </summary>
    Public Shared Function GetFilterValue(ByVal dt As DataTable, ByVal strFilter As String, ByVal strField As String) As Object
        Dim h As Hashtable = GetFilterValue(dt, strFilter, New String() {strField})
        If Not h Is Nothing AndAlso h.Count > 0 Then Return h(strField)
        Return Nothing
    End Function

    ''' <summary>
    ''' For the rows matching strFilter, gathers each field's distinct non-null values in the order
    ''' first seen, then stores them under the field name as an array typed to the column. Example:
    ''' an Integer field over rows 3, 3, null, 5 gives {3, 5}. If every value is null the array has
    ''' zero length. A field name not in the table throws.
    ''' </summary>
    Public Shared Function GetFilterValue(ByVal dt As DataTable, ByVal strFilter As String, ByVal strFields() As String) As Hashtable
        Dim drs() As DataRow = dt.Select(strFilter)
        If drs Is Nothing OrElse drs.Length = 0 Then Return Nothing
        Dim iColCount As Integer = strFields.Length
        Dim alAllVals() As ArrayList
        ReDim alAllVals(iColCount - 1)
        For i As Integer = 0 To iColCount - 1
            alAllVals(i) = New ArrayList
        Next
        Dim strCurCol As String = String.Empty
        Dim objGet As Object = Nothing
        For Each dr As DataRow In drs
            For i As Integer = 0 To iColCount - 1
                strCurCol = strFields(i)
                If Not dr.IsNull(strCurCol) Then
                    objGet = dr.Item(strCurCol)
                    If Not alAllVals(i).Contains(objGet) Then alAllVals(i).Add(objGet)
                End If
            Next
        Next
        Dim htRes As New Hashtable
        Dim alTmp As ArrayList = Nothing
        Dim iCount As Integer = 0
        Dim dt_ As Type = Nothing
        For i As Integer = 0 To iColCount - 1
            alTmp = alAllVals(i)
            alTmp.TrimToSize()
            iCount = alTmp.Count

            strCurCol = strFields(i)
            dt_ = dt.Columns(strCurCol).DataType
            ' Only String, Integer, Double, Decimal and DateTime columns are handled. Any other
            ' column type, such as Int64, is left out of the result.
            If dt_ Is GetType(String) Then
                Dim values(iCount - 1) As String
                alTmp.CopyTo(values)
                htRes.Add(strCurCol, values)
            ElseIf dt_ Is GetType(Integer) Then
                Dim values(iCount - 1) As Integer
                alTmp.CopyTo(values)
                htRes.Add(strCurCol, values)
            ElseIf dt_ Is GetType(Double) Then
                Dim values(iCount - 1) As Double
                alTmp.CopyTo(values)
                htRes.Add(strCurCol, values)
            ElseIf dt_ Is GetType(Decimal) Then
                Dim values(iCount - 1) As Decimal
                alTmp.CopyTo(values)
                htRes.Add(strCurCol, values)
            ElseIf dt_ Is GetType(DateTime) Then
                Dim values(iCount - 1) As DateTime
                alTmp.CopyTo(values)
                htRes.Add(strCurCol, values)
            End If
        Next

        Return htRes
    End Function

    '这个函数请不要偷懒不用，解决排序后的序号问题的，不要删除，改用新的解决方案
    Public Shared Sub ResetXHWhenOrder(ByRef dv As DataView)

    End Sub

    ''' <summary>
    ''' 解决排序后的序号问题的
    ''' </summary>
    Private Shared Sub DataViewListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' Expects to be attached to a DataView's ListChanged event. It writes 1…Count into the XH
        ' column in the view's current order, so that column must exist.
        Dim dv As DataView = DirectCast(sender, DataView)
        For index As Integer = 0 To dv.Count - 1
            dv.Item(index).Row("XH") = index + 1
        Next
    End Sub

    Public Shared Function SerializeDataSet(ByVal ds As DataSet) As Byte()
        Dim byteData As Byte()
        ' Setting RemotingFormat to Binary makes the DataSet write its contents in binary instead
        ' of XML within the formatter stream. The setting stays on the caller's DataSet after the
        ' call.
        ds.RemotingFormat = SerializationFormat.Binary
        Dim ms As New System.IO.MemoryStream
        Dim sf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        sf.Serialize(ms, ds)
        byteData = ms.ToArray
        ms.Close()
        Return byteData
    End Function

    Public Shared Function DeserializeDataSet(ByVal bytes As Byte()) As DataSet
        Dim ms As New System.IO.MemoryStream(bytes)
        Dim sf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' The binder is consulted for every type named in the stream, so any type it refuses stops
        ' deserialization with an exception.
        sf.Binder = New DataSetSerializationBinder
        Dim ds As DataSet = CType(sf.Deserialize(ms), DataSet)
        ms.Close()
        Return ds
    End Function

    ''' <summary>
    ''' 反序列化时只允许DataSet所需的类型
    ''' </summary>
    Private Class DataSetSerializationBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Builds the name "typeName, assemblyName" and resolves it. A type that cannot be
        ''' resolved, or one IsAllowedType refuses, raises SerializationException instead of
        ''' returning.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
            If t Is Nothing OrElse Not IsAllowedType(t) Then
                Throw New System.Runtime.Serialization.SerializationException(String.Format("不允许反序列化类型[{0}]!", typeName))
            End If
            Return t
        End Function

        Private Shared Function IsAllowedType(ByVal t As Type) As Boolean
            ' Arrays are judged by their element type, and the recursion also covers arrays of
            ' arrays.
            If t.IsArray Then Return IsAllowedType(t.GetElementType)
            ' Accepts any type from the assembly that defines DataSet, then primitives, then the
            ' listed framework types.
            If t.Assembly Is GetType(DataSet).Assembly Then Return True
            If t.IsPrimitive Then Return True
            If t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(DateTime) OrElse t Is GetType(TimeSpan) _
                OrElse t Is GetType(DateTimeOffset) OrElse t Is GetType(Guid) OrElse t Is GetType(DBNull) OrElse t Is GetType(Object) _
                OrElse t Is GetType(BitArray) OrElse t Is GetType(ArrayList) OrElse t Is GetType(Hashtable) _
                OrElse t Is GetType(Version) Then Return True
            ' UnitySerializationHolder is not public, so it can only be matched by its full name
            ' here rather than with GetType.
            Return t.FullName = "System.UnitySerializationHolder"
        End Function
    End Class

    ''' <summary>
    ''' 把当前的DataView转换为DataSet返回，包括没有选择的数据（删除了的）
    ''' </summary>
    ''' <param name="dv">要转换的DataView</param>
    Public Shared Function GetDataSetFromDataView(ByVal dv As DataView) As DataSet
        Dim ds As DataSet
        ' A view whose table belongs to a DataSet gets a copy of that whole DataSet, all tables
        ' included. Otherwise only the table is copied into a new set.
        If dv.Table.DataSet Is Nothing Then
            ds = New DataSet
            ds.Tables.Add(dv.Table.Copy)
        Else
            ds = dv.Table.DataSet.Copy
        End If
        Dim filter As String = dv.RowFilter
        ' Rows not matching the view's RowFilter are deleted and committed in every table of the
        ' copy, so the filter must be valid for each table. The view's sort and RowStateFilter are
        ' not applied. Committing also removes rows that were already deleted and leaves every
        ' remaining row Unchanged.
        If Not String.IsNullOrEmpty(filter) Then DeleteFilterRow(ds, String.Format("not ({0})", filter), True)
        Return ds
    End Function

    ''' <summary>
    ''' 用于分汇总
    ''' </summary>
    Public Shared Sub MergeFieldValue(ByRef dsData As DataSet, ByVal iCheckIndex As Integer, ByVal iAddIndex As Integer, _
        ByVal strSrcField As String, ByVal strAddField As String)
        ' Runs only when table iCheckIndex has more than one row. Then each row of table iAddIndex
        ' gets strAddField appended in brackets to strSrcField. Example: "Total" with 3 becomes
        ' "Total(3)". AcceptChanges then commits the whole DataSet.
        If dsData.Tables(iCheckIndex).Rows.Count > 1 Then
            For Each dr As DataRow In dsData.Tables(iAddIndex).Rows
                dr(strSrcField) = String.Format("{0}({1})", dr(strSrcField).ToString, dr(strAddField).ToString)
            Next
            dsData.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Maps a column type to a category label. Types not listed, such as Int64, fall back to their
    ''' full name, for example "System.Int64".
    ''' </summary>
    Public Shared Function GetDataTypeCHSName(ByVal pDataType As Type) As String
        If pDataType Is GetType(String) Then Return "字符型"
        If pDataType Is GetType(DateTime) Then Return "日期型"
        If pDataType Is GetType(Decimal) OrElse pDataType Is GetType(Integer) OrElse pDataType Is GetType(Double) OrElse pDataType Is GetType(Single) Then Return "数字型"
        If pDataType Is GetType(Boolean) Then Return "布尔型"
        Return pDataType.ToString
    End Function
    ''' <summary>
    '''     拷贝一个DataTable到另一个DataTable
    '''     注意两个DataTable的列名是相同的
    ''' </summary>
    ''' <param name="dtSrc">元DataTable</param>
    ''' <param name="dtDes">目的DataTable</param>
    ''' <param name="strFileds">字段名称数组</param>
    ''' <param name="IsRelation">里面的字段是否和元数据表有关系</param>
    ''' <param name="IsNew">是否是新增加到目的DataTable</param>
    Public Shared Sub CopyDataTable(ByVal dtSrc As DataTable, ByVal dtDes As DataTable, ByVal strFileds As String(), Optional ByVal IsRelation As Boolean = True, Optional ByVal IsNew As Boolean = True)
        ' Collects the column names both tables share, then narrows them with strFileds.
        ' IsRelation True keeps only the listed names, and False drops them. Example: shared {A,
        ' B, C} with strFileds {B} gives {B} or {A, C}.
        Dim StrCol As New Generic.List(Of String)
        Dim dcSrc As DataColumn
        Dim dcDes As DataColumn

        For Each dcSrc In dtSrc.Columns
            For Each dcDes In dtDes.Columns
                If dcSrc.ColumnName = dcDes.ColumnName Then
                    StrCol.Add(dcSrc.ColumnName)
                End If
            Next
        Next

        Dim str As String
        If Not IsRelation Then
            For Each str In strFileds
                If StrCol.Contains(str) Then
                    StrCol.Remove(str)
                End If
            Next
        Else
            ' The loop runs over a snapshot from ToArray, because removing items from the list
            ' while looping over it directly would throw.
            For Each str In StrCol.ToArray
                If Not IsExists(strFileds, str) Then
                    StrCol.Remove(str)
                End If
            Next
        End If

        ' With IsNew, one new destination row is added per source row. Otherwise destination row i
        ' is overwritten from source row i, and the copying stops when the source runs out of
        ' rows.
        If IsNew Then
            Dim dr As DataRow
            Dim i As Integer
            Dim drdes As DataRow
            For Each dr In dtSrc.Rows
                drdes = dtDes.NewRow
                For i = 0 To StrCol.ToArray.Length - 1
                    drdes.Item(StrCol.ToArray()(i)) = dr.Item(StrCol.ToArray()(i))
                Next
                dtDes.Rows.Add(drdes)
            Next
        Else
            Dim i As Integer
            Dim j As Integer
            For i = 0 To dtDes.Rows.Count - 1
                If dtSrc.Rows.Count - 1 < i Then Exit Sub
                For j = 0 To StrCol.ToArray.Length - 1
                    Dim StrColStr As String
                    StrColStr = StrCol.ToArray()(j)
                    dtDes.Rows(i).Item(StrColStr) = dtSrc.Rows(i).Item(StrColStr)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' A plain linear scan using string equality. A null array throws.
    ''' </summary>
    Public Shared Function IsExists(ByVal strs As String(), ByVal str As String) As Boolean
        Dim strCol As String
        For Each strCol In strs
            If strCol = str Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 为一个DataTable增加一行
    ''' </summary>
    Public Shared Function AddRowToTable(ByVal dr As DataRow, ByVal dt As DataTable) As Boolean
        ' Copies by column position, as many columns as the narrower of the two tables has.
        ' Example: 5 source columns into 3 destination columns copies the first 3. The extra
        ' destination columns keep their defaults. The function returns True or throws.
        Dim count As Integer = IIf(dr.ItemArray.Length <= dt.Columns.Count, dr.ItemArray.Length, dt.Columns.Count)
        Dim drTo As DataRow = dt.NewRow
        For i As Integer = 0 To count - 1
            drTo(i) = dr.ItemArray(i)
        Next
        dt.Rows.Add(drTo)
        Return True
    End Function

    ''' <summary>
    ''' 加入全部记录 功能
    ''' </summary>
    ''' <param name="dtBMB">编码表</param>
    ''' <param name="strAllName">记录名，如：全部,所有</param>
    ''' <param name="strAllValue">记录值，如：-1,''</param>
    ''' <remarks>全部代码的值可以任意指定，比如-1,0</remarks>
    Public Shared Function AddAllToBMB(ByRef dtBMB As DataTable, ByVal strAllName As String, ByVal strAllValue As String) As Boolean
        Dim dr As DataRow
        dr = dtBMB.NewRow
        With dr
            ' The text is converted to the DM column's type. In a table from GetBMBDS that column
            ' is Int32, so the text must parse as a number, such as "-1".
            .Item(DM) = strAllValue
            .Item(MC) = strAllName

        End With
        ' Position 0 puts the row first in Rows, in the Added state. Nothing is committed.
        dtBMB.Rows.InsertAt(dr, 0)
        Return True
    End Function

    ''' <summary>
    ''' 加入一行空行在最上面 功能
    ''' </summary>
    ''' <param name="dt">DataTable</param>
    Public Shared Sub AddEmptyRow(ByRef dt As DataTable)
        ' The blank row goes to position 0 in the Added state. Columns that disallow nulls and
        ' have no default may reject it.
        dt.Rows.InsertAt(dt.NewRow, 0)
    End Sub

    ''' <summary>
    ''' 根据设定的值顺序排序
    ''' </summary>
    ''' <param name="dtData">此列表</param>
    ''' <param name="strValues">字值们</param>
    ''' <param name="strFieldName">字段名</param>
    ''' <param name="strOrderField">排序字段</param>
    Public Shared Sub SortByField(ByRef dtData As DataTable, ByVal strValues() As String, ByVal strFieldName As String, ByVal strOrderField As String)
        ' Does not reorder rows. It writes each row's 1-based position in strValues into
        ' strOrderField, so the caller can then sort on that column. Example: strValues {"B", "A"}
        ' gives rows with B the value 1 and rows with A the value 2. Rows matching no value keep
        ' their old order value. Tables with 0 or 1 rows are left untouched.
        If dtData Is Nothing OrElse dtData.Rows.Count = 0 OrElse dtData.Rows.Count = 1 Then Exit Sub

        Dim intCount As Integer = 0
        Dim strFilter As String = ""
        Dim drs() As DataRow = Nothing
        Dim strValue As String = ""

        For Each strValue In strValues
            intCount = intCount + 1
            ' Single quotes in the value are doubled so that it stays one string literal in the
            ' filter expression.
            strFilter = String.Format("{0}='{1}'", strFieldName, Replace(strValue, "'", "''"))
            drs = dtData.Select(strFilter)
            For Each dr As DataRow In drs
                ' If a value appears twice in strValues, the later position overwrites the earlier
                ' one.
                dr.Item(strOrderField) = intCount
            Next
        Next
    End Sub


End Class
