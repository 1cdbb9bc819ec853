' Shows a strip of zoomed thumbnail PictureBoxes, one per image file, and marks those whose image
' still needs uploading. Each box's Tag holds its file path, and every selection and file-name
' property reads the path back from there. The ImageInfo overload of AddFiles keeps the caller's
' list, sorts it by XH, drops deleted entries and passes the remaining paths to the string
' overload, which builds the boxes without images. RefreshCell later loads a 48x48 thumbnail
' through SetFlag and looks up the stored list to decide whether to draw the shared upload flag.
Imports System.IO
Imports System.Windows.Forms

Namespace SouthCameraScan

    Public Class FCPictureNavigationWPFV2
        Inherits ZALRETO.CtrlNavigationV
        ''' <summary>
        ''' Same list instance passed to the ImageInfo overload of AddFiles, already sorted,
        ''' including deleted entries; calling the string overload alone leaves it unchanged.
        ''' </summary>
        Private m_lsImageInfo As List(Of ImageInfo)
        ''' <summary>
        ''' Shared by every instance and loaded from resources only the first time a cell needs the
        ''' flag.
        ''' </summary>
        Private Shared m_imgFlag As Image = Nothing

        Public ReadOnly Property SelectedFileName() As String
            Get
                If Me.SelectedItem IsNot Nothing Then
                    Return CType(Me.SelectedItem, PictureBox).Tag.ToString()
                Else
                    Return String.Empty
                End If
            End Get
        End Property
        Public ReadOnly Property SelectedFileNames() As String()
            Get
                ' When SelectedItems is Nothing, the result is a one-element array holding
                ' SelectedFileName, which is an empty string if nothing is selected.
                If Me.SelectedItems IsNot Nothing Then
                    Dim arrList As New ArrayList()
                    Dim pPictureBox As PictureBox
                    For Each pPictureBox In Me.SelectedItems
                        arrList.Add(pPictureBox.Tag.ToString())
                    Next
                    arrList.TrimToSize()
                    Dim arr(arrList.Count - 1) As String
                    arrList.CopyTo(arr)
                    Return arr
                Else
                    Dim strFiles(0 To 0) As String
                    strFiles(0) = Me.SelectedFileName
                    Return strFiles
                End If
            End Get
        End Property
        Public ReadOnly Property FileNames() As String()
            Get
                If Me.Items IsNot Nothing Then
                    ' With zero items the bound is -1, so an empty array is returned, not Nothing.
                    Dim strFiles(Me.Items.Count - 1) As String
                    For i As Integer = 0 To Me.Items.Count - 1
                        strFiles(i) = CType(Me.Items(i), PictureBox).Tag.ToString()
                    Next
                    Return strFiles
                End If
                Return Nothing
            End Get
        End Property

        Public Overloads Sub AddFiles(ByVal lsImageInfo As List(Of ImageInfo))
            If lsImageInfo Is Nothing Then
                Exit Sub
            End If
            m_lsImageInfo = lsImageInfo
            ' Sorts the caller's list in place, ascending by XH; for example, XH values 3, 1, 2
            ' become 1, 2, 3.
            lsImageInfo.Sort(AddressOf CompareByXH)
            Dim lsPaths As New List(Of String)
            For Each item As ImageInfo In lsImageInfo
                If item.DeleteFlag = False Then
                    lsPaths.Add(item.FilePath)
                End If
            Next
            Me.AddFiles(lsPaths.ToArray())
        End Sub

        Private Function CompareByXH(ByVal info1 As ImageInfo, ByVal info2 As ImageInfo) As Integer
            If info1.XH > info2.XH Then
                Return 1
            ElseIf (info1.XH < info2.XH) Then
                Return -1
            Else
                Return 0
            End If
        End Function
        Public Overloads Sub AddFiles(ByVal strFileNames() As String)
            ' Runs before the Nothing check, so passing Nothing still empties the strip.
            Me.ClearRange()
            If strFileNames Is Nothing Then
                Exit Sub
            End If
            Dim pPictureBox As PictureBox = Nothing
            Dim arrList As New ArrayList()
            For Each strPath As String In strFileNames
                pPictureBox = New PictureBox()
                With pPictureBox
                    .Cursor = Cursors.Hand
                    ' Left empty here; RefreshCell fills it through SetFlag.
                    .Image = Nothing
                    .Tag = strPath
                    .SizeMode = PictureBoxSizeMode.Zoom
                End With
                arrList.Add(pPictureBox)
            Next
            If arrList.Count > 0 Then
                Dim pPictureBoxs(arrList.Count - 1) As PictureBox
                arrList.CopyTo(pPictureBoxs)
                Me.AddRange(pPictureBoxs)
            End If
        End Sub

        Protected Overrides Sub SetSelControlStyle(ByRef ctl As Control)
            CType(ctl, PictureBox).BorderStyle = BorderStyle.FixedSingle
        End Sub
        Protected Overrides Sub SetUnSelControlStyle(ByRef ctl As Control)
            CType(ctl, PictureBox).BorderStyle = BorderStyle.None
        End Sub
        ''' <summary>
        ''' index must be a valid position in Items.
        ''' </summary>
        Public Overrides Sub RefreshCell(ByVal index As Integer)
            Dim pCell As PictureBox = CType(Items(index), PictureBox)
            SetFlag(pCell)
        End Sub

        Private Function NeedsUpLoad(ByVal strPath As Object) As Boolean
            If m_lsImageInfo Is Nothing Then
                Return False
            End If
            For Each item As ImageInfo In m_lsImageInfo
                ' Matches on the full path or on the file name alone, so "C:\a\x.jpg" matches
                ' "D:\b\x.jpg"; the first non-deleted match in XH order decides the result.
                If item.DeleteFlag = False AndAlso (item.FilePath = strPath OrElse Path.GetFileName(item.FilePath) = Path.GetFileName(CStr(strPath))) Then
                    Return item.NeedUpLoad
                End If
            Next
            Return False
        End Function
        Protected Overrides Sub SetFlag(ByVal pCell As PictureBox)
            ' Loads a 48x48 thumbnail from the file path stored in Tag.
            Dim objImgReduce As Image = DalteTia.ImageClass.StaticGetReducedImage(48, 48, CStr(pCell.Tag))
            pCell.Image = objImgReduce
            If NeedsUpLoad((pCell.Tag)) Then
                Me.SetModifiedStyle(pCell)
            Else
                ' Clears any flag drawn on an earlier refresh once the image no longer needs
                ' uploading.
                pCell.BackgroundImage = Nothing
            End If
        End Sub
        Private Sub SetModifiedStyle(ByVal pCell As PictureBox)
            If m_imgFlag Is Nothing Then
                m_imgFlag = My.Resources.Resources.upload
            End If
            If m_imgFlag IsNot Nothing Then
                Dim pImage As Image = pCell.BackgroundImage
                Dim pGraphic As Graphics
                ' Reuses the existing background, so the flag is drawn over it; a new bitmap takes
                ' the cell's current size.
                If pImage Is Nothing Then
                    pImage = New Bitmap(pCell.Width, pCell.Height)
                End If
                pGraphic = Graphics.FromImage(pImage)
                ' Drawn at its own size, offset one pixel from the top-left corner.
                pGraphic.DrawImage(m_imgFlag, New Point(1, 1))

                pGraphic.Dispose()
                pCell.BackgroundImage = pImage
            End If
        End Sub

    End Class
End Namespace
