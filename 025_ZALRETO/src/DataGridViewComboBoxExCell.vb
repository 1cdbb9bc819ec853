' Text cell that edits through a DataGridViewComboBoxExEditingControl bound to its owning column's
' list settings. It keeps its value as a string that starts empty on new rows.
Imports System.ComponentModel

Public Class DataGridViewComboBoxExCell
    Inherits DataGridViewTextBoxCell
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As DataGridViewComboBoxExEditingControl = TryCast(DataGridView.EditingControl, DataGridViewComboBoxExEditingControl)

        ' The DirectCast requires the owning column to be a DataGridViewComboBoxExColumn.
        Dim col As DataGridViewComboBoxExColumn = DirectCast(OwningColumn, DataGridViewComboBoxExColumn)
        ctl.DataSource = col.DataSource
        ctl.DisplayMember = col.DisplayMember
        ctl.ValueMember = col.ValueMember


        ' The cell's text is set after the binding properties, so it is the last value applied to
        ' the control.
        ctl.Text = Convert.ToString(Value)
    End Sub


    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewComboBoxExEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(String)
        End Get
    End Property
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return ""
        End Get
    End Property
End Class
