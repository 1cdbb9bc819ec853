''' <summary>
''' A Label that shows an image loaded from a file path and uses a single-line border as its clicked
''' mark. Setting FileName disposes the previous image first. If loading fails, the error is caught
''' and ignored, so the label is left with no image while FileName still holds the new path.
''' </summary>
Public Class PictureSmallViewer
    Inherits Label

    '文件名
    Dim m_strFileName As String

    '属性

    '文件名
    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal value As String)
            Try
                Dim oldImage As System.Drawing.Image = Me.Image
                Me.Image = Nothing
                If oldImage IsNot Nothing Then oldImage.Dispose()
                m_strFileName = value
                Me.Image = Image.FromFile(value)
            Catch ex As Exception
            End Try

        End Set
    End Property

    '重制点击样式
    Public Sub ResetClickStyle()
        Me.BorderStyle = Windows.Forms.BorderStyle.None
    End Sub

    '设置点击样式
    Public Sub SetClickStyle()
        Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
    End Sub

End Class
