''' <summary>
''' Radio button whose constructor makes popup its default flat style.
''' </summary>
Public Class FCRadioButton
    Inherits RadioButton

    Public Sub New()
        Me.FlatStyle = Windows.Forms.FlatStyle.Popup
    End Sub
End Class
