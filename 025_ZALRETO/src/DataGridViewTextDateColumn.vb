''' <summary>
''' Text box column with no members beyond those it inherits.
''' </summary>
Public Class DataGridViewTextDateColumn
    Inherits DataGridViewTextBoxColumn
End Class
