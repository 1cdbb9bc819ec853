''' <summary>
''' Edits the data-binding record for one report cell, stored in table index 2 of a caller-supplied
''' DataSet and keyed by the Sheet, Row and Col properties. Those properties and DataSource must be
''' set before the form loads, because Load uses them to find any existing record. Load then fills
''' the source combo from table index 1 for this sheet and fills the field combo by running the
''' chosen source's stored SQL. OK writes the selections into the found row or a newly added one,
''' Delete marks the row deleted, and Closing passes the dataset to ClearObj.
''' </summary>
Public Class frm单元格数据属性
    Private m_iCurSheet As Integer
    Private m_iCurRow As Integer
    Private m_iCurCol As Integer
    Private m_dsDataSrc As DataSet
    Private m_drCurSel As DataRow

    Public Property Sheet() As Integer
        Get
            Return m_iCurSheet
        End Get
        Set(ByVal Value As Integer)
            m_iCurSheet = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return m_iCurRow
        End Get
        Set(ByVal Value As Integer)
            m_iCurRow = Value
        End Set
    End Property

    Public Property Col() As Integer
        Get
            Return m_iCurCol
        End Get
        Set(ByVal Value As Integer)
            m_iCurCol = Value
        End Set
    End Property

    Public Property DataSource() As DataSet
        Get
            Return m_dsDataSrc
        End Get
        Set(ByVal Value As DataSet)
            m_dsDataSrc = Value
        End Set
    End Property

    Private Sub GetCurDataRow()
        ' LH is quoted as text while BYXH and HH are compared as numbers, so sheet 1, row 3,
        ' column 2 gives "BYXH=1 and HH=3 and LH='2'"; only the first match is kept.
        Dim strFilter As String = "BYXH=" & m_iCurSheet & " and HH=" & m_iCurRow & " and LH='" & m_iCurCol & "'"

        Dim drFilter As DataRow() = m_dsDataSrc.Tables(2).Select(strFilter)
        If Not drFilter Is Nothing AndAlso drFilter.Length > 0 Then
            m_drCurSel = drFilter(0)
        Else
            m_drCurSel = Nothing
        End If
    End Sub

    Private Sub SaveData()
        ' Nothing is written when the cell has no record and no source is chosen, but an existing
        ' record is still overwritten even if no source is selected.
        If m_drCurSel Is Nothing AndAlso comboSJYB.SelectedValue Is Nothing Then Exit Sub
        If m_drCurSel Is Nothing Then
            With m_dsDataSrc.Tables(2)
                ' The new row joins the table before its fields are set, so OK always leaves a row
                ' behind once this branch runs.
                m_drCurSel = .NewRow
                .Rows.Add(m_drCurSel)
            End With
        End If

        With m_drCurSel
            .Item("BYXH") = m_iCurSheet
            .Item("HH") = m_iCurRow
            .Item("LH") = m_iCurCol
            .Item("BXH") = comboSJYB.SelectedValue
            ' Keeps the field combo's display text rather than its SelectedValue, which Load later
            ' restores by setting Text.
            .Item("BZDM") = comboSJYZD.Text
            .Item("XTZHB") = chkMerge.Checked
        End With
    End Sub

    Private Sub DelData()
        If Not m_drCurSel Is Nothing Then
            m_drCurSel.Delete()
            comboSJYB.Text = String.Empty
            comboSJYB.Text = String.Empty
        End If
    End Sub

    Private Sub IniDataTable()
        Dim strFilter As String = "BYXH=" & m_iCurSheet

        ' The filter is set on the table's shared DefaultView, so the source combo lists only this
        ' sheet's sources.
        m_dsDataSrc.Tables(1).DefaultView.RowFilter = strFilter
        UICommon.CtrlFun.BindofComboBox(m_dsDataSrc.Tables(1).DefaultView, comboSJYB, New String() {"BMC", "BXH"}, True)
        If m_drCurSel Is Nothing Then
            ' With no selection, IniDataTableField exits at once and the field combo stays
            ' unbound.
            comboSJYB.SelectedIndex = -1
        Else
            comboSJYB.SelectedValue = m_drCurSel.Item("BXH").ToString
        End If

        IniDataTableField()
    End Sub

    Private Sub IniDataTableField()
        If comboSJYB.SelectedIndex = -1 Then Exit Sub

        ' BXH is inserted unquoted, so the source key is compared as a number.
        Dim strFilter As String = "BYXH=" & m_iCurSheet & " and BXH=" & comboSJYB.SelectedValue
        Dim drFilter As DataRow() = m_dsDataSrc.Tables(1).Select(strFilter)
        If drFilter Is Nothing OrElse drFilter.Length = 0 Then
            DalteTia.MessageShow.ShowMsg("数据源中没有字段!", DalteTia.MessageShow.MsgStyle.Exlamation)
            Exit Sub
        End If
        ' The field list comes from running this source's BSQL, and the result's first table must
        ' supply NewColName and OldColName columns.
        Dim strSQL As String = drFilter(0).Item("BSQL").ToString

        Dim dsTable As DataSet = DalteTia.clsSQL.GetSqlInfo(strSQL)
        If dsTable Is Nothing Then
            DalteTia.MessageShow.ShowMsg("数据源中没有字段!", DalteTia.MessageShow.MsgStyle.Exlamation)
            Exit Sub
        End If

        With comboSJYZD
            .DataSource = dsTable.Tables(0)
            .DisplayMember = "NewColName"
            .ValueMember = "OldColName"
        End With
    End Sub

    Private Sub frm单元格数据属性_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetCurDataRow()
        IniDataTable()
        If Not m_drCurSel Is Nothing Then
            ' Runs after IniDataTable has bound the field list, so the stored text can match one
            ' of its items.
            comboSJYZD.Text = m_drCurSel.Item("BZDM").ToString
            chkMerge.Checked = CType(m_drCurSel.Item("XTZHB"), Boolean)
        Else
            comboSJYZD.SelectedIndex = -1
        End If
    End Sub

    Private Sub frm单元格数据属性_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        DalteTia.CommonFun.ClearObj(m_dsDataSrc)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveData()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub comboSJYB_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboSJYB.SelectionChangeCommitted
        ' SelectionChangeCommitted fires only on a user pick, so the programmatic selection in
        ' IniDataTable does not reload the fields twice.
        IniDataTableField()
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        ' The form closes only after the user confirms the delete; declining leaves it open and
        ' the record untouched.
        If DalteTia.MessageShow.DelQuestion() Then
            DelData()
            Me.Close()
        End If
    End Sub
End Class
