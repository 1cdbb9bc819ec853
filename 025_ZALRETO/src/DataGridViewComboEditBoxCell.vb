' Combo box cell whose editor also accepts typed text. When the cell is unbound, each value met
' while formatting is added to the cell and column lists. When it is bound to a DataTable, text
' that matches no MC entry is added as a new row during validation. The Validating handler is
' attached at each edit start and detached after its first run.
Imports System.ComponentModel

Public Class DataGridViewComboEditBoxCell : Inherits DataGridViewComboBoxCell
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)

        Dim control As ComboBox = TryCast(Me.DataGridView.EditingControl, ComboBox)
        If Not control Is Nothing Then
            ' DropDown style lets the user type text that is not in the list.
            control.DropDownStyle = ComboBoxStyle.DropDown
            AddHandler control.Validating, AddressOf comboBox_Validating
        End If
    End Sub
    '实现单元格(GetFormattedValue)，在格式化该单元格时显示一个文本框，但当DataGridViewComboEditBoxCell包含一个不在列表中的有效值时，
    '在该单元格的默认行为中将不显示此值
    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object
        If Not value Is Nothing AndAlso DataSource Is Nothing Then
            If value.ToString().Trim() <> String.Empty Then
                ' Adding the missing value to both lists lets the base formatter find it in the
                ' list.
                If Items.IndexOf(value) = -1 Then
                    Items.Add(value)
                    Dim comboColumn As DataGridViewComboBoxColumn = TryCast(OwningColumn, DataGridViewComboBoxColumn)
                    comboColumn.Items.Add(value)
                End If

            End If
        End If
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

    Private Sub comboBox_Validating(ByVal sender As Object, ByVal e As CancelEventArgs)
        Try
            Dim ctrlComboBox As DataGridViewComboBoxEditingControl = TryCast(sender, DataGridViewComboBoxEditingControl)
            ' Blank text adds nothing, but the Finally block still detaches the handler.
            If ctrlComboBox.Text.Trim() = String.Empty Then Return
            Dim dataGridView As DataGridView = ctrlComboBox.EditingControlDataGridView
            Dim objText As Object = ctrlComboBox.Text
            If CheckItemExists(objText) = False Then
                ' DataSource must be a DataTable with DM and MC columns. Otherwise the cast or
                ' indexing throws, and the Catch discards the error.
                Dim tbl As DataTable = DirectCast(DataSource, DataTable)
                Dim row As DataRow = tbl.NewRow()
                row("DM") = objText
                row("MC") = objText
                ' The new row's values are copied in through ItemArray, with DM and MC both set to
                ' the typed text.
                tbl.Rows.Add(row.ItemArray)
                dataGridView.CurrentCell.Value = objText
            End If
        Catch ex As Exception
        Finally
            Dim comboBox As ComboBox = TryCast(sender, ComboBox)
            RemoveHandler comboBox.Validating, AddressOf comboBox_Validating
        End Try
    End Sub

    Private Function CheckItemExists(ByVal objVal As Object) As Boolean
        For Each row As DataRow In (DirectCast(DataSource, DataTable)).Rows
            ' Existence is judged only by the MC column matching the typed text.
            If row("MC") = objVal.ToString() Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
