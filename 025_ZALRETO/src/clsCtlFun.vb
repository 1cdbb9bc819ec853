' Saves the values of a form's input controls to an INI file and later writes them back, walking
' the control tree recursively. SaveDocToLocal and ReadLocalDoc share one traversal shape: plain
' containers are descended into, tab pages are visited from last to first, and text boxes, combo
' boxes and grids are handled by type. Text and combo values go under the VALUE section, keyed by
' control name. Each grid gets its own section, named after the grid, holding MaxRow, MaxCol and
' "row,col" cell keys. On reading, the lstCtlConfig list and the shared OverWriteValue flag decide
' what may be written back into the controls.
Imports System.Windows.Forms
Imports UICommon.CtrlFun
Imports DalteTia.FileLib
Imports DalteTia.CommonFun
Imports DalteTia.clsDataSource
Imports DalteTia.clsDataSource.数据源
Public Class clsCtlFun
    '归档节点名
    Private Const SECTION As String = "VALUE"
    '强制覆盖已经读取的数据
    Public Shared OverWriteValue As Boolean = False
    '将DataGridView或Form中的值保存到本地磁盘上
    Public Shared Function SaveDocToLocal(ByRef ctl As Control, ByVal strFileName As String) As Boolean

        ' The Finally block is empty, so any exception from the INI writes or grid access
        ' propagates to the caller instead of yielding False. The function returns True only after
        ' the whole walk completes.
        Try

            Dim str As String
            Dim ctlChild As Control
            Dim iTabCt As Integer
            Dim tbCtl As TabControl
            Dim strArray() As String
            Dim strKey As String
            Dim i As Integer
            Dim strTmp As String
            Dim strKeyCt As String

            '增加的撑转后的数据源
            Dim dv As DataView
            Dim iRow As Integer
            Dim iCol As Integer
            Dim ix As Integer
            Dim iy As Integer

            For Each ctlChild In ctl.Controls

                ' A child that has its own children and is not a grid or tab control is treated as
                ' a plain container: the call recurses into it and skips the type checks. Grids,
                ' tab controls and leaf controls fall through to be saved by type.
                If TypeOf (ctlChild) Is DataGridView _
                  OrElse TypeOf (ctlChild) Is DataGrid _
                  OrElse TypeOf (ctlChild) Is TabControl _
                  OrElse ctlChild.Controls.Count <= 0 Then
                    '继续递归
                Else
                    Call SaveDocToLocal(ctlChild, strFileName)
                    Continue For
                End If

                If TypeOf (ctlChild) Is TabControl Then

                    tbCtl = ctlChild
                    ' Pages are selected from the last to the first before their contents are
                    ' saved, so the first tab is the selected one once the loop finishes.
                    For iTabCt = tbCtl.TabCount - 1 To 0 Step -1
                        CType(ctlChild, TabControl).SelectedTab = tbCtl.TabPages(iTabCt)

                        Dim ctlTabPageChild As Control = tbCtl.TabPages(iTabCt)
                        Call SaveDocToLocal(ctlTabPageChild, strFileName)
                    Next
                    tbCtl = Nothing

                ElseIf TypeOf (ctlChild) Is TextBox Then
                    Dim TextContrl As TextBox
                    TextContrl = ctlChild
                    ' Splitting on carriage return alone leaves the line feed of each CRLF at the
                    ' start of the next piece. The Trim applied to each line removes it, along
                    ' with any other leading or trailing whitespace.
                    strArray = TextContrl.Text.Split(Chr(13))
                    If TextContrl.Multiline AndAlso strArray.Length > 1 Then
                        '需要循环写入数据到INI文件里
                        strTmp = "\" & strArray.Length.ToString
                        Call WriteIniKey(strFileName, SECTION, TextContrl.Name, strTmp)
                        For i = 0 To strArray.Length - 1
                            strKey = TextContrl.Name & "\" & i.ToString
                            strTmp = strArray(i).Trim
                            Call WriteIniKey(strFileName, SECTION, strKey, strTmp)
                        Next
                    Else
                        ' Single values have every backslash doubled. This keeps a value that
                        ' begins with a backslash from being taken for the count marker when
                        ' ReadLocalDoc checks for a lone leading backslash.
                        Call WriteIniKey(strFileName, SECTION, TextContrl.Name, Replace(TextContrl.Text, "\", "\\"))
                    End If

                ElseIf TypeOf (ctlChild) Is ComboBox Then

                    Dim CombControl As ComboBox
                    CombControl = ctlChild
                    ' A drop-down list stores its SelectedIndex as text, which is -1 when nothing
                    ' is selected; other styles store the typed text. ReadLocalDoc makes the same
                    ' choice when restoring.
                    If (CombControl.DropDownStyle = ComboBoxStyle.DropDownList) Then
                        str = CombControl.SelectedIndex
                        Call WriteIniKey(strFileName, SECTION, CombControl.Name, str)
                    Else
                        Call WriteIniKey(strFileName, SECTION, CombControl.Name, CombControl.Text)
                    End If
                ElseIf TypeOf (ctlChild) Is FCDataGrid Then

                    Dim myDt As FCDataGrid = ctlChild
                    If Not myDt.DataSource Is Nothing Then
                        dv = GetDesDataSrc(myDt.DataSource, 数据源.DataView)
                        iCol = myDt.ColumnCount
                        iRow = myDt.RowCount
                        ' MaxRow and MaxCol tell the reader how many rows and columns of cell keys
                        ' follow in this grid's section.
                        Call WriteIniKey(strFileName, myDt.Name, "MaxRow", iRow)
                        Call WriteIniKey(strFileName, myDt.Name, "MaxCol", iCol)

                        For ix = 0 To iRow - 1

                            For iy = 0 To iCol - 1

                                ' Cell keys are in row,column order, and here the FCDataGrid
                                ' indexer is called as (row, column).
                                strKeyCt = String.Format("{0},{1}", ix, iy)
                                str = myDt(ix, iy).ToString
                                Call WriteIniKey(strFileName, myDt.Name, strKeyCt, str)

                            Next iy
                        Next ix

                    End If

                ElseIf TypeOf (ctlChild) Is DataGridView Then

                    Dim myDt As DataGridView = ctlChild
                    If Not myDt.DataSource Is Nothing Then
                        dv = GetDesDataSrc(myDt.DataSource, 数据源.DataView)

                        '排除子窗口显示的信息：
                        '如果是数据表，首先对所要绑定的视图加行状态
                        dv.RowStateFilter = DataViewRowState.CurrentRows
                        ' Rows are counted through the view with only current rows visible, so
                        ' deleted rows are not counted. Columns are counted from the grid itself.
                        iRow = dv.Count
                        iCol = myDt.Columns.Count
                        Call WriteIniKey(strFileName, myDt.Name, "MaxRow", iRow)
                        Call WriteIniKey(strFileName, myDt.Name, "MaxCol", iCol)

                        For ix = 0 To iRow - 1

                            For iy = 0 To iCol - 1

                                strKeyCt = String.Format("{0},{1}", ix, iy)
                                ' The DataGridView indexer takes (column, row), so iy and ix are
                                ' swapped here to keep the key in the same row,column order as the
                                ' FCDataGrid branch.
                                str = myDt(iy, ix).Value.ToString
                                Call WriteIniKey(strFileName, myDt.Name, strKeyCt, str)

                            Next iy
                        Next ix

                    End If

                End If

            Next
            Return True

        Finally
        End Try

    End Function

    '   lstCtlConfig:  允许写回病历的ListObject
    Public Shared Function ReadLocalDoc(ByRef ctl As Control, _
                                        ByVal strFileName As String, _
                                        ByVal lstCtlConfig As ArrayList) As Boolean

        ' Uses the same traversal and key layout as SaveDocToLocal. lstCtlConfig filters text
        ' boxes, combo boxes and DataGridView columns by name, and a Nothing list lets everything
        ' through. Exceptions are not caught, and True is returned once the walk completes.
        Try

            Dim str As String
            Dim ctlChild As Control
            Dim iTabCt As Integer
            Dim tbCtl As TabControl
            Dim strArray() As String
            Dim strKey As String
            Dim i As Integer
            Dim strTmp As String
            Dim bolOneValue As Boolean
            Dim bolChange As Boolean

            Dim dv As DataView
            Dim varRow As Object
            Dim varCol As Object
            Dim iCol As Integer
            Dim iRow As Integer
            Dim iCt As Integer
            Dim iEndRow As Integer
            Dim startRow As Integer
            Dim ix As Integer
            Dim iy As Integer
            Dim bolCanEdit As Boolean

            For Each ctlChild In ctl.Controls

                If TypeOf (ctlChild) Is DataGridView _
                   OrElse TypeOf (ctlChild) Is DataGrid _
                   OrElse TypeOf (ctlChild) Is TabControl _
                   OrElse ctlChild.Controls.Count <= 0 Then
                    '继续递归
                Else
                    Call ReadLocalDoc(ctlChild, strFileName, lstCtlConfig)
                    Continue For
                End If


                If TypeOf (ctlChild) Is TabControl Then
                    tbCtl = ctlChild
                    '可以强迫所有Tab都载入数据
                    For iTabCt = tbCtl.TabCount - 1 To 0 Step -1
                        CType(ctlChild, TabControl).SelectedTab = tbCtl.TabPages(iTabCt)

                        Dim ctlTabPageChild As Control = tbCtl.TabPages(iTabCt)
                        Call ReadLocalDoc(ctlTabPageChild, strFileName, lstCtlConfig)
                    Next

                    tbCtl = Nothing

                ElseIf TypeOf (ctlChild) Is TextBox Then
                    Dim TextContrl As TextBox
                    TextContrl = ctlChild
                    ' Read-only text boxes, and any box whose name is not allowed by lstCtlConfig,
                    ' are left untouched.
                    If TextContrl.ReadOnly = False AndAlso IsCtlAllowCopy(ctlChild.Name, lstCtlConfig) Then
                        bolOneValue = False
                        If TextContrl.Multiline Then
                            str = GetIniKey(strFileName, SECTION, TextContrl.Name)
                            ' A value starting with exactly one backslash is the line-count marker
                            ' written for multi-line text; a doubled backslash marks an ordinary
                            ' escaped value. Example: \3 gives iEndRow 3, and the box is rebuilt
                            ' from Name\0 to Name\2 joined with CRLF.
                            If str.StartsWith("\") AndAlso Not str.StartsWith("\\") Then
                                iEndRow = str.Replace("\", "")

                                TextContrl.Text = String.Empty
                                For i = 0 To iEndRow - 1
                                    strKey = TextContrl.Name & "\" & i.ToString
                                    strTmp = GetIniKey(strFileName, SECTION, strKey)

                                    If String.IsNullOrEmpty(TextContrl.Text) Then
                                        TextContrl.Text = strTmp
                                    Else
                                        TextContrl.Text &= vbCrLf & strTmp
                                    End If

                                Next
                            Else
                                bolOneValue = True
                            End If
                        Else
                            bolOneValue = True
                        End If

                        ' Single values are un-escaped by halving doubled backslashes. An empty
                        ' value leaves the existing text in place.
                        If bolOneValue = True Then
                            str = GetIniKey(strFileName, SECTION, TextContrl.Name)
                            If Not String.IsNullOrEmpty(str) Then
                                TextContrl.Text = Replace(str, "\\", "\")
                            End If
                            Call EndCurrentEdit(ctlChild)
                        End If

                    End If

                ElseIf TypeOf (ctlChild) Is ComboBox Then

                    Dim CombControl As ComboBox
                    CombControl = ctlChild
                    ' Disabled combo boxes, and names not allowed by lstCtlConfig, are skipped.
                    If CombControl.Enabled AndAlso IsCtlAllowCopy(ctlChild.Name, lstCtlConfig) Then
                        If (CombControl.DropDownStyle = ComboBoxStyle.DropDownList) Then
                            str = GetIniKey(strFileName, SECTION, CombControl.Name)
                            If str <> String.Empty Then
                                ' The stored index is applied only when it fits the current item
                                ' list. Example: "3" selects index 3 when there are five items and
                                ' is ignored when there are three.
                                If CInt(str) < CombControl.Items.Count Then
                                    CombControl.SelectedIndex = str
                                    Call EndCurrentEdit(ctlChild)
                                End If
                            End If
                        Else
                            str = GetIniKey(strFileName, SECTION, CombControl.Name)
                            If str <> String.Empty Then
                                CombControl.Text = str
                                Call EndCurrentEdit(ctlChild)
                            End If
                        End If
                    End If
                ElseIf TypeOf (ctlChild) Is FCDataGrid Then
                    Dim dg As FCDataGrid = ctlChild
                    If Not dg.DataSource Is Nothing Then
                        dv = GetDesDataSrc(dg.DataSource, 数据源.DataView)
                        If dg.ReadOnly Then
                            bolCanEdit = False
                        Else
                            bolCanEdit = dv.AllowEdit
                        End If

                        ' bolCanEdit is True only when the grid is not ReadOnly and the view
                        ' allows edits. Only then is the grid loaded.
                        If bolCanEdit Then
                            '将Ini中的内容读入DataGrid中
                            str = GetIniKey(strFileName, dg.Name, "MaxRow")
                            ' Str2Number yields DBNull when a size key cannot be read as a number.
                            ' If either size is DBNull, the grid is left as it is.
                            varRow = Str2Number(str)
                            str = GetIniKey(strFileName, dg.Name, "MaxCol")
                            varCol = Str2Number(str)
                            If IsDBNull(varRow) OrElse IsDBNull(varCol) Then
                            ElseIf Not IsDBNull(varRow) AndAlso Not IsDBNull(varCol) Then
                                iCol = varCol
                                iRow = varRow
                                '增加到原有基础上(仅增加行数目，当行数目小于Grid中表格数据时)
                                For ix = 0 To iRow - 1
                                    ' The grid is first grown to at least iRow rows. Insert行 is
                                    ' called only when the loop index has reached the current
                                    ' RowCount, so existing rows are reused.
                                    iCt = dg.RowCount
                                    If ix >= iCt Then
                                        dg.Insert行()
                                    End If
                                Next

                                '读入行列数，生成新数据源
                                For ix = 0 To iRow - 1
                                    ' Each row is made current before its cells are written.
                                    dg.CurrentRowIndex = ix

                                    For iy = 0 To iCol - 1


                                        str = GetIniKey(strFileName, dg.Name, String.Format("{0},{1}", ix, iy))
                                        Dim value As Object = DBNull.Value
                                        bolChange = False
                                        If Not String.IsNullOrEmpty(str) Then
                                            value = str
                                        End If

                                        ' With OverWriteValue False, a cell that already holds a
                                        ' non-null value keeps it. Otherwise the saved text
                                        ' replaces it, or DBNull when the key is empty.
                                        If Not IsDBNull(dg(ix, iy)) AndAlso Not OverWriteValue Then
                                        Else
                                            dg(ix, iy) = value
                                        End If

                                    Next
                                Next
                                '清除原有基础上值(仅清除行数据)
                                iEndRow = dg.RowCount
                                ' Rows past the saved count are deleted from the bottom up, so the
                                ' grid ends with exactly iRow rows. Example: with 5 rows on screen
                                ' and MaxRow 3, rows 4 then 3 are deleted; with 1 row on screen,
                                ' two rows are inserted before filling.
                                For ix = iEndRow - 1 To iRow Step -1
                                    dg.CurrentRowIndex = ix
                                    dg.Delete选定行()
                                Next

                                Call EndCurrentEdit(ctlChild)

                            End If
                        End If
                    End If
                ElseIf TypeOf (ctlChild) Is DataGridView Then

                    ' Loading a DataGridView is delegated and its result is discarded.
                    ' lstCtlConfig is passed on for the per-column checks.
                    Call ReadLoacToDataGridView(ctlChild, strFileName, lstCtlConfig)

                End If
            Next
            Return True
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Loads one DataGridView from the grid's section. Full loading happens when no visible column
    ''' is read-only and every column index is allowed as GridName:index (or no list is given): the
    ''' bound table is grown and every saved cell is written. Otherwise only existing rows are
    ''' filled, column by column. The result is False on every path.
    ''' </summary>
    Private Shared Function ReadLoacToDataGridView(ByVal dgDes As DataGridView,
                                           ByVal strFileName As String, Optional ByVal lstCtlConfig As ArrayList = Nothing) As Boolean

        Dim dv As DataView
        Dim str As String
        Dim iCt As Integer
        Dim iRow As Integer
        Dim iCol As Integer
        Dim i As Integer
        Dim ix As Integer
        Dim iy As Integer
        Dim varValue As Object
        Dim varRow As Object
        Dim varCol As Object

        If dgDes.DataSource Is Nothing Then
            Return False
        End If

        dv = GetDesDataSrc(dgDes.DataSource, 数据源.DataView)

        If IsDgAllColumnAllowEdit(dgDes) AndAlso IsDgAllColumnAllowCopy(dgDes, lstCtlConfig) Then
            '将Ini中的内容读入DataGrid中
            str = GetIniKey(strFileName, dgDes.Name, "MaxRow")
            varRow = Str2Number(str)
            str = GetIniKey(strFileName, dgDes.Name, "MaxCol")
            varCol = Str2Number(str)
            If IsDBNull(varRow) OrElse IsDBNull(varCol) Then
            ElseIf Not IsDBNull(varRow) AndAlso Not IsDBNull(varCol) Then
                iRow = varRow
                iCol = varCol
                '增加到原有基础上(仅增加行数目，当行数目小于Grid中表格数据时)
                For ix = 0 To iRow - 1
                    ' Missing rows are added to the view's underlying table rather than through
                    ' the grid, whenever the loop index is not below dv.Count.
                    iCt = dv.Count
                    If ix >= iCt Then
                        dv.Table.Rows.Add(dv.Table.NewRow)
                    End If
                Next


                '读入行列数，生成新数据源
                For ix = 0 To iRow - 1

                    For iy = 0 To iCol - 1

                        str = GetIniKey(strFileName, dgDes.Name, String.Format("{0},{1}", ix, iy))
                        varValue = DBNull.Value
                        If Not String.IsNullOrEmpty(str) Then
                            varValue = str
                        End If

                        ' On this path every cell is overwritten, with empty keys becoming DBNull.
                        ' OverWriteValue is not consulted, and rows beyond iRow are not removed.
                        dgDes(iy, ix).Value = varValue

                    Next
                Next
            End If
        Else
            '将Ini中的内容读入DataGrid中
            For i = 0 To dgDes.Rows.Count - 1
                For ix = 0 To dgDes.Columns.Count - 1

                    ' Every existing row takes the values saved for the same row, and no rows are
                    ' added on this path.
                    str = GetIniKey(strFileName, dgDes.Name, String.Format("{0},{1}", i, ix))
                    varValue = DBNull.Value
                    If Not String.IsNullOrEmpty(str) Then
                        varValue = str
                    End If

                    ' Read-only or hidden columns, and columns whose GridName:index is not
                    ' allowed, keep their current value. The key has already been read but is
                    ' discarded.
                    If dgDes.Columns(ix).ReadOnly OrElse Not dgDes.Columns(ix).Visible OrElse Not IsCtlAllowCopy(dgDes.Name & ":" & ix, lstCtlConfig) Then Continue For

                    dgDes(ix, i).Value = varValue

                Next
            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' A read-only column blocks full loading only while it is visible; hidden read-only columns do
    ''' not. A grid with no columns returns True.
    ''' </summary>
    Private Shared Function IsDgAllColumnAllowEdit(ByVal dg As DataGridView) As Boolean
        For Each column As DataGridViewColumn In dg.Columns()
            If column.ReadOnly AndAlso column.Visible Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Column permission keys are the grid name, a colon and the zero-based column index; for
    ''' example, Grid1:2 stands for the third column of Grid1.
    ''' </summary>
    Private Shared Function IsDgAllColumnAllowCopy(ByVal dg As DataGridView, ByVal lstCtlConfig As ArrayList) As Boolean
        For i As Integer = 0 To dg.Columns.Count - 1
            If Not IsCtlAllowCopy(dg.Name & ":" & i, lstCtlConfig) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A Nothing list allows every control, while an empty list allows none. Names must match an
    ''' entry exactly, because ArrayList.Contains compares entries with Equals.
    ''' </summary>
    Private Shared Function IsCtlAllowCopy(ByVal strCtlName As String, ByVal lstCtlConfig As ArrayList) As Boolean
        If lstCtlConfig Is Nothing Then Return True
        Return lstCtlConfig.Contains(strCtlName)
    End Function

End Class
