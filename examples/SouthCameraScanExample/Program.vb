''' <summary>
''' Hosts SouthCameraScan_LPS beside a small material grid of one case. Choosing a row hands the
''' control that material; "添加本地图片" copies local JPGs in as its next pages (ScanTemp under the
''' program folder). In the browse view the control reorders pages by drag, rotates, deletes and
''' saves them, and writes each material's page count (YS) into the grid.
''' </summary>
Module Program
    Private ReadOnly m_ds As New DataSet
    Private ReadOnly m_pfm As New LocalPathFileManage("123456789012")
    Private ReadOnly m_grid As New ZALRETO.FCDataGrid With {.Dock = DockStyle.Fill, .ReadOnly = True, .CaptionText = "收件材料"}
    Private ReadOnly m_scan As New SouthCameraScan_LPS With {.Dock = DockStyle.Fill}
    Private m_iLastRow As Integer = -1

    Sub Main()
        Application.EnableVisualStyles()
        Dim dt As DataTable = m_ds.Tables.Add("SJCL")
        dt.Columns.Add("CLBH") : dt.Columns.Add("MC") : dt.Columns.Add("YS")
        dt.Rows.Add("01", "申请书", "0")
        dt.Rows.Add("02", "身份证明", "0")
        dt.Rows.Add("03", "不动产权证书", "0")

        Dim frm As New Form With {.Text = "SouthCameraScan 示例", .ClientSize = New Size(1000, 640), .KeyPreview = True}
        Dim spc As New SplitContainer With {.Dock = DockStyle.Fill}
        Dim btnLocal As New Button With {.Text = "添加本地图片", .Dock = DockStyle.Bottom, .Height = 30}
        ' The split is sized before the control goes in: its navigator keeps its right margin only
        ' when it is never squeezed below its designed width.
        frm.Controls.Add(spc)
        spc.SplitterDistance = 260
        spc.Panel1.Controls.Add(m_grid) : spc.Panel1.Controls.Add(btnLocal)
        spc.Panel2.Controls.Add(m_scan)
        AddHandler btnLocal.Click, AddressOf LocalClick
        AddHandler m_grid.CurrentCellChanged, AddressOf RowChanged

        AddHandler frm.Load, Sub()
                                 m_grid.DataSource = dt.DefaultView
                                 ' dataset, path manager, writable, error holder, grid, keep layer, save after rotate
                                 m_scan.SetArgs(New Object() {m_ds, m_pfm, True, New DalteTia.LogModule.YWMessage(), m_grid, False, False})
                                 m_scan.SetDataForm1(True)
                                 RowChanged(m_grid, EventArgs.Empty)
                             End Sub
        Application.Run(frm)
    End Sub

    ''' <summary>Hands the control the chosen material and shows its pages.</summary>
    Private Sub RowChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim iRow As Integer = m_grid.CurrentRowIndex
        If iRow < 0 Then Return
        Dim row As DataRow = m_ds.Tables(0).DefaultView(iRow).Row
        m_scan.SetIndexValue(New Object() {iRow, m_iLastRow, 1, row("CLBH").ToString(), CInt(Val(row("YS")))})
        m_iLastRow = iRow
        m_scan.RefreshPic()
    End Sub

    Private Sub LocalClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim iRow As Integer = m_grid.CurrentRowIndex
        If iRow < 0 Then Return
        If m_pfm.SelectLocalFile(m_ds.Tables(0).DefaultView(iRow)("CLBH").ToString()) Then
            RowChanged(m_grid, EventArgs.Empty)
        End If
    End Sub
End Module
