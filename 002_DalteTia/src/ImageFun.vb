Imports System.IO
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Thumbnails for the picture strips.
''' </summary>
Public Class ImageClass
    ''' <summary>
    ''' A w by h thumbnail of the image file; the file is read into memory so it stays unlocked.
    ''' Nothing when the file is missing or no image.
    ''' </summary>
    Public Shared Function StaticGetReducedImage(ByVal iWidth As Integer, ByVal iHeight As Integer, ByVal strFileName As String) As Image
        Try
            If Not File.Exists(strFileName) Then Return Nothing
            Using ms As New MemoryStream(File.ReadAllBytes(strFileName)), img As Image = Image.FromStream(ms)
                Return New Bitmap(img, iWidth, iHeight)
            End Using
        Catch ex As Exception
            OutputLog(ex, Nothing)
            Return Nothing
        End Try
    End Function
End Class

Public Class PICFileLib
    ''' <summary>
    ''' The image's bytes in its own format (BMP for an image made in memory).
    ''' </summary>
    Public Shared Function Image2Bytes(ByVal img As Image) As Byte()
        Using ms As New MemoryStream()
            Dim fmt As ImageFormat = img.RawFormat
            If fmt.Equals(ImageFormat.MemoryBmp) Then fmt = ImageFormat.Bmp
            img.Save(ms, fmt)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The image held in the bytes; Nothing for no bytes. The stream stays open with the image.
    ''' </summary>
    Public Shared Function Bytes2Image(ByVal bytes() As Byte) As Image
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return Nothing
        Return Image.FromStream(New MemoryStream(bytes))
    End Function
End Class

Public Class Bmp2Jpeg
    ''' <summary>
    ''' Writes image bytes (BMP or any format GDI+ reads) as a JPEG file.
    ''' </summary>
    Public Function BmpToJpegFile(ByVal byteData() As Byte, ByVal strFilePath As String) As Boolean
        Using ms As New MemoryStream(byteData), img As Image = Image.FromStream(ms)
            img.Save(strFilePath, ImageFormat.Jpeg)
        End Using
        Return True
    End Function
End Class

''' <summary>
''' DES with the library's own key, for settings kept in INI files (Base64 text).
''' </summary>
Public Class SimpleEncrypt
    Private Shared ReadOnly m_Key() As Byte = Encoding.ASCII.GetBytes("DalteTia")

    Public Shared Function DESEncrypt(ByVal strText As String) As String
        Using des As New DESCryptoServiceProvider(), enc As ICryptoTransform = des.CreateEncryptor(m_Key, m_Key)
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(strText)
            Return Convert.ToBase64String(enc.TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function

    Public Shared Function DESDecrypt(ByVal strText As String) As String
        Using des As New DESCryptoServiceProvider(), dec As ICryptoTransform = des.CreateDecryptor(m_Key, m_Key)
            Dim bytes() As Byte = Convert.FromBase64String(strText)
            Return Encoding.UTF8.GetString(dec.TransformFinalBlock(bytes, 0, bytes.Length))
        End Using
    End Function
End Class
