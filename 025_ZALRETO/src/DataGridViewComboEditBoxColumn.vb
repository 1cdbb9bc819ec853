''' <summary>
''' Combo box column that creates every cell from a DataGridViewComboEditBoxCell template.
''' </summary>
Public Class DataGridViewComboEditBoxColumn : Inherits DataGridViewComboBoxColumn
    Public Sub New()
        Dim cell As New DataGridViewComboEditBoxCell()
        CellTemplate = cell
    End Sub
End Class
