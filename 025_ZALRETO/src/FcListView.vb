' A ListView subclass that fills itself from DataSet, DataTable or DataView rows, pages through a
' DataSet by copying one page of rows into a cloned set, and exports, saves or reloads its visible
' cell text. Every fill passes through the three-argument DataView overload of AddItemToLv. That
' overload clears the items, builds one item per row, reapplies stored column widths and reselects
' the row whose Tag matches the tag that OnSelectedIndexChanged last recorded. Column widths are
' written to an INI section named after the hosting form whenever a width changes, except while
' ReadListViewWidth is applying them under m_bIsAdding. Most failures are caught and left in
' LastError or LastError1 rather than thrown.
Imports DalteTia
Imports DalteTia.LogModule
Public Class FCListView
    Inherits ListView
    Implements IControlFind
    ''' <summary>
    ''' Direction passed to MoveItems; 上移 has value 0 and 下移 has value 1, matching the flag numbers
    ''' noted on MoveItems.
    ''' </summary>
    Public Enum 移动方向
        上移
        下移
    End Enum

#Region "私有数据成员"
    Private m_colSel As Color = ZALRETOCommon.SELECTBACKCOLOR
    Private m_colUnSel As Drawing.Color = ZALRETOCommon.UNSELECTBACKCOLOR
    Private m_colBG As Color = ZALRETOCommon.BACKCOLOR
    ''' <summary>
    ''' Colour painted by SetAlternatingBG on even-indexed rows (0, 2, 4 and so on) while
    ''' AlternatingShowColor is on.
    ''' </summary>
    Private m_AlternatingBG As Color = ZALRETOCommon.ALTERNATINGBACKCOLOR
    Private m_lvSelItem As ListViewItem
    Private m_strLastError As String '最后一次错误
    ''' <summary>
    ''' Polled between every cell in Exp2ExcelNoByExcel, and reset to False by Exp2Excel before its
    ''' progress dialog opens, so a cancel from an earlier export does not carry over.
    ''' </summary>
    Private m_bIsCancelExp As Boolean = False '是否取消导出
    Private m_IsFirstPage As Boolean = True   '是否第一页
    Private m_IsLastPage As Boolean = True    '是否最后一页
    ''' <summary>
    ''' Set by RefreshPageParams to the ceiling of the row count divided by m_iPerPageNum; an empty
    ''' table gives 0, so any requested page then counts as the last.
    ''' </summary>
    Private m_iPageCount As Integer = 1       '总页数
    Private m_iPerPageNum As Integer = 20     '每页行数
    Private m_iCurPageNum As Integer = 1      '当前页
    Private m_bAlternatingShowColor As Boolean = False '奇偶行显示不同的背景色
    ''' <summary>
    ''' Passed to the export-log callback in Exp2Excel; it is assigned only in SaveDataToFile, from
    ''' the data file's base name.
    ''' </summary>
    Private m_strCtlName As String
    Private m_bShowColumnMenu As Boolean = True  '单击表头是否弹出定位菜单
    Private m_lvSelItems As SelectedListViewItemCollection '多次选择的Item
    ''' <summary>
    ''' True while SelectAll or UnSelectAll walk the items, so OnSelectedIndexChanged neither forces
    ''' single selection nor recolours every row for each item they touch.
    ''' </summary>
    Private m_bSelAll As Boolean = False
    ''' <summary>
    ''' Header index recorded by OnColumnClick before the menu opens, then handed to the find form
    ''' as its starting column.
    ''' </summary>
    Private m_iCurClickColumn As Integer    '当前单击过的列
    ''' <summary>
    ''' Raised while ReadListViewWidth applies stored widths, so OnColumnWidthChanged does not write
    ''' each one straight back to the INI file.
    ''' </summary>
    Private m_bIsAdding As Boolean = False '是否正在循环添加项目
    ''' <summary>
    ''' Save target for column widths; ReadListViewWidth reads ZALRETOCommon.ListViewWidthFile
    ''' directly, and because this field starts with that value, both refer to the same file.
    ''' </summary>
    Private m_strWidthIniFileName As String = ZALRETOCommon.ListViewWidthFile '列宽保存在那个文件,默认时为系统文件
    Private m_sLastError As YWMessage
    Private m_strDataFileName As String '数据存放文件路径
    Private m_bSelectLastSel As Boolean = True '是否在添加完成后选中上次选中行
    ''' <summary>
    ''' Tag of the focused item, recorded on each selection change and compared with every new row's
    ''' Tag during AddItemToLv to choose the row to reselect.
    ''' </summary>
    Private m_objLastSelItemTag As Object = Nothing '记录上次选中行的值
#End Region

    Public Sub New()
        Me.BackColor = ZALRETOCommon.BACKCOLOR
    End Sub

