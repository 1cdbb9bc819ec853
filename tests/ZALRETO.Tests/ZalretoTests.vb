Imports System.Reflection
Imports ExcelDataReader

''' <summary>Jobs of the ZALRETO controls and dialogs, run on a form as a host program shows them (Xvfb).</summary>
Public Class ZalretoTests
    ''' <summary>
    ''' Reads an instance member, public or not, by trying a field before a property of that name;
    ''' if neither exists, GetProperty gives Nothing and the call fails the test.
    ''' </summary>
    Private Shared Function Field(ByVal o As Object, ByVal name As String) As Object
        ' WithEvents fields are properties in VB.
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim f As FieldInfo = o.GetType().GetField(name, flags)
        Return If(f IsNot Nothing, f.GetValue(o), o.GetType().GetProperty(name, flags).GetValue(o, Nothing))
    End Function

    ''' <summary>
    ''' Reaches protected handlers such as OnLostFocus and OnClick by name; an overloaded name makes
    ''' GetMethod throw, and errors inside the method arrive wrapped in TargetInvocationException.
    ''' </summary>
    Private Shared Sub Invoke(ByVal o As Object, ByVal name As String, ParamArray args As Object())
        o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    ''' <summary>
    ''' Each call builds a new table, so a test can hold two separate ones; FWBH is text with
    ''' leading zeros and MJ is typed Double, which the export test reads back.
    ''' </summary>
    Private Shared Function HouseTable() As DataTable
        Dim dt As New DataTable("FW")
        dt.Columns.Add("FWBH", GetType(String))
        dt.Columns.Add("ZL", GetType(String))
        dt.Columns.Add("MJ", GetType(Double))
        dt.Rows.Add("007", "幸福路1号", 88.5)
        dt.Rows.Add("012", "和平街20号", 120.25)
        Return dt
    End Function

    <Fact>
    Public Sub GridExportWritesXlsThatReadsBack()
        ' A fresh folder per run keeps the style file and workbook apart from other runs.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "zalreto_exp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using frm As New Form
            Dim dgv As New FCDataGridView With {.Name = "dgvFW"}
            frm.Controls.Add(dgv)
            frm.Show()
            dgv.DataSource = HouseTable().DefaultView
            dgv.StyleSaveFile = True
            ' SetDGStyle must succeed, with StyleSaveFile on and its style file in the temporary
            ' folder, before the export runs.
            Assert.True(dgv.SetDGStyle(Path.Combine(dir, "dgvFW.xml"), "0001"))
            Dim xls As String = Path.Combine(dir, "fw.xls")
            ' Dg2Excel's own route after its save dialog: the progress dialog runs the export.
            Using pf As New frm导出文件进度 With {.FileName = xls, .OpObject = dgv}
                Assert.Equal(DialogResult.OK, pf.ShowDialog())
            End Using

            Using stream As FileStream = File.OpenRead(xls)
                ' CreateBinaryReader reads only the older binary .xls format, so the export must
                ' write that format.
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateBinaryReader(stream)
                    Dim rows As New List(Of Object())
                    While reader.Read()
                        ' The bound is the last index, so r has FieldCount slots; a new array per
                        ' row keeps rows apart as the reader moves on.
                        Dim r(reader.FieldCount - 1) As Object
                        For i As Integer = 0 To r.Length - 1
                            r(i) = reader.GetValue(i)
                        Next
                        rows.Add(r)
                    End While
                    Assert.Equal(New Object() {"FWBH", "ZL", "MJ"}, rows(0))
                    ' Text stays text ("007" keeps its zeros), numbers are numbers, Chinese text survives.
                    Assert.Equal(New Object() {"007", "幸福路1号", 88.5}, rows(1))
                    Assert.Equal(New Object() {"012", "和平街20号", 120.25}, rows(2))
                End Using
            End Using
        End Using
        ' Deleting the folder is the last step, so a failed assert leaves it in the temp folder.
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AdvancedQueryBuildsSqlConditionFromChosenFields()
        ' Each row pairs a field code with a caption; the SQL built at the end names the fields by
        ' their codes, QLR and MJ.
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("CXXM")
        dt.Columns.Add("ZDM")
        dt.Columns.Add("ZDMC")
        dt.Rows.Add("QLR", "权利人")
        dt.Rows.Add("MJ", "面积")
        Using frm As New Frm定制高级查询
            frm.CXXM = ds
            frm.Show()
            Dim tv As FCTreeView = Field(frm, "tvCXXM")
            ' Selecting each child of the first tree node and running AddTJ gives one condition
            ' row per field, in tree order, which the edits below index as rows 0 and 1.
            For Each node As TreeNode In tv.Nodes(0).Nodes
                tv.SelectedNode = node
                Invoke(frm, "AddTJ")
            Next
            Dim cond As DataTable = CType(Field(frm, "m_dsCXTJ"), DataSet).Tables(0)
            Assert.Equal(2, cond.Rows.Count)
            ' In YSF, {0} takes the field code and {1} the value; the expected SQL shows each
            ' CHR(13) marker ending as a quote and the quote in O'Neil doubled, giving QLR like
            ' '%O''Neil%'.
            cond.Rows(0)("YSF") = "{0} like CHR(13)%{1}%CHR(13)"
            cond.Rows(0)("BDSZ") = "O'Neil"
            cond.Rows(1)("LJGX") = "and"
            cond.Rows(1)("ZKH") = "("
            ' Row 1 joins with and and wraps its test in the ZKH and YKH brackets; its pattern has
            ' no quote markers, so 90 goes in bare.
            cond.Rows(1)("YSF") = "{0}>={1}"
            cond.Rows(1)("BDSZ") = "90"
            cond.Rows(1)("YKH") = ")"
            ' A check that throws (a required column the data lacks) fails, so the dialog stays open.
            Dim dg As FCDataGrid = Field(frm, "dgCXTJ"), notNull As String() = dg.NotNullColumns
            dg.NotNullColumns = New String() {"NOPE"}
            CType(Field(frm, "btn确定"), Button).PerformClick()
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
            dg.NotNullColumns = notNull
            CType(Field(frm, "btn确定"), Button).PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
            Assert.Equal("QLR like '%O''Neil%' and (MJ>=90)", frm.SQLCond)
        End Using
    End Sub

    <Fact>
    Public Sub ChartSumsValuesByRowAndColumnWithShares()
        Dim dt As New DataTable
        dt.Columns.Add("QY")
        dt.Columns.Add("LX")
        dt.Columns.Add("MJ")
        dt.Rows.Add("东区", "住宅", "10")
        dt.Rows.Add("东区", "商业", "20")
        dt.Rows.Add("西区", "住宅", "5")
        dt.Rows.Add("东区", "住宅", "15")
        Using chart As New FCChart
            chart.FCDataSource = dt.DefaultView
            chart.FCColumnForRow = "QY"
            chart.FCColumnForColumn = "LX"
            chart.FCColumnForValue = "NOPE"
            ' A value column the source lacks must make the load return False and leave a message
            ' in LastError rather than throw.
            Assert.False(chart.FCChatBeLoadData())
            Assert.Equal("需要统计对应的列不属于数据源!", chart.LastError)
            chart.FCColumnForValue = "MJ"
            Assert.True(chart.FCChatBeLoadData())
            Dim result As DataTable = chart.FCGetStatResultDataTable(True)
            ' One column a row label with the row total over all columns, then the shares.
            Assert.Equal(45.0, CDbl(result.Rows(0)("东区")))
            Assert.Equal(5.0, CDbl(result.Rows(0)("西区")))
            Assert.Equal("90%", result.Rows(1)("东区"))
            Assert.Equal("10%", result.Rows(1)("西区"))
            ' Rows the view's filter hides are left out of the totals.
            dt.DefaultView.RowFilter = "LX = '住宅'"
            ' The chart is loaded again after the filter is set; with only the 住宅 rows left, 东区
            ' sums 10 + 15 = 25.
            Assert.True(chart.FCChatBeLoadData())
            Assert.Equal(25.0, CDbl(chart.FCGetStatResultDataTable(False).Rows(0)("东区")))
        End Using
    End Sub

    <Fact>
    Public Sub IdNumberBoxClearsAnImpossibleNumber()
        Using frm As New Form
            Dim box As New PeoPleSFZIDTextBox
            frm.Controls.Add(box)
            frm.Show()
            ' Digits 7 to 14 hold the birth date 19491331, with month 13, so the box must empty
            ' itself when focus leaves.
            box.Text = "110105194913310018"
            Invoke(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal(String.Empty, box.Text)
            ' A wrong last character: the first 17 digits give X.
            box.Text = "110105194912310021"
            Invoke(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal(String.Empty, box.Text)
            box.Text = "11010519491231002X"
            Invoke(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("11010519491231002X", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PictureStripPagesThroughEveryCell()
        Using frm As New Form
            Dim nav As New PictureNavigation With {.Width = 200, .Height = 30}
            frm.Controls.Add(nav)
            frm.Show()
            Dim cells(11) As Control
            For i As Integer = 0 To 11
                cells(i) = New PictureSmallViewer
            Next
            ' On a strip 200 wide the twelve cells must span three pages.
            nav.AddRange(cells)
            Assert.Equal(3, nav.PageCount)
            ' Ten a page once the cells are in: the second page is the last, with two cells.
            nav.PerPageCount = 10
            ' With ten cells on the first page, a next page exists and shows the remaining 12 - 10
            ' = 2.
            Assert.True(nav.GotoNextPage())
            Assert.Equal(2, nav.Controls.Count)
            ' A strip narrower than one cell shows one a page.
            nav.Width = 20
            ' The cells are added again after the width change, so the pages are worked out anew:
            ' one cell a page gives twelve pages.
            nav.AddRange(cells)
            Assert.Equal(12, nav.PageCount)
        End Using
    End Sub

    ''' <summary>
    ''' A stub step whose OpenForm result follows Opens, so a test can make a step refuse to open;
    ''' the other members return fixed values.
    ''' </summary>
    Private Class WizardStep
        Implements IStepPageFun
        Public Opens As Boolean = True
        Public Function IsProcessLoad() As Boolean Implements IStepPageFun.IsProcessLoad
            Return False
        End Function
        Public Function OpenForm(ByVal args() As Object) As Boolean Implements IStepPageFun.OpenForm
            Return Opens
        End Function
        Public Function FinishForm() As Object() Implements IStepPageFun.FinishForm
            Return New Object() {"done"}
        End Function
        Public Function CloseForm() As Boolean Implements IStepPageFun.CloseForm
            Return True
        End Function
    End Class

    <Fact>
    Public Sub WizardStaysOnTheStepItShows()
        Using frm As New Form
            Dim tabs As New TabControl
            tabs.TabPages.Add("p0")
            tabs.TabPages.Add("p1")
            Dim btnPre As New Button, btnNext As New Button
            frm.Controls.AddRange(New Control() {tabs, btnPre, btnNext})
            frm.Show()
            Dim second As New WizardStep With {.Opens = False}
            Dim wizard As New StepProcess(New StepPageInfo() {New StepPageInfo("第一步", New WizardStep), New StepPageInfo("第二步", second)}, tabs, btnPre, btnNext)
            wizard.GotoPage(0)
            ' The previous button shows on the first step too.
            Assert.False(wizard.GotoPre())
            Assert.Equal(0, wizard.CurSelPage)
            ' The second step will not open, so the first stays shown and current.
            Assert.True(wizard.GotoNext())
            ' GotoNext returned True although the second step refused to open, so only CurSelPage
            ' and the shown tab tell whether the wizard moved.
            Assert.Equal(0, wizard.CurSelPage)
            Assert.Equal("第一步", tabs.SelectedTab.Text)
            second.Opens = True
            Assert.True(wizard.GotoNext())
            Assert.Equal(1, wizard.CurSelPage)
            Assert.Equal("第二步", tabs.SelectedTab.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HouseGridSetsValuesOnTheNamedRoomOnly()
        Using frm As New Form With {.Size = New Size(400, 300)}
            Dim grid As New FCGrid With {.Dock = DockStyle.Fill}
            frm.Controls.Add(grid)
            frm.Show()
            ' Two floors under one header column, with three rooms and two.
            grid.Rows = 2
            grid.Cols = New Integer(,) {{3}, {2}}
            grid.RowSplitByFirstRow = New Boolean() {True, True}
            grid.CellHeight = 20
            Assert.True(grid.CreateGrid())
            Assert.True(grid.SetCellValue(2, 2, "101", "FW101"))
            Assert.Equal("101", grid.GetCell(2, 2).Text)
            ' Floor 3 has rooms in columns 2 and 3 only.
            Assert.False(grid.SetCellValue(3, 9, "309", "FW309"))
            Assert.DoesNotContain(grid.GetAllCells(), Function(c) c.Text = "309")
            ' A rebuild after a selection leaves only the new build on each grid, and nothing selected.
            Dim yt As New FCGridYT With {.Size = New Size(300, 200), .Rows = 2, .Cols = grid.Cols, .RowSplitByFirstRow = grid.RowSplitByFirstRow, .CellHeight = 20}
            Dim g3 As New FCGrid3 With {.Size = New Size(300, 200), .Rows = 2, .Cols = grid.Cols, .RowSplitByFirstRow = grid.RowSplitByFirstRow, .CellHeight = 20}
            Dim g2 As New FCGrid2 With {.Size = New Size(300, 200), .Rows = 2, .Cols = New Integer() {2, 2}}
            frm.Controls.AddRange(New Control() {yt, g3, g2})
            ' The four grid types share these members by name only, so g is typed Object and the
            ' calls are bound late.
            For Each g As Object In New Object() {grid, yt, g3, g2}
                g.CreateGrid()
                ' The cell from the first build is kept so the rebuild can be seen to dispose it;
                ' SetCellColor with True is the selection made before.
                Dim old As FCCell = g.GetCell(2, 2)
                g.SetCellColor(2, 2, Color.Red, True)
                Assert.True(g.CreateGrid())
                Assert.True(old.IsDisposed)
                Assert.Empty(g.GetSelCells())
                ' Every grid but FCGrid2 must hold one direct child after the rebuild, and FCGrid2
                ' one per cell, so nothing of the earlier build is left.
                Assert.Equal(If(TypeOf g Is FCGrid2, g.CellCollection.Count, 1), g.Controls.Count)
            Next
            ' With no row split, the header cell spans the layout width: 300 - 10 - 15 - 2.
            yt.RowSplitByFirstRow = New Boolean() {False, False}
            Assert.True(yt.CreateGrid())
            Assert.Equal(273, yt.GetCell(1, 2).Width)
            ' Bringing a top cell into view after a scroll down puts the header column back at the top.
            yt.SetCellColor(2, 2, Color.Red, True)
            yt.pnlScroll(50, ScrollOrientation.VerticalScroll)
            yt.EnsureVisible()
            Assert.Equal(0, CType(Field(yt, "m_pnlFloorIn"), Panel).Top)
        End Using
    End Sub

    <Fact>
    Public Sub ArchivePanelNarrowerThanOneCellShowsOneCellAPage()
        Using frm As New Form
            ' A new Label is 100 pixels wide by default, wider than the 30-pixel panel, so each
            ' label takes a page of its own.
            Dim pnl As New FCArchivePanel With {.Size = New Size(30, 60)}
            frm.Controls.Add(pnl)
            frm.Show()
            pnl.AddRange(New Control() {New Label, New Label})
            Assert.Equal(2, pnl.PageCount)
            Assert.Equal(1, pnl.Controls.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RecentValuesComboKeepsNoMoreThanMaxValues()
        Dim file As String = Path.Combine(Path.GetTempPath(), "zalreto_cxz_" & Guid.NewGuid().ToString("N") & ".xml")
        Using frm As New Form
            ' The recent values go to a file under the temp folder, named fresh each run and
            ' deleted at the end.
            Dim combo As New FCCXZComboBox With {.CXZFileName = file, .MaxValues = 3}
            frm.Controls.Add(combo)
            frm.Show()
            combo.SetComboBoxDataSource("CX", "ZL")
            For Each v As String In New String() {"a", "b", "c", "d"}
                Assert.True(combo.SaveUserValue("CX", "ZL", v))
            Next
            ' Newest first and capped at three: a, b, c, d saved in that order leave d, c, b, read
            ' straight after saving without reloading.
            Assert.Equal(New Object() {"d", "c", "b"}, combo.Items.Cast(Of Object)().ToArray())
            ' A lower limit drops every value past it at the next save.
            combo.MaxValues = 2
            ' Saving e after the limit drops to 2 must leave only e and d, which a fresh
            ' SetComboBoxDataSource shows.
            Assert.True(combo.SaveUserValue("CX", "ZL", "e"))
            combo.SetComboBoxDataSource("CX", "ZL")
            Assert.Equal(New Object() {"e", "d"}, combo.Items.Cast(Of Object)().ToArray())
        End Using
        System.IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub SplitGridPlacesEachHeaderColumnAfterThePrevious()
        Using frm As New Form With {.Size = New Size(600, 300)}
            ' One floor split 2, 1 and 1 under three header columns, so the first column is twice as wide.
            Dim grid As New FCGrid3 With {.Size = New Size(500, 200), .Rows = 1, .FirstRowColNum = 3, .CellHeight = 20, _
                                          .Cols = New Integer(,) {{2, 1, 1}}, .RowSplitByFirstRow = New Boolean() {True}}
            frm.Controls.Add(grid)
            frm.Show()
            Assert.True(grid.CreateGrid())
            Dim h2 As FCCell = grid.GetCell(1, 2), h3 As FCCell = grid.GetCell(1, 3), h4 As FCCell = grid.GetCell(1, 4)
            ' Header cells sit in row 1 from column 2 on, each starting 2 pixels past the previous
            ' one's right edge.
            Assert.Equal(h2.Right + 2, h3.Left)
            Assert.Equal(h3.Right + 2, h4.Left)
            ' The room under the last column starts where its header does.
            Assert.Equal(h4.Left, grid.GetCell(2, 5).Left)
            ' Rooms are numbered from column 2 across all headers: 2 and 3 under the first, 4
            ' under the second, 5 under the third; value 0 is what GetCell(0) looks for.
            Assert.True(grid.SetCellValue(2, 5, "103", 0))
            ' Headers hold no data, so value 0 finds the room, not a header.
            Assert.Same(grid.GetCell(2, 5), grid.GetCell(0))
            Assert.Null(grid.GetCell(2, 9))
        End Using
    End Sub

    <Fact>
    Public Sub DropDownFilterFindsShownNamesByPinyinAndTakesWildcardsAsText()
        Dim old As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The filter runs under zh-CN; Finally restores the thread's previous culture even when an
        ' assert fails.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("zh-CN")
        Try
            Dim dt As New DataTable
            dt.Columns.Add("DM")
            dt.Columns.Add("MC")
            dt.Rows.Add("01", "张三")
            dt.Rows.Add("02", "李四")
            dt.Rows.Add("03", "A*B")
            Using frm As New Form, dlg As New Frm下拉值筛选
                Dim cbo As New ComboBox
                frm.Controls.Add(cbo)
                frm.Show()
                cbo.DataSource = dt
                cbo.ValueMember = "DM"
                cbo.DisplayMember = "MC"
                dlg.BindComboBox = cbo
                Assert.True(dlg.Beloaded())
                dlg.Show()
                Dim txt As TextBox = Field(dlg, "txtValue"), lst As ListBox = Field(dlg, "lstValue")
                ' Pinyin initials of the shown name, not of its code.
                txt.Text = "ls"
                ' Setting the text runs the filter at once; ls matches only 李四, whose pinyin
                ' initials are l and s, while 02 is only its code.
                Assert.Equal(1, lst.Items.Count)
                Assert.Equal("李四", lst.GetItemText(lst.Items(0)))
                ' A star inside the text is matched as itself.
                txt.Text = "A*B"
                Assert.Equal(1, lst.Items.Count)
                Assert.Equal("03", dlg.GetSelectedValue())
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    <Fact>
    Public Sub PictureStripRaisesOneClickAfterPagingBackAndHasNoPageOnceCleared()
        Using frm As New Form
            Dim nav As New FCPictureNavigation With {.Width = 400, .Height = 80}
            frm.Controls.Add(nav)
            frm.Show()
            Dim dir As String = Path.Combine(Path.GetTempPath(), "zalreto_nav_" & Guid.NewGuid().ToString("N"))
            ' The names point into a folder that is never created, so the strip must page by name
            ' alone.
            Dim names(11) As String
            For i As Integer = 0 To 11
                names(i) = Path.Combine(dir, (i + 1).ToString("00") & ".jpg")
            Next
            nav.AddFiles(names)
            Assert.Equal(3, nav.PageCount)
            Dim clicks As Integer = 0
            ' Counting clicks checks that paging forward and back does not attach the handler
            ' twice.
            AddHandler nav.CellClick, Sub(s, p, e) clicks += 1
            Assert.True(nav.GotoNextPage())
            Assert.True(nav.GotoPrePage())
            Invoke(nav.Items(0), "OnClick", EventArgs.Empty)
            Assert.Equal(1, clicks)
            ' A folder with no files clears the strip, which then has no next page.
            nav.AddFiles(New String() {})
            Assert.False(nav.GotoNextPage())
        End Using
    End Sub

    ''' <summary>
    ''' Records every key that reaches the form's command-key handling and reports it handled, so a
    ''' test can see which shortcuts a child passed up.
    ''' </summary>
    Private Class KeyForm
        Inherits Form
        Public Shortcuts As New List(Of Integer)
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Shortcuts.Add(keyData)
            Return True
        End Function
    End Class

    <Fact>
    Public Sub DataGridsWorkOnTheBoundTableAndPassShortcutsOn()
        Using frm As New KeyForm
            Dim dgv As New FCDataGridView, dg As New FCDataGrid
            frm.Controls.AddRange(New Control() {dgv, dg})
            frm.Show()
            ' With no current row a form shortcut still reaches the form.
            Dim cmdKey As MethodInfo = GetType(Control).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance)
            For Each g As Control In New Control() {dgv, dg}
                cmdKey.Invoke(g, New Object() {Message.Create(g.Handle, &H100, New IntPtr(Keys.S), IntPtr.Zero), Keys.Control Or Keys.S})
            Next
            Assert.Equal(New Integer() {Keys.Control Or Keys.S, Keys.Control Or Keys.S}, frm.Shortcuts)
            Dim old As DataTable = HouseTable(), now As DataTable = HouseTable()
            dgv.DataSource = old.DefaultView
            Assert.True(dgv.SetDGStyle(dgv.GetDGStyleDS(), "0001"))
            ' Both grids share the view of old, so each insertion lands in that one table: two
            ' rows plus one from each grid is four.
            dg.DataSource = old.DefaultView
            dgv.Insert行()
            dg.InsertAfter()
            ' After a rebinding, rows go into the table now shown.
            dgv.DataSource = now.DefaultView
            ' After rebinding, inserts must go into now; old staying at four shows neither grid
            ' kept the former table.
            dg.DataSource = now.DefaultView
            dgv.Insert行()
            dg.InsertAfter()
            Assert.Equal(4, old.Rows.Count)
            Assert.Equal(4, now.Rows.Count)
            ' A row coloured for its field value loses the colour once the value no longer matches
            ' (rows 0 and 1 are the inserted ones).
            dgv.ColorFieldName = "FWBH" : dgv.Value = "007" : dgv.Color = Color.Red
            dgv.Refresh()
            Assert.Equal(Color.Red, dgv.Rows(2).DefaultCellStyle.BackColor)
            now.DefaultView(2)("FWBH") = "008"
            dgv.Refresh()
            Assert.Equal(Color.Empty, dgv.Rows(2).DefaultCellStyle.BackColor)
            ' A check that throws (a required column the data lacks) reports the data as invalid.
            dgv.NotNullColumns = New String() {"NOPE"}
            Assert.False(dgv.EndEdit数据表格())
            ' Wildcard and bracket characters in a search are taken as text.
            dgv.Filter("20号[")
            Assert.Equal(0, now.DefaultView.Count)
            dg.Filter("[")
            Assert.Equal(0, now.DefaultView.Count)
        End Using
    End Sub

    <Fact>
    Public Sub GridAllRowsLeavesOutTheNewRowLine()
        Using frm As New Form
            Dim dgv As New DataGridView
            frm.Controls.Add(dgv)
            frm.Show()
            Dim dt As DataTable = HouseTable()
            dgv.DataSource = dt.DefaultView
            ' A DataGridView shows a blank new-row line by default; GetAllRows must return only
            ' the two table rows, in order.
            Assert.Equal(New DataRow() {dt.Rows(0), dt.Rows(1)}, DataGridViewFun.GetAllRows(dgv))
        End Using
    End Sub

    <Fact>
    Public Sub FlowPanelSelectsALinkClickedBesideItsFarEnd()
        Using frm As New Form With {.Size = New Size(500, 250)}
            Dim pnl As New ActPanel With {.Dock = DockStyle.Fill, .CurActOperation = ActPanel.ActOperation.SelectNode}
            frm.Controls.Add(pnl)
            frm.Show()
            Dim a As New ActNode With {.Location = New Point(0, 0)}, b As New ActNode With {.Location = New Point(300, 100)}
            pnl.Controls.AddRange(New Control() {a, b})
            a.NextActNode = b
            ' Three pixels off the link from (33,18) to (333,118), just left of the far node.
            Invoke(pnl, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 290, 107, 0))
            ' The mouse-down comes first because the click carries no position, so the panel must
            ' select from where the button went down.
            Invoke(pnl, "OnClick", EventArgs.Empty)
            Assert.True(a.LineSelected)
        End Using
    End Sub
End Class
