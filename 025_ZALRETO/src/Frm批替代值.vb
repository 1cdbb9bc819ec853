' Lets the user pick one visible, editable column of an FCDataGrid and one value, then writes that
' value into that column for every row of the view taken from the grid's data source. The caller
' sets FCDG and SelColIndex before the form loads, because the Load handler reads both. Loading
' lists the candidate columns, preselects the requested one and shows its current-row value in an
' editor chosen by the column style's type. m_iCtlType records that choice so GetInputVal, run
' from the OK button, knows which editor to read. A failed write rolls back the rows already
' changed and keeps the dialog open.
Imports System.Windows.Forms
Imports System.Data
Imports DalteTia
Imports DalteTia.MessageShow

Public Class Frm批替代值

    Private m_dgSrc As FCDataGrid

    Private m_iSelColIndex As Integer

    ''' <summary>
    ''' Rows of this view are both read for the current value and overwritten by GetInputVal.
    ''' </summary>
    Private m_dv As DataView
    ''' <summary>
    ''' Grid's current row index, used as a position into m_dv; -1 means no current row.
    ''' </summary>
    Private m_iSelRowIndex As Integer

    ''' <summary>
    ''' 1 text box, 2 date box, 3 bound drop-down list, 4 free-text combo; 0 until ShowValue matches
    ''' a column style.
    ''' </summary>
    Private m_iCtlType As Integer

    Public WriteOnly Property FCDG() As FCDataGrid
        Set(value As FCDataGrid)
            m_dgSrc = value

            ' Taken once when the grid is assigned, so later changes to the grid's DataSource are
            ' not seen.
            m_dv = DalteTia.clsDataSource.GetDesDataSrc(value.DataSource, DalteTia.clsDataSource.数据源.只读)
        End Set
    End Property

    Public WriteOnly Property SelColIndex() As Integer
        Set(value As Integer)
            m_iSelColIndex = value

        End Set
    End Property

    ''' <summary>
    ''' Builds a one-table DataSet of header text (CNWORD) and mapping name (DBWORD) from the first
    ''' table style; returns Nothing after logging if anything throws.
    ''' </summary>
    Private Function GetComDs() As DataSet
        Try
            Dim ds As New DataSet

            Dim dt As New DataTable

            Dim dcCName As New DataColumn
            dcCName.ColumnName = "CNWORD"
            dcCName.DataType = GetType(String)

            Dim dcDBName As New DataColumn
            dcDBName.ColumnName = "DBWORD"
            dcDBName.DataType = GetType(String)

            dt.Columns.Add(dcCName)
            dt.Columns.Add(dcDBName)

            ds.Tables.Add(dt)

            If Not m_dgSrc.DataSource Is Nothing AndAlso _
                m_dgSrc.TableStyles.Count > 0 AndAlso _
                m_dgSrc.TableStyles.Item(0).GridColumnStyles.Count > 0 _
            Then

                For idx As Integer = 0 To m_dgSrc.TableStyles.Item(0).GridColumnStyles.Count - 1

                    Dim dgsClmHeader As DataGridColumnStyle = m_dgSrc.TableStyles.Item(0).GridColumnStyles.Item(idx)

                    ' Zero-width and read-only columns are left out, so with three styles where
                    ' the second has width 0, the list gets two rows.
                    If dgsClmHeader.Width > 0 AndAlso dgsClmHeader.ReadOnly = False Then

                        Dim dr As DataRow = ds.Tables.Item(0).NewRow
                        dr.Item("CNWORD") = m_dgSrc.TableStyles.Item(0).GridColumnStyles.Item(idx).HeaderText
                        dr.Item("DBWORD") = m_dgSrc.TableStyles.Item(0).GridColumnStyles.Item(idx).MappingName
                        ds.Tables.Item(0).Rows.Add(dr)
                    End If
                Next
            End If

            Return ds
        Catch ex As Exception
            Dim str As String
            str = ex.ToString
            modOutputLog.OutputLog(str, Nothing)
            Return Nothing
        End Try
    End Function

    Private Sub Beloaded()
        Dim ds As DataSet = GetComDs()

        If ds Is Nothing Then

            ShowMsg("获得设置列数据失败!", MsgStyle.Err)
        Else
            ' Captured before the column list is bound so ShowValue reads the row that was current
            ' when the dialog opened.
            m_iSelRowIndex = m_dgSrc.CurrentRowIndex

            With Me.ComBoxCol
                .DataSource = ds.Tables.Item(0).DefaultView
                .ValueMember = "DBWORD"
                .DisplayMember = "CNWORD"

                ' Selection goes by mapping name because SelColIndex counts every style, while the
                ' list holds only the filtered ones; if that column was filtered out, nothing
                ' matches and the next lines fall back to the first item.
                .SelectedValue = m_dgSrc.TableStyles(0).GridColumnStyles(m_iSelColIndex).MappingName
                If .SelectedIndex < 0 AndAlso .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End With


            ' Called directly because SelectionChangeCommitted is raised only by user changes, not
            ' by the selection set above.
            If Me.ComBoxCol.SelectedIndex >= 0 Then
                ShowValue()
            End If

        End If
    End Sub

    Private Sub ShowValue()
        Dim strCurColName As String
        strCurColName = Me.ComBoxCol.GetItemText(Me.ComBoxCol.SelectedItem)

        Me.Text = String.Format("设置列[{0}]值", strCurColName)

        Dim strDBColName As String
        strDBColName = CStr(Me.ComBoxCol.SelectedValue)

        Dim dgClmStyle As DataGridColumnStyle
        dgClmStyle = m_dgSrc.TableStyles(0).GridColumnStyles(strDBColName)

        Dim strCurValue As String = String.Empty
        ' With no current row the editor starts empty rather than reading m_dv(-1).
        If m_iSelRowIndex >= 0 Then
            strCurValue = m_dv(m_iSelRowIndex).Row(strDBColName).ToString
        End If

        If TypeOf (dgClmStyle) Is DataGridTextBoxColumn Then
            m_iCtlType = 1
            With Me.TxtValue
                .BringToFront()
                .Text = strCurValue
            End With

        ElseIf TypeOf (dgClmStyle) Is DataGridTextDateColumn Then
            m_iCtlType = 2
            With Me.txtDateValue
                .BringToFront()
                .Text = strCurValue

            End With
        ElseIf TypeOf (dgClmStyle) Is DataGridComboBoxColumn Then
            m_iCtlType = 3

            With Me.comboVal
                .BringToFront()
                ' DropDownList limits the choice to entries of the grid column's own combo data
                ' source.
                .DropDownStyle = ComboBoxStyle.DropDownList

                Dim dgComBox As DataGridComboBox
                dgComBox = CType(dgClmStyle, DataGridComboBoxColumn).Combo

                .DataSource = dgComBox.DataSource
                .DisplayMember = dgComBox.DisplayMember
                .ValueMember = dgComBox.ValueMember

                ' An empty current value leaves the list's default selection in place.
                If Not String.IsNullOrEmpty(strCurValue) Then
                    .SelectedValue = strCurValue
                End If
            End With
        ElseIf TypeOf (dgClmStyle) Is DataGridNBComboBoxColumn Then
            m_iCtlType = 4

            With Me.comboVal
                .BringToFront()
                .DropDownStyle = ComboBoxStyle.DropDown

                Dim dgComBox As DataGridNBComboBox
                dgComBox = CType(dgClmStyle, DataGridNBComboBoxColumn).Combo

                ' The bound source is cleared first because Items cannot be changed while a
                ' DataSource is set.
                .DataSource = Nothing
                .BeginUpdate()
                .Items.Clear()

                For idx As Integer = 0 To dgComBox.Items.Count - 1
                    .Items.Add(dgComBox.Items(idx))
                Next
                .EndUpdate()

                ' DropDown style lets Text hold a value that is not among the copied items.
                .Text = strCurValue
            End With

        End If
    End Sub

    Public Sub GetInputVal()
        Dim strActValue As String = Nothing
        Dim aRows() As DataRow = Nothing
        Dim aOldVals() As Object = Nothing

        Try
            ' Reads whichever editor ShowValue brought to the front; case 3 takes the bound value,
            ' not the displayed text.
            Select Case m_iCtlType
                Case 1
                    strActValue = Me.TxtValue.Text
                Case 2
                    strActValue = Me.txtDateValue.Text
                Case 3
                    If Me.comboVal.SelectedValue Is Nothing Then
                        strActValue = String.Empty
                    Else
                        strActValue = Me.comboVal.SelectedValue.ToString()
                    End If
                Case 4

                    strActValue = Me.comboVal.Text
            End Select

            Dim strDBColName As String
            strDBColName = CStr(Me.ComBoxCol.SelectedValue)

            '修改替代值
            ReDim aRows(m_dv.Count - 1)
            ' Both arrays are sized before the loop so the catch can tell touched rows: entries
            ' past the failing row stay Nothing.
            ReDim aOldVals(m_dv.Count - 1)
            For idx As Integer = 0 To m_dv.Count - 1
                ' The old value is saved before the write, so with five rows and a failure at idx
                ' 2, rows 0 to 2 are all restored.
                aOldVals(idx) = m_dv(idx).Row(strDBColName)
                aRows(idx) = m_dv(idx).Row
                m_dv(idx).Row(strDBColName) = strActValue

            Next
        Catch ex As Exception
            If aRows IsNot Nothing Then
                For idx As Integer = 0 To aRows.Length - 1
                    If aRows(idx) IsNot Nothing Then
                        aRows(idx)(CStr(Me.ComBoxCol.SelectedValue)) = aOldVals(idx)
                    End If
                Next
            End If
            ' Overrides the OK button's result so the dialog stays open after the rollback.
            Me.DialogResult = System.Windows.Forms.DialogResult.None

            ShowMsg("批替代数据失败!", MsgStyle.Err)
        End Try

    End Sub

    Public Function GetSelColName() As String
        ' Returns the mapping name of the chosen column for the caller to use after the dialog
        ' closes.
        Return Me.ComBoxCol.SelectedValue.ToString
    End Function

    Private Sub ComBoxCol_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxCol.SelectionChangeCommitted
        ShowValue()
    End Sub

    Private Sub Frm批替代值_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Beloaded()
    End Sub

    ''' <summary>
    ''' ButOK's DialogResult is OK; a failed write resets it so the dialog stays open.
    ''' </summary>
    Private Sub ButOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOK.Click
        GetInputVal()
    End Sub

End Class
