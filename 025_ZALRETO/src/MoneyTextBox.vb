' A text box for money amounts that shows a message and keeps focus while its text has too many
' characters or decimal places.
Imports System.ComponentModel

''' <summary>
''' 功能：符合金额特性的可用的文本框
''' </summary>
Public Class MoneyTextBox

    ''' <summary>
    ''' 默认创建
    ''' </summary>
    Public Sub New()
        MyBase.new()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Question Begin"

    ''' <summary>
    ''' 是不是符合数据库里面标准的双精度数并满足小数点后三位的要求。
    ''' </summary>
    Private Function IsNumber14d3(ByVal sText As String) As Boolean

        sText = sText.Trim

        ' Counts characters, not digits, after trimming. With no decimal point up to 14 characters
        ' are allowed. With a point, up to 15 are allowed in all, with at most three after it, so
        ' 12.345 passes and 12.3456 fails.
        If sText.IndexOf(".") < 0 Then
            If sText.Length < 15 Then
                Return True
            End If
        Else
            If Not (sText.Length >= 16 OrElse sText.Substring(sText.IndexOf("."c) + 1).Length >= 4) Then
                Return True
            End If
        End If

        Return False
    End Function

#End Region

    Private Sub MoneyTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        If Not IsNumber14d3(Me.Text) Then
            MsgBox("输入的金额大于可以接受的精度(14.3),请重新输入!", MsgBoxStyle.Information, "提示")
            e.Cancel = True
        End If
    End Sub
End Class
