' Shows the image files from the UpLoad and DownLoad subfolders of a given folder as PictureBox
' items in a CtrlNavigationV list, and each box stores its file path in Tag. The folder overload
' of AddFiles merges the names that FileLib returns for both subfolders and passes them on. The
' array overload sorts the names with FileSort, makes one box per name and hands the boxes to
' AddRange. The boxes have no image until RefreshCell loads one, and the selected box is marked by
' a single border.
Imports DalteTia
Imports DalteTia.ImageClass

''' <summary>
''' 负责管理病人图像信息
''' </summary>
Public Class FCPictureNavigationWPFV
    Inherits CtrlNavigationV
#Region "属性定义："

    Public ReadOnly Property SelectedFileName() As String
        Get
            If Not SelectedItem Is Nothing Then
                ' Tag holds the path string set in AddFiles.
                Return CType(SelectedItem, PictureBox).Tag.ToString
            Else
                Return String.Empty
            End If
        End Get
    End Property


    Public ReadOnly Property SelectedFileNames() As String()
        Get
            ' If SelectedItems is Nothing, the result is a one-element array holding
            ' SelectedFileName, which may be the empty string.
            If Not SelectedItems Is Nothing Then
                Dim temp As New ArrayList
                Dim item As PictureBox
                For Each item In SelectedItems
                    temp.Add(item.Tag.ToString)
                Next
                temp.TrimToSize()
                Dim result(temp.Count - 1) As String
                temp.CopyTo(result)
                Return result
            Else
                Dim result(0) As String
                result(0) = SelectedFileName
                Return result
            End If
        End Get
    End Property


    Public ReadOnly Property FileNames() As String()
        Get
            ' Nothing when Items is Nothing; an empty Items gives an empty array.
            If Not Items Is Nothing Then
                Dim result(Items.Count - 1) As String
                For i As Integer = 0 To Items.Count - 1
                    result(i) = CType(Items(i), PictureBox).Tag.ToString
                Next
                Return result
            Else
                Return Nothing
            End If

        End Get
    End Property
#End Region
#Region "方法定义："
    ''' <summary>
    ''' 添加一组图片文件
    ''' </summary>
    ''' <param name="strFilePath">图片文件夹位置</param>
    ''' <remarks>支持格式*.gif、*.bmp、*.jpg为扩展名的图片文件</remarks>

    Public Sub AddFiles(ByVal strFilePath As String)
        ' Both subfolders are read, with UpLoad names placed ahead of DownLoad names, but the
        ' later sort reorders the merged list as a whole.
        Dim strUploadFilePath As String = System.IO.Path.Combine(strFilePath, "UpLoad")
        Dim strDownloadFilePath As String = System.IO.Path.Combine(strFilePath, "DownLoad")

        Dim arrUploadFileNames() As String = FileLib.GetFiles(strUploadFilePath, "")
        Dim arrDownloadFileNames() As String = FileLib.GetFiles(strDownloadFilePath, "")

        Dim arrFileNameList As New List(Of String)
        ' A Nothing or empty result from either folder is skipped, so an empty list can still be
        ' passed on.
        If Not arrUploadFileNames Is Nothing AndAlso arrUploadFileNames.Length > 0 Then
            arrFileNameList.AddRange(arrUploadFileNames)
        End If
        If Not arrDownloadFileNames Is Nothing AndAlso arrDownloadFileNames.Length > 0 Then
            arrFileNameList.AddRange(arrDownloadFileNames)
        End If


        '添加文件到箭头移动控件
        AddFiles(arrFileNameList.ToArray)
    End Sub


    Public Sub AddFiles(ByVal strFileNames() As String)
        ' Runs before the Nothing check, so a Nothing argument still calls ClearRange and then
        ' adds nothing.
        Me.ClearRange()
        If strFileNames Is Nothing Then Exit Sub
        ' Sorts the caller's array in place.
        Array.Sort(strFileNames, New FileSort(SortType.FileName))
        Dim temp As New ArrayList
        Dim image As PictureBox = Nothing
        For Each item As String In strFileNames
            image = New PictureBox
            With image
                .Cursor = System.Windows.Forms.Cursors.Hand
                ' No image is loaded here; RefreshCell fills it later from the path in Tag.
                .Image = Nothing
                .Tag = item
                .SizeMode = PictureBoxSizeMode.Zoom
            End With
            temp.Add(image)
        Next

        ' An empty array adds nothing to the control.
        If temp.Count > 0 Then
            Dim pictureItems(temp.Count - 1) As PictureBox
            temp.CopyTo(pictureItems)
            Me.AddRange(pictureItems)
        End If

    End Sub

    Protected Overrides Sub SetSelControlStyle(ByRef ctl As System.Windows.Forms.Control)
        ' Selection is shown only through the border; SetUnSelControlStyle removes it again.
        CType(ctl, PictureBox).BorderStyle = BorderStyle.FixedSingle
    End Sub

    Protected Overrides Sub SetUnSelControlStyle(ByRef ctl As System.Windows.Forms.Control)
        CType(ctl, PictureBox).BorderStyle = BorderStyle.None
    End Sub

    Public Overrides Sub RefreshCell(ByVal index As Integer)
        Dim image As PictureBox = CType(Items(index), PictureBox)
        Dim oldImage As System.Drawing.Image = image.Image
        ' The reduced image is assigned before the old one is disposed, so the box never holds a
        ' disposed image.
        image.Image = StaticGetReducedImage(32, 48, image.Tag)
        If Not oldImage Is Nothing Then oldImage.Dispose()
    End Sub
#End Region

End Class