#Region "属性"
    '在添加listviewitem的时候,是否每隔一行让背景色不同
    Public Property AlternatingShowColor() As Boolean
        Get
            Return m_bAlternatingShowColor
        End Get
        Set(ByVal Value As Boolean)
            m_bAlternatingShowColor = Value
        End Set
    End Property

    '如果此属性设置为true，单击一列的表头后会弹出一个菜单，用来实现定位查询相关动作
    '如果设置为False，将不会弹出任何菜单
    Public WriteOnly Property ShowViewMenu() As Boolean
        Set(ByVal Value As Boolean)
            m_bShowColumnMenu = Value
        End Set
    End Property

    '取消导出，在导出过程中可以按钮或其他方式设置为true,以取消导出
    Public WriteOnly Property IsCancelExp() As Boolean
        Set(ByVal value As Boolean)
            m_bIsCancelExp = value
        End Set
    End Property

    '最后一次错误
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    '页面属性
    '是否第一页
    Public ReadOnly Property IsFirstPage() As Boolean
        Get
            Return m_IsFirstPage
        End Get
    End Property

    '是否最后一页
    Public ReadOnly Property IsLastPage() As Boolean
        Get
            Return m_IsLastPage
        End Get
    End Property

    '总页数
    Public ReadOnly Property PageNum() As Integer
        Get
            Return m_iPageCount
        End Get
    End Property

    '每页行数
    Public Property PerPageNum() As Integer
        Get
            Return m_iPerPageNum
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative sizes fall back to 20, so the division in RefreshPageParams and the
            ' row range in GotoPage always use a positive page size.
            If Value <= 0 Then
                m_iPerPageNum = 20
            Else
                m_iPerPageNum = Value
            End If
        End Set
    End Property

    '当前页码
    Public ReadOnly Property CurPageNum() As Integer
        Get
            Return m_iCurPageNum
        End Get
    End Property

    '单选时,获取选中的唯一行
    Public ReadOnly Property SingleSelItem() As ListViewItem
        Get
            If SelectedItems Is Nothing OrElse SelectedItems.Count <= 0 Then
                Return Nothing
            Else
                Return SelectedItems(0)
            End If
        End Get
    End Property
#End Region

