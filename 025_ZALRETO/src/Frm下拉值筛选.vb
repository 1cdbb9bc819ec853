' Lets the user pick one of a combo box's values from a list that narrows as they type. Beloaded
' reads the combo set through BindComboBox and binds a DataView of its values to lstValue, so
' BindComboBox must be set first. It also fills a PY column from each row's display text. Each
' edit of txtValue rebuilds the view's RowFilter. Double-clicking a row closes the form with OK,
' and the caller then reads GetSelectedText or GetSelectedValue.
Imports DalteTia

Public Class Frm下拉值筛选
    Dim m_comboBind As ComboBox
    Dim m_dvSource As DataView

    Property BindComboBox() As ComboBox
        Get
            Return m_comboBind
        End Get
        Set(ByVal value As ComboBox)
            m_comboBind = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False, binding nothing, when the combo has no items; otherwise binds the list and
    ''' returns True.
    ''' </summary>
    Function Beloaded() As Boolean
        Dim iCount As Integer = m_comboBind.Items.Count
        If iCount = 0 Then Return False

        ' With no data source, each item's ToString becomes a row in a one-column table MC, which
        ' serves as both display and value member.
        If m_comboBind.DataSource Is Nothing Then
            Dim dsSource As New DataSet
            dsSource.Tables.Add(New DataTable)
            dsSource.Tables(0).Columns.Add("MC")
            For i As Integer = 0 To iCount - 1
                dsSource.Tables(0).Rows.Add(New String() {m_comboBind.Items(i).ToString})
            Next
            dsSource.AcceptChanges()

            m_dvSource = dsSource.Tables(0).DefaultView
            With lstValue
                .DataSource = m_dvSource
                .DisplayMember = "MC"
                .ValueMember = "MC"
            End With
        Else
            If TypeOf (m_comboBind.DataSource) Is BindingSource Then
                Dim biSource As BindingSource = CType(m_comboBind.DataSource, BindingSource)
                ' This view sits on the BindingSource's own table, so the PY column is added to
                ' the caller's data; the BindingSource filter is copied so the list starts with
                ' the rows the combo shows.
                m_dvSource = CType(biSource.DataSource, DataSet).Tables(biSource.DataMember).DefaultView
                m_dvSource.RowFilter = biSource.Filter
            Else
                ' Other sources are copied first, so adding PY and filtering leave the combo's
                ' data unchanged.
                m_dvSource = CType(clsDataSource.GetDesDataSrc(m_comboBind.DataSource, clsDataSource.数据源.DataSet_), DataSet).Copy().Tables(0).DefaultView
            End If
            With lstValue
                .DataSource = m_dvSource
                .DisplayMember = m_comboBind.DisplayMember
                .ValueMember = m_comboBind.ValueMember
            End With
        End If

        If Not m_dvSource.Table.Columns.Contains("PY") Then
            m_dvSource.Table.Columns.Add("PY", GetType(String))
        End If

        ' PY is built from the display column, so pinyin matches the text shown in the list.
        For i As Integer = 0 To m_dvSource.Count - 1
            With m_dvSource.Item(i)
                .Item("PY") = clsString.GetPYByZW(.Item(lstValue.DisplayMember).ToString)
            End With
        Next
        Return True
    End Function

    Private Sub FilterData()
        ' Doubling single quotes keeps typed text inside the filter's string literal, e.g. O'Brien
        ' becomes O''Brien; wildcard and bracket characters are wrapped in brackets to match literally.
        Dim strText As String = EscapeLikeText(txtValue.Text)
        Dim strFilter As String = String.Empty
        If Not String.IsNullOrEmpty(strText) Then
            ' For input ab with display member MC the filter is MC like '%ab%' or PY like '%AB%';
            ' empty input clears the filter and shows every row.
            strFilter = String.Format("{0} like '%{2}%' or {1} like '%{3}%'", _
                                      lstValue.DisplayMember, "PY", strText, strText.ToUpper)
        End If
        m_dvSource.RowFilter = strFilter
    End Sub

    ''' <summary>
    ''' Shared and Friend, so other code in the assembly can escape text for a LIKE filter without
    ''' an instance of this form.
    ''' </summary>
    Friend Shared Function EscapeLikeText(ByVal strText As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In strText
            Select Case c
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("[").Append(c).Append("]")
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString
    End Function

    Function GetSelectedText() As String
        Return lstValue.Text
    End Function

    ''' <summary>
    ''' Returns an empty string when no row is selected, rather than the value of a stale selection.
    ''' </summary>
    Function GetSelectedValue() As String
        If lstValue.SelectedItem Is Nothing Then Return String.Empty
        Return CStr(lstValue.SelectedValue)
    End Function

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        FilterData()
    End Sub

    Private Sub lstValue_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstValue.DoubleClick
        ' Setting DialogResult before Close lets a caller that opened the form with ShowDialog see
        ' OK and read the selection.
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
