Imports AxCELL50Lib

Public Class SolvaBexTests
    Implements IDisposable

    ''' <summary>Answers every SQL with the house list, and keeps the SQL it was asked.</summary>
    Private Class TestData
        Implements IGetData
        ''' <summary>
        ''' Every SQL passed to GetDataFromDB is kept in order, so tests can check the built
        ''' statements and how many batches were sent.
        ''' </summary>
        Public ReadOnly Asked As New List(Of String)
        Public ReadOnly Table As DataTable

        Public Sub New(ByVal dt As DataTable)
            Table = dt
        End Sub

        ''' <summary>
        ''' Each SQL gets a copy of the whole table, named Table1, Table2 and so on, whatever the
        ''' SQL says. Every batch therefore returns all three houses.
        ''' </summary>
        Public Function GetDataFromDB(ByVal strSQLs() As String) As DataSet Implements IGetData.GetDataFromDB
            Asked.AddRange(strSQLs)
            Dim ds As New DataSet
            For Each strSQL As String In strSQLs
                ds.Tables.Add(Table.Copy())
                ds.Tables(ds.Tables.Count - 1).TableName = "Table" & ds.Tables.Count
            Next
            Return ds
        End Function

        Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage Implements IGetData.LastError
            Get
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The 报表 subfolder made below holds the reports. The list forms in the later tests look for
    ''' them there.
    ''' </summary>
    Private ReadOnly m_strDir As String = Path.Combine(Path.GetTempPath(), "SolvaBexTests" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_dsHouses As New DataSet

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(m_strDir, "报表"))
        ' The three houses are keyed by FWBH and carry an area, MJ. These are the fields the
        ' generated report binds.
        Dim dt As DataTable = m_dsHouses.Tables.Add("FW")
        dt.Columns.Add("FWBH", GetType(String))
        dt.Columns.Add("MJ", GetType(Double))
        dt.Rows.Add("007", 88.5)
        dt.Rows.Add("012", 120.25)
        dt.Rows.Add("015", 96.0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_strDir, True)
    End Sub

    Private Function NewReport(ByVal strName As String, ByRef co As CellOperation) As String
        Dim strFile As String = Path.Combine(m_strDir, "报表", strName & CellOperation.FileExtend)
        ' IsAskSave = False keeps the report from asking whether to save. Each report gets its own
        ' AxCell.
        co = New CellOperation With {.IsAskSave = False, .MyCell = New AxCell}
        ' CreateCellAndConfig builds the sheet for the file from the house DataSet and returns the
        ' configuration that the tests then edit.
        co.ConfigData = co.CreateCellAndConfig(strFile, m_dsHouses)
        Return strFile
    End Function

    ''' <summary>Answers the open dialogs while the test's call waits in one: each dialog's text (a message box's
    ''' message) goes to shown, and answer closes it (another form gets its first box filled with typed).</summary>
    Private Function AnswerDialogs(ByVal shown As List(Of String), ByVal answer As DialogResult, Optional ByVal typed As String = "") As Timer
        ' A Windows Forms timer ticks on the UI thread even while a modal dialog runs its own
        ' message loop. That lets it answer the dialog that blocks the caller.
        Dim t As New Timer With {.Interval = 100}
        Dim answered As New HashSet(Of Form)
        AddHandler t.Tick, Sub()
                               ' ToArray copies the open forms first, because answering a dialog
                               ' can change Application.OpenForms during the loop.
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   ' The set makes sure each modal form is answered only once. A
                                   ' form that was just given a DialogResult can still be listed
                                   ' on the next tick.
                                   If Not f.Modal OrElse Not answered.Add(f) Then Continue For
                                   Dim fld = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                   If fld Is Nothing Then
                                       shown.Add(f.Text)
                                       ' A form without msgbox_text is treated as an input dialog:
                                       ' its first TextBox receives typed before the answer closes
                                       ' it.
                                       f.Controls.OfType(Of TextBox).First().Text = typed
                                       f.DialogResult = answer
                                   Else
                                       shown.Add(CStr(fld.GetValue(f)))
                                       f.DialogResult = answer
                                   End If
                               Next
                           End Sub
        t.Start()
        ' The caller disposes the timer, which stops it, once its own call has returned.
        Return t
    End Function

    <Fact>
    Public Sub CreatedReportFillsFromSqlWithPromptedParameter()
        Dim co As CellOperation = Nothing
        Dim strFile As String = NewReport("清单", co)
        ' The generated sheet puts the field name FWBH at column 1, row 4, and the 合计 row at row
        ' 6.
        Assert.Equal("FWBH", co.MyCell.GetCellString(1, 4, 0))
        Assert.Equal("合计", co.MyCell.GetCellString(1, 6, 0))
        ' The designer adds a parameter the SQL names; filling asks for its value.
        co.ConfigData.Tables(0).Rows.Add(":区号")
        co.ConfigData.Tables(1).Rows(0)("BSQL") &= " where QH = ':区号'"
        Assert.True(co.FileOpen(strFile))
        Assert.True(co.FileSave(strFile))
        ' FileSave writes the configuration beside the report with an .xml extension. A later
        ' FileOpen reads it from there.
        Assert.True(File.Exists(Path.ChangeExtension(strFile, ".xml")))

        ' A new editor opens the saved file and its .xml configuration, as SolvaBexEdit does.
        Dim data As New TestData(m_dsHouses.Tables(0))
        ' DataAccess.MyDataAccess is shared, so every SheetFillData below sends its SQL to this
        ' TestData.
        DataAccess.MyDataAccess = data
        Dim view As New CellOperation With {.IsAskSave = False, .MyCell = New AxCell}
        Assert.True(view.FileOpen(strFile))
        Dim shown As New List(Of String)
        Using t As Timer = AnswerDialogs(shown, DialogResult.OK, "0101")
            Assert.True(view.SheetFillData(True), view.LastError)
        End Using
        ' There is one prompt for the one parameter. The typed 0101 replaces :区号 inside the
        ' quotes.
        Assert.Equal({"请输入参数值："}, shown)
        Assert.Equal({"select FWBH as FWBH,MJ as MJ from dual where QH = '0101'"}, data.Asked)
        ' One data row a record, inserted above the total row.
        Dim cell As AxCell = view.MyCell
        ' Three records go into a body of one row. Rows 5 to 7 hold the houses, and the 合计 row
        ' moves from row 6 to row 8.
        Assert.Equal({"007", "012", "015"}, {cell.GetCellString(1, 5, 0), cell.GetCellString(1, 6, 0), cell.GetCellString(1, 7, 0)})
        ' Column 2 holds MJ, so the second house's 120.25 sits in row 6.
        Assert.Equal("120.25", cell.GetCellString(2, 6, 0))
        Assert.Equal("合计", cell.GetCellString(1, 8, 0))

        ' Cancelling the prompt fills nothing.
        data.Asked.Clear()
        ' Clearing CellParamValue makes the next fill ask again instead of reusing 0101.
        view.CellParamValue = Nothing
        Using t As Timer = AnswerDialogs(shown, DialogResult.Cancel)
            Assert.False(view.SheetFillData(True))
        End Using
        ' Cancelling makes the fill return False before any SQL is sent.
        Assert.Empty(data.Asked)

        ' A typed apostrophe stays part of the quoted value.
        Using t As Timer = AnswerDialogs(shown, DialogResult.OK, "Xi'an")
            Assert.True(view.SheetFillData(True), view.LastError)
        End Using
        ' The quote in Xi'an is doubled, so the whole value stays one quoted literal.
        Assert.Equal({"select FWBH as FWBH,MJ as MJ from dual where QH = 'Xi''an'"}, data.Asked)
    End Sub

    <Fact>
    Public Sub RunViewShowsTheFilledReport()
        Dim co As CellOperation = Nothing
        Dim strFile As String = NewReport("预览", co)
        Assert.True(co.FileOpen(strFile) AndAlso co.FileSave(strFile))
        DataAccess.MyDataAccess = New TestData(m_dsHouses.Tables(0))
        Dim shown As New List(Of String)
        ' RunView opens a SolvaBexEdit window and waits on it. The timer reads row 7, column 1 of
        ' its cell and closes the window so RunView can return.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As SolvaBexEdit In Application.OpenForms.OfType(Of SolvaBexEdit).ToArray()
                                   Dim cell As AxCell = CType(f.Controls.Find("mycell", True)(0), AxCell)
                                   shown.Add(f.Text & "|" & cell.GetCellString(1, 7, 0))
                                   f.Close()
                               Next
                           End Sub
        t.Start()
        Assert.True(co.RunView(False), co.LastError)
        t.Stop()
        Assert.Equal(1, shown.Count)
        ' Row 7 holds the last house, 015, which shows the viewer received the filled report.
        Assert.EndsWith("|015", shown(0))
    End Sub

    <Fact>
    Public Sub FillWithOver900HouseIdsKeepsEveryBatchsRecords()
        Dim co As CellOperation = Nothing
        Dim strFile As String = NewReport("多房屋", co)
        co.ConfigData.Tables(0).Rows.Add(":房屋ID")
        ' :房屋ID sits inside an IN list, so a long typed list is sent in batches.
        co.ConfigData.Tables(1).Rows(0)("BSQL") &= " where FWBH in (:房屋ID)"
        Assert.True(co.FileOpen(strFile) AndAlso co.FileSave(strFile), co.LastError)
        Dim data As New TestData(m_dsHouses.Tables(0))
        DataAccess.MyDataAccess = data
        ' The typed answer is the numbers 1 to 901, separated by commas.
        Using t As Timer = AnswerDialogs(New List(Of String), DialogResult.OK, String.Join(",", Enumerable.Range(1, 901)))
            Assert.True(co.SheetFillData(True), co.LastError)
        End Using
        ' The IDs go in two batches of 900 and 1; the list table keeps both batches' records, not one summed row.
        Assert.Equal(2, data.Asked.Count)
        ' Rows 5 to 11 hold the three houses from each of the two answers, six rows in all,
        ' followed by 合计.
        Assert.Equal({"007", "012", "015", "007", "012", "015", "合计"}, Enumerable.Range(5, 7).Select(Function(r) co.MyCell.GetCellString(1, r, 0)))
    End Sub

    <Fact>
    Public Sub BarValueBecomesPdf417Image()
        Dim co As CellOperation = Nothing
        NewReport("条码", co)
        ' The [bar] prefix makes SetCellValue put an image in column 2, row 2 and leave the cell's
        ' text empty.
        co.SetCellValue(0, 0, 2, 2, "[bar]房屋007")
        Assert.True(co.MyCell.GetCellImageIndex(2, 2, 0) >= 0)
        Assert.Equal("", co.MyCell.GetCellString(2, 2, 0))
        ' The barcode image is written to this file under My Documents. Decoding it with ZXing as
        ' PDF417 must give back the text that followed the prefix.
        Dim strBmp As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "RaldaRel", "DalteTia", "temptimbre.bmp")
        Using bmp As New Bitmap(strBmp)
            Dim reader As New ZXing.BarcodeReader With {.Options = New ZXing.Common.DecodingOptions With {.PossibleFormats = {ZXing.BarcodeFormat.PDF_417}, .TryHarder = True}}
            Assert.Equal("房屋007", reader.Decode(bmp)?.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RowDeleteAndInsertMoveOnlyTheCurrentSheetsBindings()
        Dim co As CellOperation = Nothing
        Dim strFile As String = NewReport("两页", co)
        Assert.True(co.FileOpen(strFile), co.LastError)
        ' A second sheet bound at row 5, and a binding on the first sheet's row 3, both added since the last save.
        co.MyCell.InsertSheet(1, 1)
        ' Table 2 holds cell bindings: BYXH is the sheet index and HH the row, followed by two
        ' values and the field name.
        Dim dtCells As DataTable = co.ConfigData.Tables(2)
        dtCells.Rows.Add(1, 5, "1", "1", "FWBH")
        dtCells.Rows.Add(0, 3, "1", "1", "MJ")
        ' The lambda returns the HH values of one sheet's bindings, in table order.
        Dim rowsOf = Function(iSheet As Integer) dtCells.Select("BYXH=" & iSheet).Select(Function(dr) CInt(dr("HH"))).ToArray()

        co.MyCell.SelectRange(1, 3, 1, 3)
        ' Deleting row 3 of the first sheet leaves both first-sheet bindings at row 4. The second
        ' sheet's binding at row 5 does not move.
        co.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
        Assert.Equal({4, 4}, rowsOf(0))
        Assert.Equal({5}, rowsOf(1))
        co.MyCell.SelectRange(1, 1, 1, 2)
        ' With rows 1 to 2 selected, inserting adds 2 to each first-sheet binding, taking them
        ' from 4 to 6. The second sheet's binding stays at 5.
        co.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
        Assert.Equal({6, 6}, rowsOf(0))
        Assert.Equal({5}, rowsOf(1))
    End Sub

    <Fact>
    Public Sub AppendedCopiesOfTheCurrentSheetLeaveTheOtherSheets()
        Dim co As CellOperation = Nothing
        NewReport("追加", co)
        Dim cell As AxCell = co.MyCell
        cell.InsertSheet(1, 1)
        ' The second sheet is marked so it can be told apart from the copies.
        cell.S(1, 1, 1, "第二页")
        ' Two sheets appended as copies of the current (first) one.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                   ' The append dialog is answered by choosing the current-sheet
                                   ' option with a count of 2.
                                   CType(f.Controls.Find("RadCur", True)(0), RadioButton).Checked = True
                                   f.Controls.Find("Txtsheet", True)(0).Text = "2"
                                   f.DialogResult = DialogResult.OK
                               Next
                           End Sub
        t.Start()
        co.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
        t.Stop()
        ' There are four sheets: the original, the marked second one, and two copies of the first
        ' appended after them, each with FWBH at row 4.
        Assert.Equal(4, cell.GetTotalSheets())
        Assert.Equal({"FWBH", "第二页", "FWBH", "FWBH"}, {cell.GetCellString(1, 4, 0), cell.GetCellString(1, 1, 1), cell.GetCellString(1, 4, 2), cell.GetCellString(1, 4, 3)})
    End Sub

    <Fact>
    Public Sub BBProBuildsSelectAndConditionFromStyles()
        Dim dsStyle As New DataSet
        With dsStyle.Tables.Add()
            ' Each style row pairs a table and field in Chinese names (BZWM, BZDZWM) with the
            ' database names (BYWM, BZDYWM).
            .Columns.AddRange({New DataColumn("BZWM"), New DataColumn("BZDZWM"), New DataColumn("BYWM"), New DataColumn("BZDYWM")})
            .Rows.Add("房屋", "坐落", "FW", "ZL")
            .Rows.Add("房屋", "面积", "FW", "MJ")
        End With
        ' Two statements come back. The first uses the Chinese names; the second uses the database
        ' names, with the columns aliased col0 and col1 in row order.
        Assert.Equal({"select 房屋.坐落, 房屋.面积 from 房屋", "select FW.ZL as col0, FW.MJ as col1 from FW"}, clsBBPro.GetSQLSelect(dsStyle))
        dsStyle.Tables(0).Rows.Clear()
        ' With no style rows the result is Nothing, and LastError gives the reason.
        Assert.Null(clsBBPro.GetSQLSelect(dsStyle))
        Assert.Equal("样式表为空!", clsBBPro.LastError)

        Dim dsCond As New DataSet
        ' Table 0 is laid out for comparing two expressions and table 1 for comparing an
        ' expression with a value. Only table 1 gets rows here.
        dsCond.Tables.Add().Columns.AddRange({"LJGX", "ZKH", "ZBDSBM", "ZBDSM", "ZBDS", "ZGL", "YSF", "YBDSBM", "YBDSM", "YBDS", "YGL", "YKH"}.Select(Function(s) New DataColumn(s)).ToArray())
        dsCond.Tables.Add().Columns.AddRange({"LJGX", "ZKH", "BDSBM", "BDSM", "BDS", "YSF", "BDSZ", "YKH"}.Select(Function(s) New DataColumn(s)).ToArray())
        ' As the asserted texts show, the CHR(13) markers around {1} become single quotes around
        ' the value.
        dsCond.Tables(1).Rows.Add("and", "", "房屋", "坐落", "FW.ZL", "{0} = CHR(13){1}CHR(13)", clsBBPro.USERINPUTVALUE, "")
        dsCond.Tables(1).Rows.Add("and", "", "房屋", "用途", "FW.YT", "{0} = CHR(13){1}CHR(13)", "住宅", "")
        Dim astrCond() As String = clsBBPro.GetSQLCond(dsCond)
        ' A user-input value becomes a numbered placeholder in the help-table condition; a fixed value stays.
        Assert.Contains("FW.ZL = '{0}'", astrCond(1))
        Assert.Contains("FW.YT = '住宅'", astrCond(1))
        ' astrCond(0) uses the Chinese names, such as 房屋.用途, and astrCond(1) uses the database
        ' expressions, such as FW.YT.
        Assert.Contains("房屋.用途 = '住宅'", astrCond(0))
    End Sub

    ''' <summary>Keeps the file of each form it is asked to print, and prints nothing.</summary>
    Private Class PrintList
        Inherits FrmSolvaBexList
        Public ReadOnly Printed As New List(Of String)
        ''' <summary>
        ''' Instead of printing, this records the current report's file name, so the test learns
        ''' which reports were printed and in what order.
        ''' </summary>
        Protected Overrides Function DoPrintCur() As Boolean
            Printed.Add(Path.GetFileName(m_pCellOperation.FileName))
            Return True
        End Function
    End Class

    <Fact>
    Public Sub PrintAllPrintsEachCheckedFormWhenTheSelectedOneIsNotFirst()
        Dim co As CellOperation = Nothing
        ' Two reports saved in the same folder give the list two nodes under its root.
        For Each strName As String In {"甲", "乙"}
            Dim strFile As String = NewReport(strName, co)
            Assert.True(co.FileOpen(strFile) AndAlso co.FileSave(strFile), co.LastError)
        Next
        DataAccess.MyDataAccess = New TestData(m_dsHouses.Tables(0))
        ' CellDir points the list at the 报表 folder where the reports were saved.
        Dim frm As New PrintList With {.CellDir = Path.Combine(m_strDir, "报表")}
        frm.Show()
        Assert.True(frm.Beloaded(), frm.LastError.Message & " " & Convert.ToString(frm.LastError.DetailMsg))
        Dim tv As TreeView = CType(frm.Controls.Find("tvList", True)(0), TreeView)
        Dim nodes As TreeNode() = tv.Nodes(0).Nodes.Cast(Of TreeNode).ToArray()
        ' The user clicks the second form, which loads it.
        tv.SelectedNode = nodes(1)
        ' This raises AfterSelect with ByMouse, as a click on the second node would, so the form
        ' loads that report before printing.
        GetType(TreeView).GetMethod("OnAfterSelect", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tv, {New TreeViewEventArgs(nodes(1), TreeViewAction.ByMouse)})
        ' Every question asked during printing is answered Yes.
        Using t As Timer = AnswerDialogs(New List(Of String), DialogResult.Yes)
            Assert.True(frm.PrintAllWithoutPreview(), frm.LastError.Message)
        End Using
        ' Every node is printed in tree order, the first one included, even though the second
        ' report is the one loaded.
        Assert.Equal(nodes.Select(Function(n) n.Text), frm.Printed)
        frm.Close()
    End Sub

    <Fact>
    Public Sub LocalManagerDeleteAsksAndHonoursCancel()
        Dim co As CellOperation = Nothing
        Dim strFile As String = NewReport("删除", co)
        Assert.True(co.FileOpen(strFile), co.LastError)
        Assert.True(co.FileSave(strFile), co.LastError)
        Dim frm As New FrmLocalCellManage
        ' Beloaded scans the given folder, and the report sits in its 报表 subfolder.
        Assert.True(frm.Beloaded(m_strDir), frm.LastError.Message & " " & Convert.ToString(frm.LastError.DetailMsg))
        frm.Show()
        Dim tv As TreeView = CType(frm.Controls.Find("tvFile", True)(0), TreeView)
        Dim node As TreeNode = tv.Nodes(0).Nodes(0)
        ' The node's text is the file name with its .cll extension.
        Assert.Equal("删除.cll", node.Text)
        tv.SelectedNode = node
        Dim btnDelete As ToolStripItem = CType(frm.Controls.Find("tspMain", True)(0), ToolStrip).Items("tsbDelete")

        Dim shown As New List(Of String)
        Using t As Timer = AnswerDialogs(shown, DialogResult.Cancel)
            btnDelete.PerformClick()
        End Using
        ' Only the question has a text: no delete was tried.
        Assert.Equal({"确定要删除表单文件吗?"}, shown.Where(Function(m) Not String.IsNullOrEmpty(m)))
        ' The file is still on disk, and the tree still holds the same node object, so the tree
        ' was not rebuilt.
        Assert.True(File.Exists(strFile))
        Assert.Same(node, tv.Nodes(0).Nodes(0))

        frm.Close()
    End Sub
End Class