#Region "公有方法"
    '移动行
    'flag = 0 上移  flag = 1 下移
    Public Sub MoveItems(ByVal flag As 移动方向)
        '移动,只能一行一行的移
        Dim iCount As Integer = SelectedIndices.Count
        ' Nothing selected: the user is told to choose rows and the list is left unchanged.
        If iCount < 1 Then
            MsgBox("请选择要移动的行!")
            Exit Sub
        End If

        Dim IdxPre As Integer                'Idx = index
        Dim IdxAfter As Integer
        Dim objItem As ListViewItem
        ' Instead of moving the selected items, the single row just outside the selection is taken
        ' out and reinserted on the other side. Moving up with indices 2, 3, 4 selected: IdxPre is
        ' 1 and IdxAfter is 4. Removing row 1 shifts the block to 1..3, and inserting at 4 places
        ' the old row 1 after it. For a contiguous selection, the block thus moves one row.
        Select Case flag
            Case 移动方向.上移
                '如果要向前移动,则数小的一行是当前选择的
                IdxPre = SelectedIndices(0) - 1
                ' The selection already starts at row 0, so there is no row above to swap.
                If IdxPre < 0 Then Exit Sub
                IdxAfter = SelectedIndices(iCount - 1)
            Case 移动方向.下移
                ' Moving down with 2, 3, 4 selected: row 5 is removed and reinserted at 2, leaving
                ' the block at 3..5.
                IdxPre = SelectedIndices(iCount - 1) + 1
                ' The selection already ends at the last row, so there is no row below to swap.
                If IdxPre > Items.Count - 1 Then Exit Sub
                IdxAfter = SelectedIndices(0)
        End Select
        objItem = Items(IdxPre)
        Items.RemoveAt(IdxPre)
        Items.Insert(IdxAfter, objItem)
        EnsureVisible(IdxAfter)
    End Sub

    '删除行
    Public Sub DeleteItems()
        Dim iCount As Integer = SelectedIndices.Count
        Dim i As Integer
        BeginUpdate()
        ' Works from the highest selected index down; removing a lower row first would shift the
        ' later indices and delete the wrong rows.
        For i = iCount - 1 To 0 Step -1
            Items.RemoveAt(SelectedIndices(i))
        Next
        EndUpdate()
    End Sub

    '将数据添加到控件中
    '因为对于树等控件,无法直接用数据源插入

    '使用DataSet第一个表插入
    Public Sub AddItemToLv(ByVal ds As DataSet)
        ' The DataSet overloads use only the first table, and the DataTable overloads use its
        ' DefaultView. A DataSet with no tables therefore throws here, before the main overload's
        ' error handling.
        AddItemToLv(ds.Tables(0), Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal ds As DataSet, ByVal strCols() As String)
        AddItemToLv(ds.Tables(0), strCols, Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal ds As DataSet, ByVal strCols() As String, ByVal strTags() As String)
        AddItemToLv(ds.Tables(0), strCols, strTags)
    End Sub

    '使用DataTable插入
    Public Sub AddItemToLv(ByVal dt As DataTable)
        ' Going through DefaultView means any sort or row filter set on that view decides which
        ' rows appear and in what order.
        AddItemToLv(dt.DefaultView, Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal dt As DataTable, ByVal strCols() As String)
        AddItemToLv(dt.DefaultView, strCols, Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal dt As DataTable, ByVal strCols() As String, ByVal strTags() As String)
        AddItemToLv(dt.DefaultView, strCols, strTags)
    End Sub

    '注意:这里对于要添加的数据内容的内容需要自己处理
    Public Sub AddItemToLv(ByVal dv As DataView)
        AddItemToLv(dv, Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal dv As DataView, ByVal strCols() As String)
        AddItemToLv(dv, strCols, Nothing)
    End Sub

    Public Sub AddItemToLv(ByVal dv As DataView, ByVal strCols() As String, ByVal strTags() As String)
        ' The background is reset on every fill, so colours set elsewhere do not survive a reload.
        Me.BackColor = ZALRETOCommon.BACKCOLOR
        Dim it As ListViewItem = Nothing
        Dim itPre As ListViewItem = Nothing
        Dim bUpdating As Boolean = False

        ' Cleared before the Nothing check, which is how GotoPage empties the list by passing a
        ' Nothing view.
        Items.Clear()
        Try
            If dv IsNot Nothing Then
                Dim dvTmp As DataView = dv
                Dim drItem As DataRow
                BeginUpdate()
                ' Tracks whether BeginUpdate is still open, so the catch block can end it and let
                ' the control repaint after a failure.
                bUpdating = True
                drItem = Nothing
                Dim i, j As Integer
                For i = 0 To dvTmp.Count - 1
                    drItem = dvTmp.Item(i).Row
                    ' Without column names, every table column is shown in table order: column 0
                    ' becomes the item text and the rest become subitems. A row (1, "x", DBNull)
                    ' gives "1", "x" and an empty cell, since DBNull converts to an empty string.
                    If strCols Is Nothing Then
                        '没有设置第一类属性的时候,自动添加所有字段
                        it = Items.Add(drItem.Item(0).ToString)
                        it.Tag = GetLvTag(drItem, strTags)
                        SetAlternatingBG(it)


                        For j = 1 To dvTmp.Table.Columns.Count - 1
                            it.SubItems.Add(drItem.Item(j).ToString)
                        Next
                    Else
                        '按照要求添加字段
                        it = Items.Add(GetLvValue(drItem, strCols(0)).ToString)
                        it.Tag = GetLvTag(drItem, strTags)
                        SetAlternatingBG(it)
                        For j = 1 To strCols.Length - 1
                            it.SubItems.Add(GetLvValue(drItem, strCols(j)).ToString)
                        Next
                    End If
                    ' Compared on every row, so if several rows match the remembered tag, the last
                    ' one is the one reselected.
                    If m_objLastSelItemTag IsNot Nothing AndAlso it.Tag IsNot Nothing Then
                        Dim bIsSameLastSel As Boolean = clsString.CompareObject(m_objLastSelItemTag, it.Tag)
                        If bIsSameLastSel Then
                            itPre = it
                        End If
                    End If

                Next
                EndUpdate()
                bUpdating = False
                Me.Refresh()
                dvTmp = Nothing

            End If
            ' Widths are reapplied after every fill, including an empty one, because filling does
            ' not touch the column headers.
            Call ReadListViewWidth()
            ' Reselection happens only when SelectLastSel is on and a matching row was found;
            ' EnsureVisible scrolls that row into view.
            If m_bSelectLastSel Then
                If itPre IsNot Nothing Then
                    Dim index As Integer = Items.IndexOf(itPre)
                    Items(index).Selected = True
                    Items(index).EnsureVisible()
                End If
            End If
        Catch ex As Exception
            ' The full exception text is kept for LastError, and any items added before the
            ' failure stay in the list.
            m_strLastError = ex.ToString
            Debug.WriteLine(String.Format("FCListView: {0}", ex.ToString))
            If bUpdating Then EndUpdate()
        End Try
    End Sub

    Private Function GetLvTag(ByVal dr As System.Data.DataRow, ByVal strTags() As String) As Object
        ' Without tag names, the Tag is the source DataRow itself. With them, it is a String array
        ' of the named values in order, and a missing name contributes the placeholder text.
        If strTags Is Nothing Then Return dr
        Dim res As New List(Of String)
        For Each strTag In strTags
            res.Add(GetLvValue(dr, strTag).ToString)
        Next
        Return res.ToArray
    End Function

    Private Function GetLvValue(ByVal dr As DataRow, ByVal strCol As String) As Object
        ' An empty or Nothing name, or one absent from the row's table, returns a text naming the
        ' field. That way a wrong name shows up in the cell instead of throwing.
        If String.IsNullOrEmpty(strCol) OrElse dr.Table.Columns.Contains(strCol) = False Then
            Return String.Format("不包含字段[{0}]", strCol)
        Else
            Return dr.Item(strCol)
        End If
    End Function

    '当前行的指定列的值是否包含某个值
    Public Function IsValContains(ByVal index As Integer, ByVal strVal As String) As Boolean
        ' Checks column index in every item, not only the selected one, using an exact
        ' case-sensitive text match; an index beyond an item's subitems throws and is not caught.
        For Each item As ListViewItem In Items
            If item.SubItems(index).Text = strVal Then
                Return True
            End If
        Next
        Return False
    End Function

    '将ListView的值填入到DataTable中
    '注意:除了第一行数据外,其他行的数据类型都为String
    Public Function AddItemToDs(ByRef dt As DataTable, ByVal strCol() As String) As Boolean
        ' Each item adds one row, with subitem i going into the column named strCol(i). Every
        ' value is assigned as text, and the DataTable converts it to the column's type. An
        ' unconvertible value, a name not in dt or a short item throws, and the method returns
        ' False, keeping the rows already added.
        Try
            For Each item As ListViewItem In Items
                With dt
                    Dim dr As DataRow = .NewRow
                    For i As Integer = 0 To strCol.Length - 1
                        dr.Item(strCol(i)) = item.SubItems.Item(i).Text
                    Next
                    .Rows.Add(dr)
                End With
            Next
            Return True
        Catch ex As Exception
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function
#End Region

