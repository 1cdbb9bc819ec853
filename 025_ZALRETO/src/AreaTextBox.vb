''' <summary>
''' Text box that, on validation, refuses to lose focus and shows a message when the trimmed text is
''' too long for the 13.4 area format.
''' </summary>
Public Class AreaTextBox
    Inherits FloatTextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    '13.4生物正数
    Private Function IsNumber13d4(ByVal sText As String) As Boolean
        sText = sText.Trim
        If sText.IndexOf(".") < 0 Then
            If sText.Length < 14 Then Return True
        Else
            ' With a point, the trimmed text may have at most 14 characters and at most 4 after
            ' the point; only lengths are checked, not digits.
            If (sText.Length >= 15 OrElse sText.Substring(sText.IndexOf("."c) + 1).Length >= 5) Then Return False Else Return True
        End If

        Return False
    End Function

    Private Sub AreaTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        If Not IsNumber13d4(Text) Then
            MsgBox("输入的面积大于可以接受的精度(13.4),请重新输入!", MsgBoxStyle.Information, "提示")
            e.Cancel = True
        End If
    End Sub
End Class
