Imports System.Reflection
Imports ExcelDataReader

''' <summary>Jobs of the ZALRETO controls and dialogs, run on a form as a host program shows them (Xvfb).</summary>
Public Class ZalretoTests
    Private Shared Function Field(ByVal o As Object, ByVal name As String) As Object
        ' WithEvents fields are properties in VB.
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim f As FieldInfo = o.GetType().GetField(name, flags)
        Return If(f IsNot Nothing, f.GetValue(o), o.GetType().GetProperty(name, flags).GetValue(o, Nothing))
    End Function

    Private Shared Sub Invoke(ByVal o As Object, ByVal name As String, ParamArray args As Object())
        o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(o, args)
    End Sub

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
        Dim dir As String = Path.Combine(Path.GetTempPath(), "zalreto_exp_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Using frm As New Form
            Dim dgv As New FCDataGridView With {.Name = "dgvFW"}
            frm.Controls.Add(dgv)
            frm.Show()
            dgv.DataSource = HouseTable().DefaultView
            dgv.StyleSaveFile = True
            Assert.True(dgv.SetDGStyle(Path.Combine(dir, "dgvFW.xml"), "0001"))
            Dim xls As String = Path.Combine(dir, "fw.xls")
            ' Dg2Excel's own route after its save dialog: the progress dialog runs the export.
            Using pf As New frm导出文件进度 With {.FileName = xls, .OpObject = dgv}
                Assert.Equal(DialogResult.OK, pf.ShowDialog())
            End Using

            Using stream As FileStream = File.OpenRead(xls)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateBinaryReader(stream)
                    Dim rows As New List(Of Object())
                    While reader.Read()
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
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub AdvancedQueryBuildsSqlConditionFromChosenFields()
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
            For Each node As TreeNode In tv.Nodes(0).Nodes
                tv.SelectedNode = node
                Invoke(frm, "AddTJ")
            Next
            Dim cond As DataTable = CType(Field(frm, "m_dsCXTJ"), DataSet).Tables(0)
            Assert.Equal(2, cond.Rows.Count)
            cond.Rows(0)("YSF") = "{0} like CHR(13)%{1}%CHR(13)"
            cond.Rows(0)("BDSZ") = "O'Neil"
            cond.Rows(1)("LJGX") = "and"
            cond.Rows(1)("ZKH") = "("
            cond.Rows(1)("YSF") = "{0}>={1}"
            cond.Rows(1)("BDSZ") = "90"
            cond.Rows(1)("YKH") = ")"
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
        End Using
    End Sub

    <Fact>
    Public Sub IdNumberBoxClearsAnImpossibleNumber()
        Using frm As New Form
            Dim box As New PeoPleSFZIDTextBox
            frm.Controls.Add(box)
            frm.Show()
            box.Text = "110105194913310018"
            Invoke(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal(String.Empty, box.Text)
            box.Text = "11010519491231002X"
            Invoke(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("11010519491231002X", box.Text)
        End Using
    End Sub
End Class
