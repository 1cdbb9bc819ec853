''' <summary>
''' ComboBox with a public flag, isInEditOrNavigateMode, that starts True.
''' </summary>
Public Class DataGridComboBox
    Inherits ComboBox
    Public Sub New()
        Me.isInEditOrNavigateMode = True
    End Sub

    Public isInEditOrNavigateMode As Boolean
End Class
