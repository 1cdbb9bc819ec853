Imports System.Drawing.Imaging
Imports SouthCameraScan

''' <summary>
''' 028's jobs as a host runs them: the case folders of LocalPathFileManage, the UpLoad/DownLoad
''' folders and ImageInfo records of LocalPathFileManageWPF (003's scan pages), and a capture
''' control that takes local pages for a row of the host's material grid.
''' </summary>
Public Class SouthCameraScanTests
    Implements IDisposable

    Private ReadOnly m_scanTemp As String = Path.Combine(Application.StartupPath, "ScanTemp")
    Private ReadOnly m_src As String = Path.Combine(Path.GetTempPath(), "scs_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_src)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(m_src, True)
        If Directory.Exists(m_scanTemp) Then Directory.Delete(m_scanTemp, True)
    End Sub

    ''' <summary>A JPG whose width tells it apart.</summary>
    Private Function MakeJpg(ByVal name As String, ByVal width As Integer) As String
        Dim file As String = Path.Combine(m_src, name)
        Using bmp As New Bitmap(width, 20)
            bmp.Save(file, ImageFormat.Jpeg)
        End Using
        Return file
    End Function

    Private Shared Function Width(ByVal strFile As String) As Integer
        ' Through a stream: the paths hold backslashes, which only managed file access maps here.
        Using fs As FileStream = File.OpenRead(strFile), img As Image = Image.FromStream(fs)
            Return img.Width
        End Using
    End Function

    <Fact>
    Public Sub CaseNumberSplitsIntoFoldersAndPagesRenumberAfterDelete()
        Dim pfm As New LocalPathFileManage("123456789012")
        Assert.EndsWith("ScanTemp\Local\1234\5678\9012\07\", pfm.GetLocalFileDir("07"))
        Assert.EndsWith("ScanTemp\Local\00\01\23\", New LocalPathFileManage("123").GetLocalFileDir(""))

        Assert.True(pfm.SelectLocalFile("07", {MakeJpg("a.jpg", 10), MakeJpg("b.jpg", 20), MakeJpg("c.jpg", 30)}))
        Dim dir As String = pfm.GetLocalFileDir("07")
        ' Page 2 is deleted: the remaining pages keep their order as 1.jpg and 2.jpg.
        Dim rest As New ArrayList From {pfm.GetFilePath(dir, "1"), pfm.GetFilePath(dir, "3")}
        Assert.True(pfm.RenameLocalFile("07", rest))
        Assert.Equal(2, Directory.GetFiles(dir).Length)
        Assert.Equal(10, Width(pfm.GetFilePath(dir, "1")))
        Assert.Equal(30, Width(pfm.GetFilePath(dir, "2")))
        Assert.True(pfm.DeleteTempScanFiles())
    End Sub

    <Fact>
    Public Sub WpfManagerKeepsImageInfosAndMovesUploadsToDownload()
        Dim pfm As New LocalPathFileManageWPF("DJ001")
        pfm.CLID = "C1"
        Dim upload As String = pfm.GetLocalFilePath("5")
        Assert.Equal(pfm.GetFilePath(pfm.GetLocalFileDir("C1"), "5"), upload)
        DalteTia.FileLib.CreateDirectory(upload)
        File.Copy(MakeJpg("p.jpg", 10), upload)

        Dim list As List(Of ImageInfo) = pfm.GetImageList("C1")
        list.Add(New ImageInfo With {.DJBH = "DJ001", .CLID = "C1", .XH = 2, .FilePath = upload})
        list.Add(New ImageInfo With {.DJBH = "DJ001", .CLID = "C1", .XH = 9, .DeleteFlag = True})
        Assert.Same(list, pfm.DicImageList("C1"))
        Assert.Equal(6, pfm.GetMaxXH("C1"))
        Assert.True(pfm.HasScaned("C1"))

        Dim info As ImageInfo = pfm.GetImageInfoByPath("C1", upload)
        Assert.True(pfm.IsNew(info.FilePath))
        Assert.True(pfm.MoveImageInfo2Download(info))
        Assert.False(pfm.IsNew(info.FilePath))
        Assert.Equal(Path.Combine(pfm.GetDownLoadFileDir("C1"), "5.jpg"), info.FilePath)
        Assert.True(File.Exists(info.FilePath))

        Assert.True(pfm.DelCurSLCLDir("C1"))
        Assert.Null(pfm.GetImageListByCLID("C1"))
        Assert.Equal(1, pfm.GetMaxXH("C1"))
    End Sub

    <Fact>
    Public Sub CaptureControlTakesLocalPagesReportsYSAndSavesARotatedPage()
        Dim ds As New DataSet()
        Dim dt As DataTable = ds.Tables.Add("SJCL")
        dt.Columns.Add("CLBH") : dt.Columns.Add("MC") : dt.Columns.Add("YS")
        dt.Rows.Add("01", "申请书", "0")
        dt.Rows.Add("02", "身份证明", "0")
        Dim pfm As New LocalPathFileManage("123456789012")
        Dim grid As New ZALRETO.FCDataGrid With {.Dock = DockStyle.Top}
        Dim scan As New SouthCameraScan_LPS With {.Dock = DockStyle.Fill}
        Using form As New Form With {.ClientSize = New Size(800, 600)}
            form.Controls.Add(scan) : form.Controls.Add(grid)
            grid.DataSource = dt.DefaultView
            form.Show()
            Application.DoEvents()
            scan.SetArgs(New Object() {ds, pfm, True, New DalteTia.LogModule.YWMessage(), grid, False, False})
            scan.SetDataForm1(True)
            scan.SetIndexValue(New Object() {1, 0, 1, "02", 0})

            Assert.True(pfm.SelectLocalFile("02", {MakeJpg("a.jpg", 10), MakeJpg("b.jpg", 20)}))
            Assert.True(scan.RefreshPic())
            Assert.Equal(2, scan.Controls.Find("pnlNavigate", True)(0).Controls.Count)
            Assert.Equal("身份证明——第1/2页", scan.Controls.Find("labPicName", True)(0).Text)

            grid.CurrentRowIndex = 1
            Assert.Equal("2", dt.Rows(1)("YS"))
            Assert.Equal("0", dt.Rows(0)("YS"))

            ' Rotating the shown page and saving it writes the page and keeps the grid's counts.
            CType(scan.Controls.Find("btnRotate", True)(0), Button).PerformClick()
            CType(scan.Controls.Find("btnSavePic", True)(0), Button).PerformClick()
            Assert.Equal(20, Width(pfm.GetFilePath(pfm.GetLocalFileDir("02"), "1")))
            Assert.Equal("2", dt.Rows(1)("YS"))

            ' F10 saves as the button does and reports success (a message box, shown on failure, is closed).
            CType(scan.Controls.Find("btnRotate", True)(0), Button).PerformClick()
            Using t As New Timer With {.Interval = 100}
                AddHandler t.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToArray()
                                           f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
                t.Start()
                Assert.True(scan.PerformScan(Keys.F10))
            End Using
            Assert.Equal(10, Width(pfm.GetFilePath(pfm.GetLocalFileDir("02"), "1")))
        End Using

        ' Going back from the photo tab to the browse tab reads the pages again. The control is not
        ' shown (the camera on the photo tab can't be here); the tab control only needs its handle.
        Using scan2 As New SouthCameraScan_LPS()
            scan2.SetArgs(New Object() {ds, pfm, True, New DalteTia.LogModule.YWMessage(), Nothing, False, False})
            scan2.SetIndexValue(New Object() {1, 0, 1, "02", 0})
            Dim tbc As TabControl = CType(scan2.Controls.Find("tbcMain", True)(0), TabControl)
            Dim h As IntPtr = tbc.Handle
            tbc.SelectedIndex = 1
            tbc.SelectedIndex = 0
            Assert.Equal(2, scan2.Controls.Find("pnlNavigate", True)(0).Controls.Count)
        End Using

        ' The other two capture controls have no scan-all or one-key scan to serve those buttons, so they offer neither.
        For Each c As Control In New Control() {New SouthCameraScan_WPF(), New SouthCameraScanV_WPF()}
            Using c
                Dim bar As ToolStrip = CType(c.Controls.Find("tlpScan", True)(0), ToolStrip)
                Assert.False(bar.Items("tspScanAll").Available OrElse bar.Items("tspScanOneKey").Available)
            End Using
        Next
    End Sub
End Class