#Region "重载函数"
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub

#End Region

#Region "选择所有或取消所有"
    Public Sub SelectAll()
        ' MultiSelect is switched back on here because OnSelectedIndexChanged turns it off after
        ' ordinary selection changes; each item is then coloured directly instead of by that
        ' handler.
        m_bSelAll = True
        MultiSelect = True
        For Each pitem As ListViewItem In Items
            pitem.Selected = True
            If CheckBoxes Then
                pitem.Checked = True
            End If
            ZALRETOCommon.SetSelectedColor(pitem)
        Next
        m_bSelAll = False
    End Sub

    Public Sub UnSelectAll()
        m_bSelAll = True
        For Each pitem As ListViewItem In Items
            pitem.Selected = False
            If CheckBoxes Then
                pitem.Checked = False
            End If
            ZALRETOCommon.SetUnSelectedColor(pitem)
            ' Applied after the unselected colour so that even rows get their stripe back when
            ' alternating colours are on.
            SetAlternatingBG(pitem)
        Next
        m_bSelAll = False
    End Sub


    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        ' Any selection change not made by SelectAll or UnSelectAll turns MultiSelect off, so only
        ' one row stays selectable until SelectAll is called again.
        If Not m_bSelAll Then
            MultiSelect = False
        End If

        Dim pItem As ListViewItem = Nothing
        If Not m_bSelAll Then
            ' Every item is recoloured on each change, so the cost grows with the number of items
            ' rather than the number that changed.
            For Each pItem In Items
                If SelectedItems.Contains(pItem) = True Then
                    ZALRETOCommon.SetSelectedColor(pItem)
                Else
                    ZALRETOCommon.SetUnSelectedColor(pItem)
                End If
            Next
        End If

        ' The tag comes from FocusedItem, which can differ from the first selected item; no
        ' focused item clears the remembered tag, so the next fill reselects nothing.
        Dim pItemLast As ListViewItem = FocusedItem
        If pItemLast IsNot Nothing Then
            m_objLastSelItemTag = pItemLast.Tag
        Else
            m_objLastSelItemTag = Nothing
        End If
        MyBase.OnSelectedIndexChanged(e)
    End Sub
#End Region

