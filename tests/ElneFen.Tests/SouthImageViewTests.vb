Imports System.Reflection
Imports BitMiracle.LibTiff.Classic
Imports ElneFen

''' <summary>
''' SouthImageView as 028's capture controls host it: a form holds the viewer, OpenFile loads a
''' file, the mouse and the public edit methods change it, SaveCurFile writes it.
''' </summary>
Public Class SouthImageViewTests
    Implements IDisposable

    ''' <summary>
    ''' With Dock Fill, the viewer takes this 400x200 client area. That size sets the fit scale the
    ''' mouse coordinates below depend on.
    ''' </summary>
    Private ReadOnly m_form As New Form With {.ClientSize = New Size(400, 200)}
    Private ReadOnly m_view As New SouthImageView With {.Dock = DockStyle.Fill}
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "elnefen_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Showing the form and pumping messages gives the viewer its handle and docked size before any
    ''' file is opened.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_dir)
        m_form.Controls.Add(m_view)
        m_form.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The form and the viewer are disposed first, and then the temporary folder and its files are
    ''' deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_form.Dispose()
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>White pages of the given sizes, each with a red 10x10 square at its top-left.</summary>
    Private Function MakeTif(ByVal name As String, ByVal ParamArray sizes() As Size) As String
        ' Each size becomes one page. WriteDirectory ends the page, so the next pass of the loop
        ' starts another.
        Dim file As String = Path.Combine(m_dir, name)
        Using tif As Tiff = Tiff.Open(file, "w")
            For Each sz As Size In sizes
                tif.SetField(TiffTag.IMAGEWIDTH, sz.Width) : tif.SetField(TiffTag.IMAGELENGTH, sz.Height)
                tif.SetField(TiffTag.SAMPLESPERPIXEL, 3) : tif.SetField(TiffTag.BITSPERSAMPLE, 8)
                ' Each page is 8-bit RGB with a single strip that spans its whole height.
                tif.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB) : tif.SetField(TiffTag.ROWSPERSTRIP, sz.Height)
                tif.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG)
                For y As Integer = 0 To sz.Height - 1
                    Dim row(sz.Width * 3 - 1) As Byte
                    For x As Integer = 0 To sz.Width - 1
                        Dim red As Boolean = x < 10 AndAlso y < 10
                        ' Red is 255,0,0 and white is 255,255,255, so the green channel alone
                        ' tells them apart in the checks below.
                        row(x * 3) = 255 : row(x * 3 + 1) = If(red, 0, 255) : row(x * 3 + 2) = If(red, 0, 255)
                    Next
                    tif.WriteScanline(row, y)
                Next
                tif.WriteDirectory()
            Next
        End Using
        Return file
    End Function

    Private Sub Mouse(ByVal method As String, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown, OnMouseMove and OnMouseUp are protected members of Control. Reflection
        ' calls them on the viewer with the given button and client point, just as a real mouse
        ' event would.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_view, New Object() {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub OpenPagesRotateAndSaveAsJpeg()
        Assert.True(m_view.OpenFile(MakeTif("two.tif", New Size(40, 20), New Size(60, 30))))
        Assert.Equal(2, m_view.PageCount)
        Assert.True(m_view.IsFirstPage)
        ' GotoPage2(1) succeeds even though the viewer is already on the first page.
        Assert.True(m_view.GotoPage2(1))

        Assert.True(m_view.GotoNextPage())
        Assert.True(m_view.IsLastPage)
        Assert.Equal(New Size(60, 30), m_view.Picture.Size)
        ' At the last page, GotoNextPage returns False.
        Assert.False(m_view.GotoNextPage())
        Assert.True(m_view.GotoPrePage())
        Assert.Equal(New Size(40, 20), m_view.Picture.Size)

        ' Rotating the 40x20 first page by 90 degrees gives 20x40. Setting FilterExtend to jpg
        ' makes SaveCurFile write a JPEG.
        m_view.RotatePIC(90)
        m_view.FilterExtend = "jpg"
        Dim saved As String = Path.Combine(m_dir, "page1.jpg")
        Assert.True(m_view.SaveCurFile(saved))

        ' The bytes are read first, so the Bitmap does not keep the file open when Dispose deletes
        ' the folder.
        Using img As New Bitmap(New MemoryStream(File.ReadAllBytes(saved)))
            Assert.Equal(Imaging.ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
            Assert.Equal(New Size(20, 40), img.Size)
            ' Turned a quarter counter-clockwise, the red top-left corner is now bottom-left.
            Assert.True(img.GetPixel(4, 35).G < 80)
            ' JPEG blurs colours, so a green value below 80 is taken as red and one above 180 as
            ' white. The point (4,35) lies in the turned square at rows 30 to 39; (15,4) lies
            ' outside it.
            Assert.True(img.GetPixel(15, 4).G > 180)
        End Using
    End Sub

    <Fact>
    Public Sub OpenedTiffSavesAsTiff()
        Dim tif As String = MakeTif("two.tif", New Size(40, 20), New Size(60, 30))
        Assert.True(m_view.OpenFile(tif))
        m_view.RotatePIC(90)
        ' Without a path, SaveCurFile writes over the TIFF that was opened.
        Assert.True(m_view.SaveCurFile())

        Using img As New Bitmap(New MemoryStream(File.ReadAllBytes(tif)))
            Assert.Equal(Imaging.ImageFormat.Tiff.Guid, img.RawFormat.Guid)
        End Using
        ' Both pages are kept, the first one turned, in either viewer.
        Assert.True(m_view.OpenFile(tif))
        Assert.Equal(2, m_view.PageCount)
        Assert.Equal(New Size(20, 40), m_view.Picture.Size)

        ' SouthImageView2 keeps its working files in these folders beside the program.
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "ScanTmp"))
        Directory.CreateDirectory(Path.Combine(Application.StartupPath, "InsImp"))
        Dim view2 As New SouthImageView2
        m_form.Controls.Add(view2)
        tif = MakeTif("two2.tif", New Size(40, 20), New Size(60, 30))
        Assert.True(view2.OpenFile(tif))
        view2.RotatePIC(90)
        Assert.True(view2.SaveCurFile())
        ' NumPages reads the saved file and still finds two pages.
        Assert.Equal(2, view2.NumPages(tif))
    End Sub

    <Fact>
    Public Sub CropByMouseDownAndUp()
        Assert.True(m_view.OpenFile(MakeTif("one.tif", New Size(200, 100))))
        ' CutPIC switches the viewer to cropping, so the next left drag selects the area to keep.
        m_view.CutPIC()
        ' Fitted into 400x200 the picture is shown at twice its size.
        Mouse("OnMouseDown", MouseButtons.Left, 40, 40)
        Mouse("OnMouseMove", MouseButtons.Left, 140, 100)
        ' The drag from (40,40) to (240,140) covers 200x100 screen pixels. At twice the size, that
        ' is a 100x50 region of the picture.
        Mouse("OnMouseUp", MouseButtons.Left, 240, 140)
        ' CutSave replaces the picture with the selected region, leaving one page.
        m_view.CutSave()

        Assert.Equal(1, m_view.PageCount)
        Assert.Equal(New Size(100, 50), m_view.Picture.Size)
    End Sub

    <Fact>
    Public Sub PanScrollsByTheDragFromMouseDown()
        Assert.True(m_view.OpenFile(MakeTif("one.tif", New Size(200, 100))))
        ' At zoom 4 the 200x100 picture becomes 800x400, larger than the 400x200 view, so it can
        ' scroll.
        m_view.Zoom(4)
        m_view.CurMouseMoveMode = SouthImageView.MouseMoveMode.Pan
        Mouse("OnMouseDown", MouseButtons.Left, 300, 150)
        ' The drag goes 30 left and 10 up from the press point, and the view scrolls 30 and 10 the
        ' other way.
        Mouse("OnMouseMove", MouseButtons.Left, 270, 140)

        Assert.Equal(30, m_view.ScrollX)
        Assert.Equal(10, m_view.ScrollY)
    End Sub

    <Fact>
    Public Sub CleanNeedsAPickedColour()
        Assert.True(m_view.OpenFile(MakeTif("one.tif", New Size(200, 100))))
        Dim shown As String = Nothing
        ' The message box blocks CleanPIC. This timer still ticks inside the box's modal loop, so
        ' it records the box's text and closes it. It uses the private msgbox_text field when the
        ' form has one, and the form's title otherwise.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f IsNot m_form Then
                                            Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                            shown = If(fld Is Nothing, f.Text, CStr(fld.GetValue(f)))
                                            f.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        closer.Start()
        m_view.CleanPIC()
        closer.Stop()
        Assert.Equal("请先拾取颜色!", shown)
        ' Without a picked colour, CleanPIC shows the message and leaves the mouse mode as it was.
        Assert.NotEqual(SouthImageView.MouseMoveMode.CleanPIC, m_view.CurMouseMoveMode)

        ' A left press in pick-up mode on the red corner (shown at twice its size) takes its colour.
        m_view.PickUpColor()
        ' Screen point (10,10), shown at twice the size, is picture point (5,5), inside the red
        ' square.
        Mouse("OnMouseDown", MouseButtons.Left, 10, 10)
        shown = Nothing
        m_view.CleanPIC()
        Assert.Null(shown)
        Assert.Equal(SouthImageView.MouseMoveMode.CleanPIC, m_view.CurMouseMoveMode)
        ' Cleaning paints a 6x6 block with the picked red where the left button moves.
        Mouse("OnMouseMove", MouseButtons.Left, 100, 100)
        ' Screen point (100,100) maps to picture point (50,50). Pixel (52,52) was white before the
        ' move and is now red.
        Assert.Equal(Color.Red.ToArgb(), CType(m_view.Picture, Bitmap).GetPixel(52, 52).ToArgb())
    End Sub
End Class
