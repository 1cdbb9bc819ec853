' Produces a numeric verification code of a given length, renders it as a noisy bitmap, and later
' checks user input against it. CreateCheckCodeImage takes a fresh code from GenCode and stores it
' in m_sCode, which VaildCode compares against. An image must therefore be created before
' validation, and each new image replaces the stored code.
Imports System.Security.Cryptography

Public Class CheckCode

    Private m_iLength As Integer
    Private m_sCode As String

    Public Sub New(ByVal iLength As Integer)
        m_iLength = iLength
    End Sub

#Region "私有方法"

    ''' <summary>
    ''' Draws one random byte per digit from the cryptographic generator. Bytes 250 to 255 are
    ''' rejected so the remaining 250 values split evenly, 25 per digit; for example, byte 137 gives
    ''' 137 Mod 10 = 7.
    ''' </summary>
    Private Function GenCode(ByVal length As Integer) As String
        Dim code As String = "0123456789"
        Dim sCode As String = String.Empty
        Dim buffer(0) As Byte
        Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
            For i As Integer = 0 To length - 1
                Do
                    rng.GetBytes(buffer)
                Loop While buffer(0) >= 250
                sCode &= code.Substring(buffer(0) Mod code.Length, 1)
            Next
        End Using
        Return sCode
    End Function

#End Region

    Public Function CreateCheckCodeImage() As Bitmap

        Dim sCode As String = GenCode(m_iLength)
        m_sCode = sCode
        ' Fifteen pixels per character by 22 pixels high, so a four-digit code gives a 60 by 22
        ' image.
        Dim bmp As New Bitmap(sCode.Length * 15, 22)

        Dim g As Graphics = Graphics.FromImage(bmp)
        Try
            Dim r As New Random()
            g.Clear(Color.White)

            ' 擾亂線

            For i As Integer = 0 To 25
                Dim x1 As Integer = r.Next(bmp.Width)
                Dim x2 As Integer = r.Next(bmp.Width)
                Dim y1 As Integer = r.Next(bmp.Height)
                Dim y2 As Integer = r.Next(bmp.Height)

                Using linePen As New Pen(Color.Silver)
                    g.DrawLine(linePen, x1, y1, x2, y2)
                End Using

                ' 給驗證碼兩邊加個邊框
                Using font As New Font("Verdana", 12, FontStyle.Bold)
                    Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
                    Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.Blue, Color.DarkRed, 1.2F, True)
                        Using borderPen As New Pen(Color.Silver)

                            g.DrawString(sCode, font, brush, 2, 2)
                            g.DrawRectangle(borderPen, 0, 0, bmp.Width - 1, bmp.Height - 1)
                        End Using
                    End Using
                End Using

            Next

            Return bmp

        Catch e As Exception
            bmp.Dispose()
            Return Nothing
        Finally
            g.Dispose()
        End Try

    End Function

    Public Function VaildCode(ByVal strCode As String) As Boolean
        Return Trim(strCode) = m_sCode
    End Function
End Class
