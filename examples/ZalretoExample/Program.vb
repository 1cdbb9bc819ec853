''' <summary>
''' Hosts the ZALRETO controls on a small house list: FCDataGridView (right-click a column header or the
''' top-left corner for its menus: export to Excel, find, batch replace), an FCTreeView built from the same
''' DataSet, money and ID-number boxes, and buttons opening the server settings and the advanced query.
''' </summary>
Module Program
    Private ReadOnly m_ds As New DataSet
    Private ReadOnly m_lblCond As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}

    Sub Main()
        Application.EnableVisualStyles()
        ' The table goes into m_ds because the tree below is bound to the same DataSet.
        Dim dt As DataTable = m_ds.Tables.Add("FW")
        dt.Columns.Add("FWBH", GetType(String))
        dt.Columns.Add("ZL", GetType(String))
        dt.Columns.Add("MJ", GetType(Double))
        dt.Rows.Add("007", "幸福路1号", 88.5)
        dt.Rows.Add("012", "和平街20号", 120.25)
        dt.Rows.Add("015", "和平街22号", 96.0)

        ' The host grants the export and keeps no export audit log.
        sharedParasLib.IsCanExpXls = True
        sharedParasLib.IsWriteExpXlsLog = False

        Dim frm As New Form With {.Text = "ZALRETO 示例", .Size = New Size(820, 520), .Name = "FrmZalretoExample"}
        Dim dgv As New FCDataGridView With {.Name = "dgvFW", .Dock = DockStyle.Fill}
        Dim tv As New FCTreeView With {.Dock = DockStyle.Left, .Width = 180}
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 64}
        Dim txtMoney As New MoneyTextBox With {.Width = 120}
        Dim txtID As New PeoPleSFZIDTextBox With {.Width = 160}
        Dim btnServer As New Button With {.Text = "服务器设置", .AutoSize = True}
        Dim btnQuery As New Button With {.Text = "定制高级查询", .AutoSize = True}
        pnl.Controls.AddRange(New Control() {New Label With {.Text = "金额", .AutoSize = True}, txtMoney, _
                                             New Label With {.Text = "身份证号", .AutoSize = True}, txtID, btnServer, btnQuery})
        Dim pnlCond As New Panel With {.Dock = DockStyle.Bottom, .Height = 24}
        pnlCond.Controls.Add(m_lblCond)
        ' Docking follows reverse z-order. pnlCond was added last, so it is docked first along the
        ' very bottom, pnl sits above it, tv takes the left edge and dgv fills what is left.
        frm.Controls.AddRange(New Control() {dgv, tv, pnl, pnlCond})
        AddHandler btnServer.Click, AddressOf ServerSetClick
        AddHandler btnQuery.Click, AddressOf QueryClick

        AddHandler frm.Load, Sub()
                                 dgv.DataSource = dt.DefaultView
                                 ' StyleSaveFile is set before SetDGStyle, and the style file
                                 ' lives in the program folder.
                                 dgv.StyleSaveFile = True
                                 dgv.SetDGStyle(Path.Combine(Application.StartupPath, "dgvFW.xml"), "0001")
                                 With tv
                                     .DataSource = m_ds
                                     ' Each of the three arrays has two entries, one for each tree
                                     ' level. The first level gets -1, the literal text "房屋" and
                                     ' an empty value. The second level gets 0, with ZL shown as
                                     ' text and FWBH as the value.
                                     .GroupIndex = New Integer() {-1, 0}
                                     .GroupDisplayFiled = New String() {"房屋", "ZL"}
                                     ' New String(1, 0) is a rectangular 2-by-1 array, so each
                                     ' level's value fields form one row.
                                     .GroupValueFiled = New String(1, 0) {{""}, {"FWBH"}}
                                     ' Initial runs only after DataSource and all three group
                                     ' arrays are set.
                                     .Initial()
                                     .ExpandAll()
                                 End With
                             End Sub
        Application.Run(frm)
    End Sub

    Private Sub ServerSetClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ss As New ServerSet("ZalretoExample", GetType(Object), Nothing)
        Dim remote As Object = ss.GetReomtObject()
        ' A Nothing result shows LastError's message. The label is shared with the query button,
        ' so whichever button was clicked last decides its text.
        m_lblCond.Text = If(remote Is Nothing, "服务器: " & ss.LastError.Message, "服务器已连接")
    End Sub

    Private Sub QueryClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Query items: field code and display name.
        Dim ds As New DataSet
        Dim dt As DataTable = ds.Tables.Add("CXXM")
        ' Columns added without a type are String columns.
        dt.Columns.Add("ZDM")
        dt.Columns.Add("ZDMC")
        dt.Rows.Add("FWBH", "房屋编号")
        dt.Rows.Add("ZL", "坐落")
        dt.Rows.Add("MJ", "面积")
        ' Using disposes the dialog once it closes. SQLCond is read only when the user pressed OK,
        ' and before the dialog is disposed.
        Using frm As New Frm定制高级查询
            frm.CXXM = ds
            If frm.ShowDialog() = DialogResult.OK Then m_lblCond.Text = "查询条件: " & frm.SQLCond
        End Using
    End Sub
End Module