#Region "导出到EXCEL"
    Public Sub Exp2Excel()
        ' Without the export permission, the message is both stored and shown, and no file dialog
        ' opens.
        If Not sharedParasLib.IsCanExpXls Then
            m_strLastError = "您没有导出xls的权限"
            MessageShow.ShowMsg(m_strLastError, MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        '打开另存为文件对话框
        Dim strFileName As String = UICommon.LocalSel.SaveFile("Excel文件", "*.xls")
        ' An empty name from the save dialog ends the export without opening the progress form.
        If strFileName = String.Empty Then Exit Sub
        Dim frmExp As New frm导出文件进度
        frmExp.FileName = strFileName
        frmExp.OpObject = Me
        m_bIsCancelExp = False
        ' The progress form receives this control and the target name; only an OK result leads to
        ' logging and the offer to open the file.
        Dim dlgResult As Windows.Forms.DialogResult = frmExp.ShowDialog
        frmExp.Dispose()
        If dlgResult = Windows.Forms.DialogResult.OK Then
            '标记写入XLS导出日志
            If sharedParasLib.IsWriteExpXlsLog Then
                Dim bContent() As Byte = Nothing
                ' When logging is required, the whole exported file is read and passed to the
                ' callback with the system, application and staff values and m_strCtlName. A False
                ' return deletes the file, so no unlogged export is left on disk.
                bContent = FileLib.ReadFile(strFileName)
                If Not sharedParasLib.WriteLogWhenExpXlsFun.Invoke(sharedParasLib.SysName, sharedParasLib.AppName, sharedParasLib.StaffID, sharedParasLib.StaffName, m_strCtlName, bContent) Then
                    '写入失败时删除导出成功的文件
                    FileLib.DeleteFile(strFileName)
                    MessageShow.ShowMsg("写入XLS导出日志失败,导出XLS操作终止", MessageShow.MsgStyle.Warning)
                    Exit Sub
                End If
            End If
            If MessageShow.ShowMsg("导出成功!是否打开文件?", MessageShow.MsgStyle.YesNo) = MsgBoxResult.Yes Then
                FileLib.ViewFileFromPath(Me.Handle.ToInt32, strFileName)
            End If
        Else
            ' Any non-OK result shows the last recorded error if there is one.
            If m_strLastError <> String.Empty Then MessageShow.ShowMsg(m_strLastError, MessageShow.MsgStyle.Warning)
        End If
    End Sub

    '不通过EXCEL导出数据
    Public Function Exp2ExcelNoByExcel(ByVal FileName As String, ByVal pb As ProgressBar) As Boolean
        Dim exlFile As cExcelFile = Nothing
        Try
            Dim iCol As Integer
            iCol = 0
            ' Every progress update goes through pb.Invoke, so this method can be called from a
            ' thread other than the one that owns the progress bar.
            pb.Invoke(New MethodInvoker(Sub() pb.Minimum = 0))
            ' The maximum counts one step per header and per cell plus the two fixed jumps of 5.
            ' With 3 columns and 10 items it is 3 * 11 + 10 = 43, reached as 5 + 3 headers + 30
            ' cells + 5.
            pb.Invoke(New MethodInvoker(Sub() pb.Maximum = Columns.Count * (Items.Count + 1) + 10))
            If m_bIsCancelExp Then
                m_strLastError = "用户取消!"
                Return False
            End If
            exlFile = New cExcelFile
            exlFile.CreateFile(FileName)
            With exlFile
                .SetMargin(cExcelFile.MarginTypes.xlsLeftMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlsRightMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlsTopMargin, 1.5)
                .SetMargin(cExcelFile.MarginTypes.xlsBottomMargin, 1.5)

                '设置打印字体格式
                .SetFont("宋体", "12", cExcelFile.FontFormatting.None)
                '设置标题字体格式
                .SetFont("宋体", "12", cExcelFile.FontFormatting.Bold)


                pb.Invoke(New MethodInvoker(Sub() pb.Value = 5))
                If m_bIsCancelExp Then
                    m_strLastError = "用户取消!"
                    Return False
                End If

                '写入标题
                Dim bIsNumber As Boolean = False
                For colIdx As Integer = 0 To Columns.Count - 1
                    If m_bIsCancelExp Then
                        m_strLastError = "用户取消!"
                        Return False
                    End If
                    ' Pixel widths are divided by 6 to get sheet column widths, and CShort rounds
                    ' the result: 120 gives 20 and 125 gives 21. Sheet columns are 1-based, hence
                    ' colIdx + 1.
                    .SetColumnWidth(colIdx + 1, colIdx + 1, CShort(Columns(colIdx).Width / 6))
                    ' Headers go in row 1 using the header font.
                    .WriteValue(cExcelFile.ValueTypes.xlsString, cExcelFile.CellFont.Header, _
                        cExcelFile.CellAlignment.xlsCenterAligned, cExcelFile.CellHiddenLocked.NoChange, 1, colIdx + 1, Columns(colIdx).Text)
                    pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                Next

                '写入内容
                Dim iNumVal As Double
                Dim strVal As String
                If Items.Count > 0 Then     '避免在没有行时下面的for中参数出错
                    For iRow As Integer = 0 To Items.Count - 1
                        iCol = 0
                        Do While iCol < Columns.Count
                            If m_bIsCancelExp Then
                                m_strLastError = "用户取消!"
                                Return False
                            End If
                            bIsNumber = False
                            ' Any text that Double.Parse accepts under the current culture is
                            ' written as a number, and everything else as text. "12.5" becomes
                            ' numeric, "12a" or an empty cell stays text, and "007" is stored as
                            ' the number 7.
                            strVal = Items(iRow).SubItems(iCol).Text
                            Try
                                iNumVal = Double.Parse(strVal)
                                bIsNumber = True
                            Catch ex As Exception
                                bIsNumber = False
                            End Try
                            If bIsNumber Then
                                ' Item rows start at sheet row 2, below the header row.
                                .WriteValue(cExcelFile.ValueTypes.xlsNumeric, cExcelFile.CellFont.Body, _
                                 cExcelFile.CellAlignment.xlsCenterAligned, cExcelFile.CellHiddenLocked.NoChange, iRow + 2, iCol + 1, iNumVal)
                            Else
                                .WriteValue(cExcelFile.ValueTypes.xlsString, cExcelFile.CellFont.Body, _
                                 cExcelFile.CellAlignment.xlsCenterAligned, cExcelFile.CellHiddenLocked.NoChange, iRow + 2, iCol + 1, strVal)
                            End If

                            iCol = iCol + 1
                            pb.Invoke(New MethodInvoker(Sub() pb.Value += 1))
                        Loop
                    Next
                End If
                If m_bIsCancelExp Then
                    m_strLastError = "用户取消!"
                    Return False
                End If
                .CloseFile()
                pb.Invoke(New MethodInvoker(Sub() pb.Value += 5))
            End With

            Return True
        Catch ex As Exception
            ' Any failure, including a short item missing a subitem, ends the export with the
            ' exception text after a leading failure message.
            m_strLastError = "导出失败!" & vbCrLf & ex.ToString
            Return False
        Finally
            ' CloseFile does nothing once the file is closed; a cancel or an error closes it here.
            If exlFile IsNot Nothing Then exlFile.CloseFile()
        End Try
    End Function

#End Region

#Region "向其他listview中移动列表项"
    Public Function MoveToDesListView(ByRef desLv As ListView) As Boolean
        Dim cCount As Integer
        cCount = SelectedIndices.Count
        Dim iIndex As Integer
        Dim lvItemClone As ListViewItem
        ' Walks from the highest selected index down so removing one row never shifts the indices
        ' still to be moved. As a result, the target receives the items in reverse order:
        ' selecting rows 1 and 3 appends row 3 first.
        For i As Integer = cCount - 1 To 0 Step -1
            iIndex = SelectedIndices(i)
            ' A clone is added because the original item still belongs to this list until it is
            ' removed on the next step.
            lvItemClone = CType(Items(iIndex).Clone, ListViewItem)
            '移动到目标listview
            desLv.Items.Add(lvItemClone)
            '从原来的Listview中删除
            Items.RemoveAt(iIndex)
        Next
        Return True
    End Function

#End Region

#Region "传入DataRow和字段信息后,显示数据"
    Public Function ShowDataPro(ByVal dr As DataRow, ByVal strCols() As String) As Boolean
        ' At least two names are required; only the first two become headers, added on every call
        ' with width -1 so each is sized by the control.
        If dr Is Nothing OrElse strCols Is Nothing OrElse strCols.Length < 2 Then
            m_strLastError = "要显示的属性为空!"
            Return False
        End If

        '添加所有列
        For i As Integer = 0 To 1
            Columns.Add(strCols(i), -1, HorizontalAlignment.Left)
        Next
        ' The row is turned into a table by clsDataSource; a Nothing result passes that helper's
        ' error on as this control's LastError.
        Dim dt As DataTable = clsDataSource.ChangeDRToDT(dr)
        If dt Is Nothing Then
            m_strLastError = clsDataSource.LastError
            Return False
        End If
        ' Called without column names, so every column of the converted table is shown in table
        ' order.
        AddItemToLv(dt)
        Return True
    End Function
#End Region

#Region "单击表头的列弹出设置菜单"
    Private Sub ColSetMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim menuClick As MenuItem = CType(sender, MenuItem)
        ' Dispatches on the menu caption, so this text must stay identical to the caption built in
        ' OnColumnClick.
        Select Case menuClick.Text
            Case "查询定位(&F)..."
                Dim frmFindVar As New Frm查询定位
                With frmFindVar
                    .uGrid = Me
                    .CurSelCol = m_iCurClickColumn
                    ' The find form is owned by the top-level form and shown modeless, so the list
                    ' stays usable while it is open.
                    .Owner = CType(TopLevelControl, Form)
                    .Show()
                End With
        End Select
    End Sub

    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        m_iCurClickColumn = e.Column
        If m_bShowColumnMenu Then
            ' A new one-entry menu is built on each header click and shown at the mouse position;
            ' the base call afterwards still raises ColumnClick for other handlers.
            Dim menuLv As New ContextMenu()
            Dim menuSetItem As New MenuItem("查询定位(&F)...", AddressOf ColSetMenuClick)
            menuLv.MenuItems.Add(menuSetItem)
            menuLv.Show(Me, PointToClient(MousePosition))
        End If
        MyBase.OnColumnClick(e)
    End Sub
#End Region

#Region "实现查询定位功能"
    Private Function FindItemByStr(ByVal strInput As String) As Boolean
        If Items.Count = 0 Then Return False
        Dim iCurSel As Integer
        ' The search starts just after the first selected row, so repeated calls step forward
        ' through matches. It does not wrap: once past the last match, it returns False.
        If SelectedItems.Count = 0 Then iCurSel = -1 Else iCurSel = SelectedItems(0).Index
        Dim strInputPY As String = strInput.ToUpper

        For i As Integer = iCurSel + 1 To Items.Count - 1
            For j As Integer = 0 To Items(i).SubItems.Count - 1
                ' Zero-width columns are skipped, so hidden columns never produce a match.
                If Columns(j).Width = 0 Then Continue For
                Dim strItemText As String = Items(i).SubItems(j).Text.ToUpper
                ' The upper-cased cell text is checked against the input as typed, and the text
                ' returned by clsString.GetPYByZW for that cell against the upper-cased input.
                If clsString.IsStrContains(strItemText, strInput) _
                OrElse clsString.IsStrContains(clsString.GetPYByZW(strItemText), strInputPY) Then
                    Items(i).Selected = True
                    EnsureVisible(i)
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Sub RefreshPageParams(ByVal iPage As Integer, ByVal ds As DataSet)
        '计算总页数
        If ds Is Nothing OrElse ds.Tables(0) Is Nothing Then
            m_iPageCount = 1
        Else
            ' For example, 45 rows at 20 per page give Ceiling(2.25) = 3 pages; page 3 is then the
            ' last page and not the first.
            m_iPageCount = CInt(Math.Ceiling(ds.Tables(0).Rows.Count / m_iPerPageNum))
        End If

        ' A page number of 0 or below counts as the first page, and the number is stored unchanged
        ' as CurPageNum.
        If iPage <= 1 Then
            m_IsFirstPage = True
        Else
            m_IsFirstPage = False
        End If

        If iPage >= m_iPageCount Then
            m_IsLastPage = True
        Else
            m_IsLastPage = False
        End If
        '设置当前页码
        m_iCurPageNum = iPage
    End Sub

    '翻页
    Public Function GotoPage(ByVal iPage As Integer, ByVal ds As DataSet, Optional ByVal strCol() As String = Nothing) As Boolean
        RefreshPageParams(iPage, ds)
        If ds Is Nothing Then
            ' CType selects the DataView overload, which clears the list and reapplies widths when
            ' there is no data.
            AddItemToLv(CType(Nothing, DataView), strCol)
            Return True
        End If
        ' Clone copies the table structure without rows, so the page is built as a separate set
        ' and the source rows are left alone.
        Dim nds As DataSet = ds.Clone
        ' Page 2 at 20 rows per page copies source rows 20..39. With 45 rows, page 3 stops after
        ' row 44 at the Exit For. Pages below 1 are clamped to start at row 0.
        Dim iIdx As Integer = m_iPerPageNum * (iPage - 1)
        If iIdx < 0 Then iIdx = 0
        For i As Integer = iIdx To iIdx + m_iPerPageNum - 1
            Try
                If i > ds.Tables(0).Rows.Count - 1 Then Exit For
                Dim drNew As DataRow = nds.Tables(0).Rows.Add
                For j As Integer = 0 To nds.Tables(0).Columns.Count - 1
                    drNew(j) = ds.Tables(0).Rows(i).Item(j)
                Next
                ' Accepting after each row means a later failure's RejectChanges removes only the
                ' failed, still-added row, not the rows already copied.
                nds.Tables(0).AcceptChanges()
            Catch ex As Exception
                nds.Tables(0).RejectChanges()
            End Try
        Next
        ' No tag names are passed, so each item's Tag is a row of the page copy rather than of the
        ' caller's DataSet.
        AddItemToLv(nds, strCol)
        Return True
    End Function

#End Region

#Region "设置奇偶行背景色函数"
    Private Sub SetAlternatingBG(ByVal lvItem As ListViewItem)
        ' Only even-indexed rows are painted, using the index the item has at the time of the
        ' call; odd rows keep whatever colour they already had.
        If m_bAlternatingShowColor Then
            '设置不同的背景色
            If lvItem.Index Mod 2 = 0 Then
                lvItem.BackColor = m_AlternatingBG
            End If
        End If
    End Sub
#End Region

#Region "获取项的所有属性值"
    Public Function GetItemValues(ByVal pItem As ListViewItem) As String()
        Dim iMaxCount, i As Integer
        ' SubItems includes the item's own text at position 0, so the array holds every cell in
        ' column order.
        iMaxCount = pItem.SubItems.Count
        Dim strVals(iMaxCount - 1) As String
        For i = 0 To iMaxCount - 1
            strVals(i) = pItem.SubItems(i).Text
        Next
        Return strVals
    End Function

#End Region

#Region "查找"
    Public Sub FindItem(ByVal strValue As String) Implements IControlFind.FindItem
        ' Entry point required by IControlFind; empty input is rejected with a prompt before any
        ' search.
        If String.IsNullOrEmpty(strValue) Then
            MessageShow.ShowMsg("请输入一个查找值.", MessageShow.MsgStyle.OK)
            Exit Sub
        End If
        If Not FindItemByStr(strValue) Then
            MessageShow.ShowMsg("查找完毕,没发现符合条件的纪录.", MessageShow.MsgStyle.OK)
        End If
    End Sub
#End Region

#Region "保存和读取列宽"
    Private Function SaveListViewWidth() As Boolean '保存列宽
        Try
            Dim strIniFileName As String = m_strWidthIniFileName
            ' With no INI file configured, the method reports success without writing anything.
            If String.IsNullOrEmpty(strIniFileName) Then Return True
            Dim strFormName As String = UICommon.CtrlFun.GetFormByCtrl(Me).Name
            Dim strLvName As String = Name
            Dim lsWidth As New List(Of String)
            For i As Integer = 0 To Columns.Count - 1
                lsWidth.Add(Columns(i).Width.ToString)
            Next
            ' Stored under a section named after the hosting form, with a key named after this
            ' control, as comma-joined widths such as "80,120,0". Each change rewrites the whole
            ' list.
            Call FileLib.WriteIniKey(strIniFileName, strFormName, strLvName, String.Join(",", lsWidth.ToArray))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function ReadListViewWidth() As Boolean '读取列宽
        Try
            Dim strIniFileName As String = ZALRETOCommon.ListViewWidthFile
            If String.IsNullOrEmpty(strIniFileName) Then Return True
            Dim strFormName As String = UICommon.CtrlFun.GetFormByCtrl(Me).Name
            Dim strLvName As String = Name
            Dim strWidths As String = FileLib.GetIniKey(strIniFileName, strFormName, strLvName)
            If String.IsNullOrEmpty(strWidths) Then Return True
            Dim strSubs() As String = clsString.Split(strWidths, ",")
            m_bIsAdding = True
            ' Only the overlap is applied: a stored "80,120,0" with two columns sets 80 and 120,
            ' and columns beyond the stored count keep their width.
            Dim iMin As Integer = Math.Min(strSubs.Length, Columns.Count)
            For i As Integer = 0 To iMin - 1
                ' A stored 0 hides the column, which also keeps FindItemByStr from searching it.
                Columns(i).Width = CInt(strSubs(i))
            Next
            m_bIsAdding = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

    Public ReadOnly Property LastError1() As DalteTia.LogModule.YWMessage
        Get
            ' Filled only by SaveDataToFile and ReadDataFromFile; the other methods report through
            ' LastError.
            Return m_sLastError
        End Get
    End Property

    '设置和获取数据存放的文件路径
    Public Property DataFileName() As String
        Get
            Return m_strDataFileName
        End Get
        Set(ByVal value As String)
            m_strDataFileName = value
        End Set
    End Property

    '将数据保存到指定的文件
    Public Function SaveDataToFile(ByVal strFileName As String) As Boolean
        Try
            If String.IsNullOrEmpty(strFileName) Then
                m_sLastError.Type = 消息类型.Warning
                m_sLastError.Message = "存放数据文件路径为空!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
            '自动获取控件名称作为曾经添加的名称
            m_strCtlName = System.IO.Path.GetFileNameWithoutExtension(strFileName)
            '创建一个DataSet，保存到文件
            Dim ds As New DataSet
            ds.Tables.Add(New DataTable)
            Dim dt As DataTable = ds.Tables(0)
            For Each col As ColumnHeader In Me.Columns
                ' One string column is created per header, named by the header text; two headers
                ' with the same text make Add throw, and the save returns False.
                dt.Columns.Add(col.Text, GetType(String))
            Next
            dt = Nothing

            Dim nRowCount As Integer
            Dim dr As DataRow = Nothing
            nRowCount = Me.Columns.Count
            dt = ds.Tables(0)
            For Each item As ListViewItem In Me.Items
                dr = dt.NewRow()
                For i As Integer = 0 To nRowCount - 1
                    ' Each item must have at least as many subitems as there are columns,
                    ' otherwise the index throws and the save fails.
                    dr.Item(i) = item.SubItems(i).Text
                Next
                dt.Rows.Add(dr)
            Next
            dt = Nothing
            ds.AcceptChanges()
            ' The schema is written with the data so that ReadDataFromFile's ReadSchema restores
            ' the same column names.
            ds.WriteXml(strFileName, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.IO
            m_sLastError.Message = "保存数据到文件出现异常!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End Try
    End Function

    Public Function SaveDataToFile() As Boolean
        Return SaveDataToFile(m_strDataFileName)
    End Function

    '从指定的文件读取数据
    Public Function ReadDataFromFile(ByVal strFileName As String) As Boolean
        Try
            If String.IsNullOrEmpty(strFileName) Then
                m_sLastError.Type = 消息类型.Warning
                m_sLastError.Message = "存放数据文件路径为空!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
            If Not FileLib.IsFileExists(strFileName, FileLib.路径判断条件.文件) Then
                m_sLastError.Type = 消息类型.Warning
                m_sLastError.Message = "存放数据文件路径不存在!"
                m_sLastError.DetailMsg = m_sLastError.Message
                Return False
            End If
            '创建一个DataSet，加载文件
            Dim ds As New DataSet
            Dim xmlSettings As New System.Xml.XmlReaderSettings
            ' DTDs are prohibited and no resolver is set, so a file declaring a DTD or referring
            ' to external resources fails to load and ends in the catch block.
            xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            xmlSettings.XmlResolver = Nothing
            Using xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(strFileName, xmlSettings)
                ds.ReadXml(xmlReader, XmlReadMode.ReadSchema)
            End Using

            Dim itemNew As ListViewItem = Nothing
            Dim nCount As Integer = Me.Columns.Count
            Dim strTitle, strVal As String
            strTitle = String.Empty
            strVal = String.Empty
            ' Rows are appended to the existing items without clearing them, and the columns must
            ' already exist, because nothing here adds headers.
            For Each dr As DataRow In ds.Tables(0).Rows
                itemNew = Me.Items.Add(String.Empty)
                For index As Integer = 0 To nCount - 1
                    itemNew.SubItems.Add(String.Empty)
                    strTitle = Me.Columns(index).Text
                    ' Values are matched to columns by header text, so the column order in the
                    ' file does not matter; a header absent from the file leaves that cell empty.
                    If ds.Tables(0).Columns.Contains(strTitle) Then
                        strVal = dr(strTitle).ToString
                    Else
                        strVal = String.Empty
                    End If
                    itemNew.SubItems(index).Text = strVal
                Next
            Next
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.IO
            m_sLastError.Message = "从文件读取数据出现异常!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return False
        End Try
    End Function

    Public Function ReadDataFromFile() As Boolean
        Return ReadDataFromFile(m_strDataFileName)
    End Function

    '重载列宽设置函数
    Protected Overrides Sub OnColumnWidthChanged(ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        ' Every width change outside ReadListViewWidth is saved at once, including each step of a
        ' user dragging a column edge.
        If Not m_bIsAdding Then Call SaveListViewWidth()
        MyBase.OnColumnWidthChanged(e)
    End Sub

    ''' <summary>
    ''' When False, AddItemToLv still records matches but does not reselect the remembered row.
    ''' </summary>
    Public Property SelectLastSel() As Boolean
        Get
            Return m_bSelectLastSel
        End Get
        Set(ByVal value As Boolean)
            m_bSelectLastSel = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this before a fill chooses which row AddItemToLv reselects; Nothing means no row is
    ''' reselected.
    ''' </summary>
    Public Property LastSelItemTag() As Object
        Get
            Return m_objLastSelItemTag
        End Get
        Set(ByVal value As Object)
            m_objLastSelItemTag = value
        End Set
    End Property

End Class
