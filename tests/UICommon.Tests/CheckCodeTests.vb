''' <summary>
''' Checks a four-digit check code: its image must be 60 by 22 with coloured ink, and exactly one
''' string from 0000 to 9999 must validate, with or without padding spaces, while a shortened one
''' fails.
''' </summary>
Public Class CheckCodeTests
    <Fact>
    Public Sub ImageCarriesTheOnlyCodeThatValidates()
        Dim check As New UICommon.CheckCode(4)
        Using bmp As Bitmap = check.CreateCheckCodeImage()
            Assert.Equal(New Size(60, 22), bmp.Size)
            Dim bInk As Boolean = False
            For x As Integer = 1 To bmp.Width - 2
                For y As Integer = 1 To bmp.Height - 2
                    Dim c As Color = bmp.GetPixel(x, y)
                    ' Ink means blue or red more than 60 above green; the loops skip the outer
                    ' pixel ring.
                    If c.B > c.G + 60 OrElse c.R > c.G + 60 Then bInk = True
                Next
            Next
            Assert.True(bInk)
        End Using
        Dim strMatch As String = Nothing
        For i As Integer = 0 To 9999
            If check.VaildCode(i.ToString("0000")) Then
                Assert.Null(strMatch)
                strMatch = i.ToString("0000")
            End If
        Next
        Assert.NotNull(strMatch)
        Assert.True(check.VaildCode(" " & strMatch & " "))
        Assert.False(check.VaildCode(strMatch.Substring(1)))
    End Sub
End Class
