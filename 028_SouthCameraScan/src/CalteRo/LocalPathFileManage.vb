' Maps a business number to scan folders under the application's ScanTemp directory and moves
' image files between those folders. The constructor turns the business number into a nested path
' once. Each Get*Dir method then joins a root (Local, Upload or Server) with that path and an
' optional item number. GetFilePath builds the file names and appends the fixed jpg type. Item
' folders keep their pages named 1.jpg, 2.jpg and so on: SelectLocalFile overwrites or appends in
' that numbering, and RenameLocalFile rebuilds it through the shared temp staging folder. Only the
' methods that check a FileLib copy or delete result record a failure in LastError.
Imports System.IO
Imports DalteTia
Namespace SouthCameraScan

''' <summary>
''' 本地路径，文件管理类
''' </summary>
Public Class LocalPathFileManage
    ''' <summary>
    ''' Set only when ReplaceLocalFile, RenameLocalFile or DeleteFiles fails and never cleared on
    ''' success, so read it only after a False result.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' 扫描临时目录
    ''' </summary>
    Private m_strSacnTmpDir As String

    ''' <summary>
    ''' 扫描文件类型
    ''' </summary>
    ''' <remarks>"jpg"</remarks>
    Private m_strFileType As String

    ''' <summary>
    ''' 本地文件目录（修改后）
    ''' </summary>
    Private m_strLocalFileDir As String

    ''' <summary>
    ''' 上传文件目录
    ''' </summary>
    Private m_strServerFileDir As String

    ''' <summary>
    ''' 本地服务器文件目录
    ''' </summary>
    Private m_strLocalServerFileDir As String

    ''' <summary>
    ''' 业务号目录
    ''' </summary>
    Private m_strYWHDir As String

    ''' <summary>
    ''' 数据库文件临时压缩文件目录
    ''' </summary>
    Private m_strDBTmpRarDir As String


    ''' <summary>
    ''' 扫描合成PDF，临时文件目录
    ''' </summary>
    Private m_strPDFFileDir As String

    ''' <summary>
    ''' 最后一次打开的文件路径
    ''' </summary>
    Private m_strLastPath As String

    ''' <summary>
    ''' 业务号
    ''' </summary>
    Private m_strYWH As String

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="strYWH">业务号</param>
    Public Sub New(ByVal strYWH As String)
        ' All folders hang off <startup>\ScanTemp: Upload, Local, Server, RarTmp and PDFTemp.
        ' Paths for one business add the split business number from GetScanFileDir.
        m_strYWH = strYWH
        m_strYWHDir = GetScanFileDir(strYWH)
        m_strFileType = "jpg"
        m_strSacnTmpDir = Application.StartupPath & "\ScanTemp"
        m_strServerFileDir = m_strSacnTmpDir & "\Upload"
        m_strLocalFileDir = m_strSacnTmpDir & "\Local"
        m_strLocalServerFileDir = m_strSacnTmpDir & "\Server"
        m_strDBTmpRarDir = m_strSacnTmpDir & "\RarTmp"
        m_strPDFFileDir = m_strSacnTmpDir & "\PDFTemp"
    End Sub

    ''' <summary>
    ''' 业务号
    ''' </summary>
    Public ReadOnly Property YWH() As String
        Get
            Return m_strYWH
        End Get
    End Property

    ''' <summary>
    ''' 最后一次错误信息
    ''' </summary>
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property


    ''' <summary>
    ''' 扫描类型，默认jpg
    ''' </summary>
    Public ReadOnly Property FileType() As String
        Get
            Return m_strFileType
        End Get
    End Property


    ''' <summary>
    ''' 重新构造业务号扫描文件目录
    ''' </summary>
    Private Function GetScanFileDir(ByVal strYWH As String) As String
        ' A 12-character number is split into three levels of 4: "123456789012" becomes
        ' "1234\5678\9012". The second Insert index already counts the first backslash. A Nothing
        ' number throws here.
        If strYWH.Length = 12 Then
            Return strYWH.Insert(4, "\").Insert(9, "\")
        ElseIf strYWH.Length <= 6 Then
            ' A number of up to 6 characters is zero-padded and split into three levels of 2:
            ' "123" becomes "000123", then "00\01\23".
            strYWH = strYWH.PadLeft(6, "0"c)
            Return strYWH.Insert(2, "\").Insert(5, "\")
        Else
            ' A number of any other length is used unchanged as a single folder name.
            Return strYWH
        End If
    End Function

    ''' <summary>
    ''' 取得业务号所在目录
    ''' </summary>
    Public Function GetLocalFileDir(ByVal strCLBH As String) As String
        ' With no item number this returns the business folder. Either way the result ends in a
        ' backslash, e.g. "<startup>\ScanTemp\Local\00\01\23\A\" for business "123" and item "A".
        If String.IsNullOrEmpty(strCLBH) Then
            Return String.Format("{0}\{1}\", m_strLocalFileDir, m_strYWHDir)
        Else
            Return String.Format("{0}\{1}\{2}\", m_strLocalFileDir, m_strYWHDir, strCLBH)
        End If
    End Function

    ''' <summary>
    ''' Same layout as GetLocalFileDir but under ScanTemp\Upload, the folder DeleteFiles removes
    ''' files from.
    ''' </summary>
    Public Function GetServerFileDir(ByVal strCLBH As String) As String
        If String.IsNullOrEmpty(strCLBH) Then
            Return String.Format("{0}\{1}\", m_strServerFileDir, m_strYWHDir)
        Else
            Return String.Format("{0}\{1}\{2}\", m_strServerFileDir, m_strYWHDir, strCLBH)
        End If
    End Function

    ''' <summary>
    ''' Same layout under ScanTemp\Server; ReplaceLocalFile copies from here into the Local folder.
    ''' </summary>
    Public Function GetLocalServerFileDir(ByVal strCLBH As String) As String
        If String.IsNullOrEmpty(strCLBH) Then
            Return String.Format("{0}\{1}\", m_strLocalServerFileDir, m_strYWHDir)
        Else
            Return String.Format("{0}\{1}\{2}\", m_strLocalServerFileDir, m_strYWHDir, strCLBH)
        End If
    End Function
    ''' <summary>
    ''' 取得文件全称
    ''' </summary>
    ''' <param name="strFileDir">文件目录</param>
    ''' <param name="strFileName">文件名</param>
    Public Function GetFilePath(ByVal strFileDir As String, ByVal strFileName As String) As String
        ' The check is case-sensitive: "3.jpg" is kept, "3" becomes "3.jpg", and "a.JPG" becomes
        ' "a.JPG.jpg". Callers also pass Integer page numbers, which VB converts to their digits.
        If strFileName.EndsWith(m_strFileType) Then
            Return String.Format("{0}\{1}", strFileDir, strFileName)
        Else
            Return String.Format("{0}\{1}.{2}", strFileDir, strFileName, m_strFileType)
        End If
    End Function

    ''' <summary>
    ''' 通过业务号，返回临时文件
    ''' </summary>
    Public Function GetTmpFilePath(ByVal strCLBH As String) As String
        ' The name is always temp.jpg inside the item's Local folder, so every call for the same
        ' item returns the same path.
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        Return String.Format("{0}\temp.{1}", strFileDir, m_strFileType)
    End Function

    Public Function GetTmpFilePath2(ByVal strCLBH As String) As String
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        ' Returns a pattern, not a path: the caller fills {0} with String.Format, e.g. index 2
        ' gives "...\A\temp2.jpg". Plain concatenation works here because GetLocalFileDir already
        ' ends in a backslash.
        Return strFileDir & "temp{0}." & m_strFileType '获取影像文件目录
    End Function

    Public Function GetTmpFilePath3(ByVal strCLBH As String) As String
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        ' Also a {0} pattern, but in an "all" subfolder and with a bmp extension whatever FileType
        ' is.
        Return strFileDir & "all\temp{0}.bmp" '获取影像文件目录
    End Function

    Public Function GetFileTIFPath(ByVal strCLBH As String) As String
        ' Uses the business folder without an item; the item number becomes the file name, e.g.
        ' "...\00\01\23\A.tif".
        Dim strFileDir As String = GetLocalFileDir(String.Empty)
        Return String.Format("{0}{1}.tif", strFileDir, strCLBH) '获取影像文件目录
    End Function

    Public Function GetTmpRarFile(ByVal strCLBH As String) As String
        ' The placeholders are ordered so that {1} is the business number and {0} the item, giving
        ' "ScanTemp\RarTmp\<business>\<item>.rar". This path uses the raw business number, not the
        ' split form.
        Dim strFile As String = m_strDBTmpRarDir & String.Format("\{1}\{0}.rar", strCLBH, m_strYWH)
        FileLib.CreateDirectory(strFile)
        Return strFile
    End Function

    ''' <summary>
    ''' 替换本地文件
    ''' </summary>
    Public Function ReplaceLocalFile(ByVal strCLBH As String, ByVal strFileName As String) As Boolean
        Dim strLocaFile As String = GetLocalFileDir(strCLBH)
        Dim strPathFile As String = GetLocalServerFileDir(strCLBH)
        ' Copies the same file name from the item's Server folder to its Local folder, overwriting
        ' any existing file. On failure, LastError is taken from FileLib.
        If FileLib.CopyFile(GetFilePath(strPathFile, strFileName), GetFilePath(strLocaFile, strFileName), True) = False Then
            m_strLastError = FileLib.LastError
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 删除本地缓存文件
    ''' </summary>
    Public Function DeleteLocalServerFiles() As Boolean
        Dim strPathFile As String = GetLocalServerFileDir(String.Empty)
        ' Clears this business's Server folder but the whole Upload root, which holds the upload
        ' folders of every business number. The result is True whatever FileLib does.
        FileLib.DelDirectoryFiles(strPathFile)
        FileLib.DelDirectoryFiles(m_strServerFileDir)
        Return True
    End Function

    ''' <summary>
    ''' 删除本地文件
    ''' </summary>
    Public Function DeleteLocalFiles() As Boolean
        ' Targets the ScanTemp root, which every other folder of this class sits under, not only
        ' this business.
        FileLib.DelDirectoryFiles(m_strSacnTmpDir)
        Return True
    End Function

    Public Function DeleteFiles(ByVal strCLBH As String, ByVal aryFiles As ArrayList) As Boolean
        ' Names are looked up in the Upload folder. Deletion stops at the first failure, and files
        ' deleted before it stay deleted.
        Dim strPathFile As String = GetServerFileDir(strCLBH)
        For Each strFile As String In aryFiles
            If FileLib.DeleteFile(GetFilePath(strPathFile, strFile)) = False Then
                m_strLastError = FileLib.LastError
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' 重命名文件名
    ''' </summary>
    Public Function RenameLocalFile(ByVal strCLBH As String, ByVal aryFiles As ArrayList) As Boolean
        Dim strFilePath As String = String.Empty
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        If Not Directory.Exists(strFileDir) Then
            Directory.CreateDirectory(strFileDir)
        End If
        ' An empty or missing list means no pages remain, so the item folder is emptied and the
        ' call succeeds.
        If aryFiles Is Nothing OrElse aryFiles.Count = 0 Then
            '删除所有文件
            Dim aryFs As String() = FileLib.GetFiles(strFileDir, "") '取得所有文件
            If aryFs IsNot Nothing AndAlso aryFs.Length > 0 Then
                For Each strF As String In aryFs
                    FileLib.DeleteFile(strF)
                Next
            End If
            Return True
        End If
        ' Staging uses the business-level temp folder, the same one GetScanTempFolder,
        ' DeleteTempScanFiles and GetTmpFilePath() use for PDF work. Anything already there is
        ' overwritten by name and then cleared at the end.
        Dim strDir As String = String.Format("{0}\temp\", GetLocalFileDir(String.Empty))
        FileLib.CopyFiles(strFileDir, strDir, True)
        ' A file skipped in the copy's error dialog is missing from the staging folder; the item
        ' folder is then kept as it is.
        For Each strStaged As String In FileLib.GetFiles(strFileDir, "")
            If Not File.Exists(String.Format("{0}\{1}", strDir, FileLib.GetPathProperty(strStaged, FileLib.路径属性.文件名))) Then
                m_strLastError = "复制文件失败:" & strStaged
                Return False
            End If
        Next
        ' The item folder is emptied only after every file has been staged, so a failed copy never
        ' loses pages.
        FileLib.DelDirectoryFiles(strFileDir)
        Dim strFileName As String = String.Empty
        ' Rebuilds the pages in list order, using only the file-name part of each entry to find
        ' its staged copy. Example: a folder with 1.jpg, 2.jpg, 3.jpg and the list {3.jpg, 1.jpg}
        ' ends with 1.jpg (old 3) and 2.jpg (old 1); old 2 is dropped.
        For i As Integer = 1 To aryFiles.Count
            strFilePath = GetFilePath(strFileDir, i)
            strFileName = FileLib.GetPathProperty(aryFiles(i - 1).ToString, FileLib.路径属性.文件名)
            FileLib.CopyFile(String.Format("{0}\{1}", strDir, strFileName), strFilePath, True) '复制文件到最终目录
        Next
        ' Clears the staging folder once the pages have been copied back into the item folder.
        FileLib.DelDirectoryFiles(strDir)
        Return True
    End Function

    ''' <summary>
    ''' Numbers pages like RenameLocalFile but reads the staging folder as it already is. It neither
    ''' fills nor clears that folder, and it does not create or empty the item folder. The listed
    ''' entries must therefore already be staged, and pages numbered above the list length keep
    ''' their old files.
    ''' </summary>
    Public Function RenameLocalFile2(ByVal strCLBH As String, ByVal aryFiles As ArrayList) As Boolean
        Dim strFilePath As String = String.Empty
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        If aryFiles Is Nothing OrElse aryFiles.Count = 0 Then
            '删除所有文件
            Dim aryFs As String() = FileLib.GetFiles(strFileDir, "") '取得所有文件
            If aryFs IsNot Nothing AndAlso aryFs.Length > 0 Then
                For Each strF As String In aryFs
                    FileLib.DeleteFile(strF)
                Next
            End If
            Return True
        End If
        Dim strDir As String = String.Format("{0}\temp\", GetLocalFileDir(String.Empty))
        Dim strFileName As String = String.Empty
        For i As Integer = 1 To aryFiles.Count
            strFilePath = GetFilePath(strFileDir, i)
            strFileName = FileLib.GetPathProperty(aryFiles(i - 1).ToString, FileLib.路径属性.文件名)
            FileLib.CopyFile(String.Format("{0}\{1}", strDir, strFileName), strFilePath, True) '复制文件到最终目录
        Next
        Return True
    End Function

    ''' <summary>
    ''' 重命名文件,按扫描顺序排序
    ''' </summary>
    Public Function RenameLocalFile(ByVal strCLBH As String) As Boolean
        ' Renumbers an item to a gapless 1..n by passing the item's own listing, in GetFiles
        ' order, to the list overload. An empty or missing folder returns True and is left
        ' untouched.
        Dim strFileDir As String = GetLocalFileDir(strCLBH)

        Dim aryFiles As String() = FileLib.GetFiles(strFileDir, "") '文件已按文件名称排序
        If aryFiles Is Nothing OrElse aryFiles.Length = 0 Then Return True
        Dim ary As New ArrayList
        ary.AddRange(aryFiles)
        Return RenameLocalFile(strCLBH, ary)
    End Function

    ''' <summary>
    ''' 删除所加载的所有文件
    ''' </summary>
    Public Function DeleteLocalFile(ByVal strCLBH As String) As Boolean
        Try
            Dim strFileDir As String = GetLocalFileDir(strCLBH)

            ' Any exception, whether from building the path or from the delete, is shown to the
            ' user and turned into False.
            FileLib.DelDirectoryFiles(strFileDir)
            Return True
        Catch ex As Exception '删除文件失败
            MessageShow.ShowMsg("删除文件失败", MessageShow.MsgStyle.错误)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 从本地加载文件
    ''' </summary>
    Public Function SelectLocalFile(ByVal strCLBH As String) As Boolean
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        Dim aryFiles As String() = FileLib.GetFiles(strFileDir, "") '取得目录下所有的文件
        Dim intFileNO As Integer = 1
        Dim blnOverwrite As Boolean = False
        ' Appending starts at count + 1, which assumes the folder already holds 1..n, as
        ' RenameLocalFile leaves it. With 3 pages, the next files become 4.jpg, 5.jpg. Closing the
        ' prompt any other way aborts with False.
        If aryFiles IsNot Nothing AndAlso aryFiles.Length > 0 Then
            Select Case MessageShow.ShowMsg("已存在文件,请选择?" & vbCrLf & "选择是覆盖现有文件,选择否追加文件.", MessageShow.MsgStyle.是否键)
                Case MsgBoxResult.Yes
                    ' Overwrite only sets a flag here. The old pages are deleted after the file
                    ' dialog returns OK, so cancelling that dialog keeps them.
                    blnOverwrite = True '选择文件后删除原有文件
                Case MsgBoxResult.No
                    intFileNO = aryFiles.Length + 1  '当前起始页次
                Case Else
                    Return False
            End Select
        End If
        Dim diag As New OpenFileDialog
        Dim strPath As String
        Try
            ' The folder last chosen on this instance is reused. If a special folder cannot be
            ' read, the Desktop is used instead.
            If Not String.IsNullOrEmpty(m_strLastPath) Then
                strPath = m_strLastPath
            Else
                strPath = My.Computer.FileSystem.SpecialDirectories.MyPictures
            End If
        Catch ex As Exception
            strPath = My.Computer.FileSystem.SpecialDirectories.Desktop
        End Try

        With diag
            .Multiselect = True
            .InitialDirectory = strPath
            .RestoreDirectory = True
            ' The filter shows only the configured type, e.g. "图片(*.jpg)|*.jpg".
            .Filter = String.Format("图片(*.{0})|*.{0}", m_strFileType)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim files As String() = .FileNames
                ' Remembered for the next call on this instance; FileName is the first selected
                ' file.
                m_strLastPath = Path.GetDirectoryName(.FileName)
                If blnOverwrite Then FileLib.DelDirectoryFiles(strFileDir) '删除原有文件
                Dim strFilePath As String = String.Empty
                ' Files are copied in the order the dialog returns them, each to the next page
                ' number, overwriting existing files; the copy results are not checked.
                For i As Integer = 0 To files.Length - 1
                    strFilePath = GetFilePath(strFileDir, intFileNO)
                    FileLib.CopyFile(files(i), strFilePath, True)
                    intFileNO += 1
                Next
                ' The dialog is disposed on both branches before returning.
                .Dispose()
                Return True
            Else
                .Dispose()
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' 向扫描目录中，添加文件
    ''' </summary>
    Public Function SelectLocalFile(ByVal strCLBH As String, ByVal strFileNames As String()) As Boolean
        ' Variant without a dialog: the given paths are copied as they are under page-number jpg
        ' names, whatever their own extension.
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        Dim aryFiles As String() = FileLib.GetFiles(strFileDir, "") '取得目录下所有的文件
        Dim intFileNO As Integer = 1
        If aryFiles IsNot Nothing AndAlso aryFiles.Length > 0 Then
            Select Case MessageShow.ShowMsg("已存在文件,请选择?" & vbCrLf & "选择是覆盖现有文件,选择否追加文件.", MessageShow.MsgStyle.是否键)
                Case MsgBoxResult.Yes
                    ' Unlike the dialog overload, Yes deletes the existing pages at once, because
                    ' no later step can cancel.
                    FileLib.DelDirectoryFiles(strFileDir) '删除原有文件
                Case MsgBoxResult.No
                    intFileNO = aryFiles.Length + 1  '当前起始页次
                Case Else
                    Return False
            End Select
        End If
        Dim strFilePath As String = String.Empty
        For i As Integer = 0 To strFileNames.Length - 1
            strFilePath = GetFilePath(strFileDir, intFileNO)
            FileLib.CopyFile(strFileNames(i), strFilePath, True)
            intFileNO += 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' Same prompt and numbering as SelectLocalFile, but each source is loaded as an image and
    ''' re-encoded to jpg through Bmp2Jpeg rather than copied byte for byte.
    ''' </summary>
    Public Function SelectLocalFile2(ByVal strCLBH As String, ByVal strFileNames As String()) As Boolean
        Dim strFileDir As String = GetLocalFileDir(strCLBH)
        Dim aryFiles As String() = FileLib.GetFiles(strFileDir, "") '取得目录下所有的文件
        Dim intFileNO As Integer = 1
        If aryFiles IsNot Nothing AndAlso aryFiles.Length > 0 Then
            Select Case MessageShow.ShowMsg("已存在文件,请选择?" & vbCrLf & "选择是覆盖现有文件,选择否追加文件.", MessageShow.MsgStyle.是否键)
                Case MsgBoxResult.Yes
                    FileLib.DelDirectoryFiles(strFileDir) '删除原有文件
                Case MsgBoxResult.No
                    intFileNO = aryFiles.Length + 1  '当前起始页次
                Case Else
                    Return False
            End Select
        End If
        Dim strFilePath As String = String.Empty
        For i As Integer = 0 To strFileNames.Length - 1
            Dim byteData As Byte()
            Dim Bmp2Jpeg As Bmp2Jpeg
            Dim img As Image

            strFilePath = GetFilePath(strFileDir, intFileNO)
            Bmp2Jpeg = New Bmp2Jpeg
            ' Image.FromFile keeps the source file locked until the image is disposed below. An
            ' unreadable file throws here, and the pages written before it stay in place.
            img = Image.FromFile(strFileNames(i))
            byteData = PICFileLib.Image2Bytes(img)

            ' Passes the target file path to FileLib.CreateDirectory before writing, as
            ' GetTmpRarFile does.
            FileLib.CreateDirectory(strFilePath)
            Bmp2Jpeg.BmpToJpegFile(byteData, strFilePath)
            img.Dispose()

            intFileNO += 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' 删除本地临时文件
    ''' </summary>
    Public Sub DelTmpFile(ByVal strTmpFile As String)
        FileLib.DeleteFile(strTmpFile)
    End Sub

    ''' <summary>
    ''' 合成PDF文件所有临时文件目录
    ''' </summary>
    Public Function GetTmpPDFFile(ByVal strYWH As String) As String
        ' Uses the business number passed in, not the one given to the constructor:
        ' "<startup>\ScanTemp\PDFTemp\<strYWH>.pdf".
        Return String.Format("{0}\{1}.pdf", m_strPDFFileDir, strYWH)
    End Function

    ''' <summary>
    ''' 扫描目录是否为空
    ''' </summary>
    Public Function IsScanFolderEmpty() As Boolean
        ' Checks the whole ScanTemp root, across all businesses, for files matching "*.jpg".
        Return FileLib.isFolderEmpty(m_strSacnTmpDir, "*." & m_strFileType)
    End Function

    ''' <summary>
    ''' PDF合成中,扫描临时文件目录
    ''' </summary>
    Public Function GetScanTempFolder() As String
        ' This is the staging folder that RenameLocalFile also fills and clears, so its contents
        ' do not survive a renumbering.
        Return String.Format("{0}\temp\", GetLocalFileDir(String.Empty))
    End Function

    ''' <summary>
    ''' PDF合成后,删除扫描临时目录
    ''' </summary>
    Public Function DeleteTempScanFiles() As Boolean
        ' Clears the staging folder shared with RenameLocalFile.
        Dim strFolder As String = String.Format("{0}\temp\", GetLocalFileDir(String.Empty))
        FileLib.DelDirectoryFiles(strFolder)
        Return True
    End Function

    ''' <summary>
    ''' 获取扫描临时件件目录
    ''' </summary>
    Public Function GetTmpFilePath() As String
        ' A {0} pattern in the staging folder, e.g. index 1 gives "...\temp\temp1.jpg". Unlike
        ' GetTmpFilePath(item), this overload points here rather than at an item folder.
        Dim strFileDir As String = String.Format("{0}\temp\", GetLocalFileDir(String.Empty))
        Return strFileDir & "temp{0}." & m_strFileType '获取影像文件目录
    End Function

End Class


End Namespace
