Imports ZXing
Imports ZXing.Common

Namespace PDF417
    ''' <summary>
    ''' A PDF417 barcode of a text (UTF-8), drawn by ZXing.Net.
    ''' </summary>
    Public Class Pdf417lib
        Private m_strText As String = String.Empty

        ''' <summary>
        ''' Only stores the text; nothing is encoded until GetBarcodeImage reads the last value set.
        ''' </summary>
        Public Sub setText(ByVal strText As String)
            m_strText = strText
        End Sub

        Public Function GetBarcodeImage() As Image
            ' A new writer is built on each call, and the UTF-8 hint lets non-ASCII text, such as
            ' Chinese, be encoded.
            Dim writer As New BarcodeWriter()
            writer.Format = BarcodeFormat.PDF_417
            writer.Options = New EncodingOptions() With {.Margin = 2}
            writer.Options.Hints(EncodeHintType.CHARACTER_SET) = "UTF-8"
            Return writer.Write(m_strText)
        End Function
    End Class
End Namespace
