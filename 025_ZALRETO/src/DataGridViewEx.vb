' Extends DataGridView so that combo-box columns of DataGridViewComboBoxColumnEx whose style
' allows typing accept free text. When such an editor appears, its style is copied from the column
' and a Leave handler is attached. On leave, the typed text is looked up in the table behind the
' column's DataView, and a matching row is added if none exists. The last list item is then
' selected, which is expected to be the newly added row.
Imports System.Windows.Forms

Public Class DataGridViewEx
    Inherits DataGridView
    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If Not CurrentCell Is Nothing AndAlso TypeOf CurrentCell.OwningColumn Is DataGridViewComboBoxColumnEx Then
            Dim gridCol As DataGridViewComboBoxColumnEx = TryCast(CurrentCell.OwningColumn, DataGridViewComboBoxColumnEx)
            ' DropDownList columns keep the standard grid behaviour with no handler attached.
            If gridCol.DropDownStyle <> ComboBoxStyle.DropDownList Then
                Dim cb As ComboBox = TryCast(e.Control, ComboBox)
                cb.DropDownStyle = gridCol.DropDownStyle
                ' The handler is removed again in combo_Leave, so each editing session attaches it
                ' once.
                AddHandler cb.Leave, AddressOf combo_Leave
            End If
        End If
        MyBase.OnEditingControlShowing(e)
    End Sub

    Private Sub combo_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cb As ComboBox = TryCast(sender, ComboBox)
        RemoveHandler cb.Leave, AddressOf combo_Leave
        If Not CurrentCell Is Nothing AndAlso TypeOf CurrentCell.OwningColumn Is DataGridViewComboBoxColumnEx Then
            Dim gridCol As DataGridViewComboBoxColumnEx = TryCast(CurrentCell.OwningColumn, DataGridViewComboBoxColumnEx)
            ' The column's DataSource must be a DataView. Rows added to its table show up through
            ' the view in the combo list.
            Dim dt As DataTable = DirectCast(gridCol.DataSource, DataView).Table
            Dim bFind As Boolean = InitDropDownList(dt, cb.Text.ToString)
            If bFind = False Then
                ' Selects the last item, relying on the row just appended being last in the view.
                cb.SelectedItem = cb.Items.Item(cb.Items.Count - 1)
            End If
        End If
    End Sub

    Private Function InitDropDownList(ByRef dt As DataTable, ByVal value As String) As Boolean
        ' Any exception ends here and the function returns True, so the caller selects nothing.
        Try
            Dim bFind As Boolean = False

            Dim row As DataRow
            For Each row In dt.Rows
                ' Matches the typed text against the second column, compared as strings.
                If row(1).ToString = value.ToString Then
                    bFind = True
                    Exit For
                End If
            Next
            If bFind = False Then
                If dt.Columns.Contains("ID") = True Then
                    ' When the table has an ID column, one row carrying the typed text is added
                    ' for each distinct ID value.
                    Dim ids As Object = CType(DalteTia.clsDataSource.GetDistinctColValue(dt, "ID"), Object())
                    For Each id As String In ids
                        Dim newRow As DataRow = dt.NewRow()
                        newRow(0) = value.ToString
                        newRow(1) = value.ToString
                        newRow("ID") = id.ToString
                        ' Adds a fresh row built from the copied values rather than newRow itself.
                        dt.Rows.Add(newRow.ItemArray)
                    Next
                Else

                    Dim newRow As DataRow = dt.NewRow()
                    newRow(0) = value.ToString

                    newRow(1) = value.ToString

                    dt.Rows.Add(newRow.ItemArray)
                End If
            End If
            Return bFind
        Catch
            Return True
        End Try
    End Function
End Class
