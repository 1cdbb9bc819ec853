' Static helpers for the file system: reading and writing whole files as bytes or text lines,
' splitting a file into blocks and joining them back, listing files and subdirectories with an
' optional extension filter, copying, moving, deleting and comparing files, opening a file in its
' associated program, and reading or writing INI keys and appSettings values. The class keeps no
' state apart from m_strLastError, which DeleteFile, FileCompare and FileCompare2 set on failure
' and LastError exposes; most other methods log errors through OutputLog and return Nothing or
' False. The listing methods chain together: GetDirFileNames recurses through GetFiles and
' GetDirectories, both of which first check the directory with IsFileExists, and GetFiles picks
' files by their extension from GetPathProperty.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography

Public Class FileLib
    ''' <summary>
    ''' ANSI entry point, used only by ViewFileFromPath, whose result is checked against
    ''' SE_ERR_NOASSOC.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, _
    ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Holds the full exception text from the last failure in DeleteFile, FileCompare or
    ''' FileCompare2; it is never cleared on success, so it can describe an earlier call.
    ''' </summary>
    Private Shared m_strLastError As String
    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Private Const SW_SHOW = 5 'Sets the window state to visible
    ''' <summary>
    ''' ShellExecute returns this code when no program is registered for the file type;
    ''' ViewFileFromPath then falls back to the Open With dialog.
    ''' </summary>
    Private Const SE_ERR_NOASSOC = 31 'File Association not valid

    ''' <summary>
    ''' Copies the value into the caller's preallocated lpReturnedString buffer; GetIniKey allocates
    ''' that buffer and trims it at the first null character.
    ''' </summary>
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Passing Nothing as lpString removes the key, which is how DelIniKey works.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' 文件分块
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <returns></returns>
    Public Shared Function BlockFile(ByVal strFilePath As String) As Byte()()
        Dim fsFile As FileStream
        Try
            fsFile = File.OpenRead(strFilePath)
            If fsFile Is Nothing Then
                Dim strLog As String = "文件分块读取文件失败!"
                OutputLog(strLog)
                Return Nothing
            End If

            Dim lLen As Long = fsFile.Length
            Dim lBlockLen As Long
            ' Files under 50 MB are cut into 10 MB blocks and larger files into 50 MB blocks.
            If lLen < 50 * 1024 * 1024 Then
                lBlockLen = 10 * 1024 * 1024
            Else
                lBlockLen = 50 * 1024 * 1024
            End If

            ' Number of full blocks only. For a 25 MB file: lBlockLen = 10 MB, so lCount =
            ' Floor(2.5) = 2, and the remaining 5 MB goes into a third element further down.
            Dim lCount As Long = Math.Floor(lLen / lBlockLen)
            ' The outer array starts with lCount empty slots; each inner buffer is allocated in
            ' the loop. With lCount = 0 (a file under 10 MB) it starts empty and only the tail
            ' element is added.
            Dim dataArr(lCount - 1)() As Byte


            fsFile.Position = 0
            For index As Integer = 0 To lCount - 1
                ' Allocates the inner buffer for this block; the outer array keeps its size.
                ReDim Preserve dataArr(index)(lBlockLen - 1)
                ' Each Read moves Position forward, so the next block continues where this one
                ' ended.
                fsFile.Read(dataArr(index), 0, lBlockLen)
            Next

            ' Bytes left after the full blocks; 5 MB in the 25 MB example, and 0 when the length
            ' is an exact multiple of the block size.
            Dim iTemp As Integer = CType(lLen - fsFile.Position, Integer)

            If iTemp > 0 Then
                ' Grows the outer array by one slot for the tail, then sizes that slot to exactly
                ' the remaining byte count.
                ReDim Preserve dataArr(lCount)
                ReDim Preserve dataArr(lCount)(iTemp - 1)
                fsFile.Read(dataArr(lCount), 0, iTemp)
            Else

            End If

            fsFile.Flush()
            Return dataArr
        Catch ex As Exception
            Dim strLog As String = ex.ToString
            OutputLog(strLog)
            Return Nothing
        Finally
            ' Runs on every path, including the early returns, so the file handle is always
            ' released.
            If Not fsFile Is Nothing Then
                fsFile.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 读取文件
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadFile(ByVal strFilePath As String) As Byte()
        Dim fsFile As FileStream
        Try
            fsFile = File.OpenRead(strFilePath)
            If fsFile Is Nothing Then
                Dim strLog As String = "读取文件失败!"
                OutputLog(strLog)
                Return Nothing
            End If
            fsFile.Position = 0
            Dim lLen As Long = fsFile.Length

            ' The buffer is sized to the whole file and filled by a single Read call, so the
            ' entire file is held in memory.
            Dim btValue(lLen - 1) As Byte
            fsFile.Read(btValue, 0, lLen)
            fsFile.Flush()
            Return btValue
        Catch ex As Exception
            Dim strLog As String = ex.ToString
            OutputLog(strLog)
            Return Nothing
        Finally
            If Not fsFile Is Nothing Then
                fsFile.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 写文件
    ''' </summary>
    ''' <param name="bytes"></param>
    ''' <param name="strFilePath"></param>
    ''' <returns>是否成功</returns>
    Public Shared Function WriteFile(ByVal bytes() As Byte, ByVal strFilePath As String) As Boolean
        ' CreateDirectory takes the file path and creates its parent folder, so the FileStream
        ' constructors below can create the file.
        CreateDirectory(strFilePath)
        Dim fsFile As FileStream
        ' A new file is opened with CreateNew and an existing one with Truncate, so old content is
        ' discarded in both cases. These constructors sit outside the Try block, so an exception
        ' while opening reaches the caller instead of OutputLog.
        If Not File.Exists(strFilePath) Then
            fsFile = New FileStream(strFilePath, IO.FileMode.CreateNew)
        Else
            fsFile = New FileStream(strFilePath, FileMode.Truncate)
        End If

        If fsFile Is Nothing Then
            Dim strLog As String = "写入文件读取文件失败!"
            OutputLog(strLog)
            Return False
        End If
        Try
            fsFile.Position = 0
            Dim lLen As Long = bytes.Length
            fsFile.Write(bytes, 0, lLen)
            fsFile.Flush()
            Return True
        Catch ex As Exception
            Dim strLog As String = ex.ToString
            OutputLog(strLog)
            Return False
        Finally
            If Not fsFile Is Nothing Then
                fsFile.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Writes the blocks one after another into a single file, the reverse of BlockFile.
    ''' File.Create replaces any existing file, but unlike the single-array overload it does not
    ''' create the parent folder first.
    ''' </summary>
    Public Shared Function WriteFile(ByVal bytes()() As Byte, ByVal strFilePath As String) As Boolean
        Dim fsFile As FileStream = File.Create(strFilePath)
        If fsFile Is Nothing Then
            Dim strLog As String = "写入文件读取文件失败!"
            OutputLog(strLog)
            Return False
        End If
        Try

            ' Holds the last index, not the count, so the loop below is inclusive. An empty outer
            ' array gives -1, the loop is skipped, and the result is a zero-length file.
            Dim lCount As Integer = bytes.GetUpperBound(0)

            fsFile.Position = 0
            For index As Integer = 0 To lCount
                Dim lLen As Integer = bytes(index).Length
                fsFile.Write(bytes(index), 0, lLen)
            Next

            fsFile.Flush()
            Return True
        Catch ex As Exception
            Dim strLog As String = ex.ToString
            OutputLog(strLog)
            Return False
        Finally
            If Not fsFile Is Nothing Then
                fsFile.Close()
            End If
        End Try

    End Function

    Public Shared Function ViewFileFromPath(ByVal hwnd As Integer, ByVal strFileName As String, ByVal strFileDir As String) As Boolean
        Dim i As Integer

        ' i works as a failure flag: it is 1 when either the name or the directory is empty.
        If strFileName <> String.Empty AndAlso strFileDir <> String.Empty Then
            i = 0
        Else
            i = 1
        End If
        ' A nonzero Integer converts to True, so the call stops here when a part is missing.
        If i Then
            Return False
        End If
        Dim RetVal As Integer
        ' Opens the file with its registered program, passing strFileDir as the working directory.
        RetVal = ShellExecute(hwnd, "open", strFileName, "", strFileDir, SW_SHOW)
        If RetVal = SE_ERR_NOASSOC Then
            ' No association: runs RUNDLL32 with shell32's OpenAs_RunDLL, which shows the Open
            ' With dialog for the file.
            RetVal = ShellExecute(hwnd, "", "RUNDLL32.EXE", "shell32.dll OpenAs_RunDLL " & strFileName, strFileDir, SW_SHOW)
            If RetVal = SE_ERR_NOASSOC Then
                strFileName = "无法打开文件!"
                OutputLog(strFileName)
                Return False
            End If
        End If
        ' Every ShellExecute result other than SE_ERR_NOASSOC leads here and is reported as True.
        Return True
    End Function

    Public Shared Function ViewFileFromPath(ByVal hwnd As Integer, ByVal strFilePath As String) As Boolean
        If strFilePath = String.Empty Then
            Return False
        Else
            ' Splits the full path for the three-argument overload, e.g. "C:\docs\a.txt" gives
            ' "a.txt" and "C:\docs".
            Dim strFileName As String = IO.Path.GetFileName(strFilePath)
            Dim strFileDir As String = IO.Path.GetDirectoryName(strFilePath)
            Return ViewFileFromPath(hwnd, strFileName, strFileDir)
        End If
    End Function

#Region "目录操作"
    ''' <summary>
    ''' 删除目录下的所有文件
    ''' </summary>
    ''' <param name="strFileDir"></param>
    ''' <remarks></remarks>
    Public Shared Sub DelDirectoryFiles(ByVal strFileDir As String)
        Try
            If Not My.Computer.FileSystem.DirectoryExists(strFileDir) Then
                Return
            End If
            ' DeleteAllContents removes the folder itself along with every file and subfolder, so
            ' strFileDir no longer exists afterwards. Any exception is swallowed, so the caller
            ' cannot tell whether the delete succeeded.
            My.Computer.FileSystem.DeleteDirectory(strFileDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 返回目录下的文件,子目录下的文件不返回
    ''' </summary>
    ''' <param name="strDir"></param>
    ''' <param name="strFilter"></param>
    ''' <returns></returns>
    Public Shared Function GetDirFileNames(ByVal strDir As String, ByVal strFilter As String) As String()
        If Not My.Computer.FileSystem.DirectoryExists(strDir) Then
            Return Nothing
        End If
        ' strFilter is passed as a single wildcard pattern such as "*.txt"; unlike GetFiles, it is
        ' not split on "|".
        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(strDir, FileIO.SearchOption.SearchTopLevelOnly, New String() {strFilter})

        ' Copies the read-only collection into a plain array; if nothing matches, the result is a
        ' zero-length array, not Nothing.
        Dim arrFile(files.Count - 1) As String
        files.CopyTo(arrFile, 0)
        Return arrFile
    End Function

    ''' <summary>
    ''' 返回目录下的文件和路径,包括子目录下的文件
    ''' </summary>
    ''' <param name="strDir"></param>
    ''' <param name="aryFileName"></param>
    ''' <param name="strReplaceDir">用于只返回文件名时替换的路径</param>
    ''' <param name="bFullPath">判断是文件的绝对路径还是相对路径</param>
    ''' <param name="strFilter">过滤</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDirFileNames(ByVal strDir As String, ByRef aryFileName As ArrayList, ByVal strReplaceDir As String, ByVal bFullPath As Boolean, Optional ByVal strFilter As String = "") As Boolean
        If Not System.IO.Directory.Exists(strDir) Then
            Return False
        End If
        ' Files at this level are added before any subfolder is visited, so the list runs
        ' depth-first with each folder's own files ahead of its subfolders' files.
        Dim strFiles() As String = GetFiles(strDir, strFilter)
        If Not strFiles Is Nothing Then
            For Each file As String In strFiles
                If Not bFullPath Then
                    ' Removes every occurrence of strReplaceDir. With strReplaceDir "C:\data", the
                    ' file "C:\data\sub\a.txt" becomes "\sub\a.txt", keeping the leading
                    ' separator.
                    file = file.Replace(strReplaceDir, String.Empty)
                End If
                aryFileName.Add(file)
            Next
        End If

        Dim strDirs() As String = GetDirectories(strDir)
        If Not strDirs Is Nothing Then
            For Each directory As String In strDirs
                ' Every recursive call appends to the same ByRef list; their return values are
                ' ignored.
                GetDirFileNames(directory, aryFileName, strReplaceDir, bFullPath, strFilter)
            Next
        End If
        Return True
    End Function


    ''' <summary>
    ''' 返回目录下的目录,包括子目录
    ''' </summary>
    ''' <param name="strFileDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDirectories(ByVal strFileDir As String) As String()
        If Not FileLib.IsFileExists(strFileDir, 路径判断条件.目录名) Then
            Return Nothing
        Else
            ' Directory.GetDirectories returns only the immediate subfolders as full paths; deeper
            ' levels are reached by the recursion in GetDirFileNames.
            Return Directory.GetDirectories(strFileDir)
        End If
    End Function

    Public Shared Function GetDirectories(ByVal strFileDir As String, bFullPath As Boolean) As String()
        Dim strDirs() As String = GetDirectories(strFileDir)
        If strDirs Is Nothing Then
            Return Nothing
        End If

        ' With bFullPath False, each path is reduced to its last segment, e.g. "C:\a\b" becomes
        ' "b".
        If Not bFullPath Then
            For i As Integer = 0 To strDirs.Length - 1
                strDirs(i) = GetLastDir(strDirs(i))
            Next
        End If
        Return strDirs
    End Function

    Public Shared Function GetFiles(ByVal strDir As String, ByVal strFilter As String, ByVal bHasExtend As Boolean) As String()
        Dim files() As String = GetFiles(strDir, strFilter)
        If files Is Nothing Then
            Return Nothing
        End If

        Dim iCount As Integer = files.Length - 1
        ' GetFileNameWithoutExtension drops both the folder and the extension, so "C:\x\photo.jpg"
        ' becomes "photo".
        If Not bHasExtend Then
            For i As Integer = 0 To iCount
                files(i) = GetPathProperty(files(i), 路径属性.不带扩展名的文件名)
            Next
        End If

        Return files
    End Function

    ''' <summary>
    ''' 返回目录下的文件,子目录下的文件不返回
    ''' </summary>
    ''' <param name="strFileDir"></param>
    ''' <param name="strFilter">例如:"*.jpg|*.bmp"</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFiles(ByVal strFileDir As String, Optional ByVal strFilter As String = "") As String()
        ' A missing directory gives Nothing, while a directory with no matching files gives an
        ' empty array further down.
        If Not FileLib.IsFileExists(strFileDir, 路径判断条件.目录名) Then
            Return Nothing
        End If
        ' With no filter, every top-level file is returned unfiltered.
        If strFilter = String.Empty Then
            Return Directory.GetFiles(strFileDir)
        End If
        Dim aryList As New ArrayList
        Dim files() As String = Directory.GetFiles(strFileDir)
        If files Is Nothing Then
            Return Nothing
        End If

        ' Normalizes the filter into bare lowercase extensions: "*.JPG|*.bmp" becomes the array
        ' {"jpg", "bmp"}.
        strFilter = strFilter.ToLower
        strFilter = strFilter.Replace("*.", String.Empty) 'update 2009/11/18,客户提的
        Dim filterArr() As String = Split(strFilter, "|")
        If Not files Is Nothing Then
            Dim strExtend As String
            For Each file As String In files
                ' GetExtension keeps the leading dot, so "a.JPG" yields ".JPG". Its lowercase form
                ' and the filter words go to clsString.Instrs, and a True result keeps the file.
                strExtend = GetPathProperty(file, 路径属性.文件扩展名)
                If clsString.Instrs(strExtend.ToLower, filterArr) Then
                    aryList.Add(file)
                End If

            Next
        End If

        aryList.TrimToSize()
        ' When nothing matched, the upper bound is -1 and the result is an empty array.
        files = New String(aryList.Count - 1) {}
        aryList.CopyTo(files)
        Return files
    End Function

    ''' <summary>
    ''' 取得strDir的最底层目录名
    ''' </summary>
    ''' <param name="strDir"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastDir(ByVal strDir As String) As String
        ' Finds the last separator, whether it is a forward or a backslash.
        Dim n As Integer = strDir.LastIndexOfAny("/\".ToCharArray)
        If n = -1 Then
            ' With no separator, this returns n, which converts to the string "-1" rather than the
            ' input.
            Return n
        Else
            ' For "C:\a\b", n = 4, so the first five characters are removed and "b" remains; a
            ' trailing separator, as in "C:\a\", leaves "".
            Return strDir.Remove(0, n + 1)
        End If
    End Function
#End Region


    Public Shared Function GetDirFileNames(ByVal strDir As String, ByVal bFullPath As Boolean, Optional ByVal strFilter As String = "") As ArrayList
        Dim arrList As New ArrayList
        ' Passes strDir as the replace path, so with bFullPath False every entry is relative to
        ' strDir and begins with a separator.
        GetDirFileNames(strDir, arrList, strDir, bFullPath, strFilter)
        arrList.TrimToSize()
        Return arrList
    End Function

    Public Shared Sub CreateDirectory(ByVal strFileDir As String)
        ' Expects a file path: "C:\out\log.txt" creates "C:\out". A bare name like "log.txt" has
        ' an empty directory part and creates nothing. A folder path without a trailing separator
        ' creates only that folder's parent.
        strFileDir = IO.Path.GetDirectoryName(strFileDir)
        If strFileDir = String.Empty OrElse IO.Directory.Exists(strFileDir) Then
            Return
        End If
        IO.Directory.CreateDirectory(strFileDir)
    End Sub

    ''' <summary>
    ''' 文件对比
    ''' </summary>
    ''' <param name="strSrc"></param>
    ''' <param name="strDes"></param>
    ''' <returns>1:后更新; 0:同更新; -1:先更新</returns>
    Public Shared Function IsFileEqual(ByVal strSrc As String, ByVal strDes As String) As Integer
        ' GetFileProperty returns an Object holding a Date, which converts implicitly here.
        Dim date1 As Date = GetFileProperty(strSrc, 文件属性.修改日期)
        Dim date2 As Date = GetFileProperty(strDes, 文件属性.修改日期)

        ' The comparison below uses these formatted strings, so its precision is that of the
        ' pattern, whole seconds; times within the same second count as equal.
        Dim strDate1 As String = CommonFun.Date2Str(date1, "yyyyMMddHHmmss")
        Dim strDate2 As String = CommonFun.Date2Str(date2, "yyyyMMddHHmmss")

        ' Returns 1 when strSrc was modified later than strDes, and -1 when it was modified
        ' earlier.
        If strDate1 > strDate2 Then
            Return 1
        ElseIf strDate1 = strDate2 Then
            Return 0
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' 写文件
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <param name="strFileContent">文件内容</param>
    ''' <param name="isAppend">追加写文件</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WriteToFile(ByVal strFileName As String, ByVal strFileContent As String, ByVal isAppend As Boolean) As Boolean
        CreateDirectory(strFileName)
        Try
            ' Encoding.Default is the system's ANSI code page, the same encoding ReadFromFile
            ' uses, so text written here reads back unchanged. isAppend False overwrites the file.
            Dim objWriter As New StreamWriter(strFileName, isAppend, System.Text.Encoding.Default)
            ' WriteLine adds a line break after the content, so appended calls each start on a new
            ' line.
            objWriter.WriteLine(strFileContent)
            objWriter.Flush()
            objWriter.Close()
            Return True
        Catch ex As Exception
            OutputLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 写文件
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <param name="strFileContent">文件内容</param>
    ''' <param name="isAppend">追加写文件</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function WriteToFile(ByVal strFileName As String, ByVal strFileContent() As String, ByVal isAppend As Boolean) As Boolean
        CreateDirectory(strFileName)
        Try
            Dim objWriter As New StreamWriter(strFileName, isAppend, System.Text.Encoding.Default)
            ' Each array element is written as its own line.
            For Each strLine As String In strFileContent
                objWriter.WriteLine(strLine)
            Next
            objWriter.Flush()
            objWriter.Close()
            Return True
        Catch ex As Exception
            OutputLog(ex)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 读取文件
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <returns>文件内容，一行为一个项</returns>
    ''' <remarks></remarks>
    Public Shared Function ReadFromFile(ByVal strFileName As String) As String()
        Dim aryList As New ArrayList
        Try
            Dim streamReader As New StreamReader(strFileName, System.Text.Encoding.Default)

            ' Peek returns -1 at the end of the stream, so an empty file produces a zero-length
            ' array, while a missing file is logged and gives Nothing.
            Do While streamReader.Peek <> -1
                aryList.Add(streamReader.ReadLine())
            Loop
            streamReader.Close()
            aryList.TrimToSize()
            Dim strLineArr(aryList.Count - 1) As String
            aryList.CopyTo(strLineArr)
            Return strLineArr
        Catch ex As Exception
            OutputLog(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 取得文件的某个键的值
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <param name="strSection">节名，键值的区段标识，以[]内的字符串表示 </param>
    ''' <param name="strKeyWord">键的字符串标识</param>
    ''' <returns>该键的字符串值</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIniKey(ByVal strFileName As String, ByVal strSection As String, ByVal strKeyWord As String) As String
        Dim bufLen As Integer = 1024
        ' Allocates a buffer of 1024 null characters for the API to fill; longer values come back
        ' truncated.
        Dim strReturnedString As String = New String(Chr(0), bufLen)
        Dim lLen As Integer
        ' Passes "" as the default, so a missing section or key yields an empty string.
        lLen = GetPrivateProfileString(strSection, strKeyWord, "", strReturnedString, bufLen, strFileName)
        ' Keeps the text before the first null, which the API writes after the value.
        Return Left(strReturnedString, InStr(strReturnedString, Chr(0)) - 1)
    End Function

    ''' <summary>
    ''' 写INI文件。
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <param name="strSection">节名，键值的区段标识，以[]内的字符串表示</param>
    ''' <param name="strKeyWord">键的字符串标识</param>
    ''' <param name="strWordVal">取回的该键的字符串值</param>
    ''' <remarks></remarks>
    Public Shared Sub WriteIniKey(ByVal strFileName As String, ByVal strSection As String, ByVal strKeyWord As String, ByVal strWordVal As String)
        ' Creates the INI file's parent folder before writing.
        CreateDirectory(strFileName)
        WritePrivateProfileString(strSection, strKeyWord, strWordVal, strFileName)
    End Sub

    ''' <summary>
    ''' 删除StrKeyword这一行
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strSection"></param>
    ''' <param name="strKeyword"></param>
    ''' <remarks></remarks>
    Public Shared Sub DelIniKey(ByVal strFileName As String, ByVal strSection As String, ByVal strKeyword As String)
        ' Writing Nothing as the value makes WritePrivateProfileString delete the key.
        WriteIniKey(strFileName, strSection, strKeyword, Nothing)
    End Sub


    ''' <summary>
    ''' 取得config文件中key的值
    ''' </summary>
    ''' <param name="strAppKey">Appkey</param>
    Public Shared Function GetAppValue(ByVal strAppKey As String) As String
        Try
            ' Reads the running application's own config file, not a path given by the caller; a
            ' missing key returns Nothing, not String.Empty.
            Return System.Configuration.ConfigurationSettings.AppSettings(strAppKey)
        Catch ex As Exception
            OutputLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' 设置config文件中key的值
    ''' </summary>
    ''' <param name="strAppPath">文件地址</param>
    ''' <param name="strAppKey">Appkey</param>
    ''' <param name="strAppValue">Appvalue</param>
    Public Shared Sub SetAppValue(ByVal strAppPath As String, ByVal strAppKey As String, ByVal strAppValue As String)
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument
        ' With no resolver, no external DTDs or entities are fetched while the file is loaded.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(strAppPath)

        Dim xmlNode As System.Xml.XmlNode
        Dim xmlElement As System.Xml.XmlElement
        Dim xmlElement2 As System.Xml.XmlElement

        ' Takes the first appSettings element anywhere in the document.
        xmlNode = xmlDoc.SelectSingleNode("//appSettings")
        ' The "//" prefix searches from the document root, so this finds the first add element
        ' with that key anywhere in the file, not only under appSettings.
        xmlElement = xmlNode.SelectSingleNode("//add[@key='" & strAppKey & "']")

        If Not xmlElement Is Nothing Then
            xmlElement.SetAttribute("value", strAppValue)
        Else
            xmlElement2 = xmlDoc.CreateElement("add")
            xmlElement2.SetAttribute("key", strAppKey)
            xmlElement2.SetAttribute("value", strAppValue)
            ' A missing key is appended as a new add element at the end of appSettings.
            xmlNode.AppendChild(xmlElement2)
        End If

        xmlDoc.Save(strAppPath)
    End Sub



    ''' <summary>
    ''' 判断文件是否存在
    ''' </summary>
    ''' <param name="strFileName">文件名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsFileExists(ByVal strFileName As String, Optional ByVal enum1 As 路径判断条件 = 路径判断条件.文件名) As Boolean
        ' 文件名, 目录名 and 任意 check the disk, while 带扩展名文件名 and 绝对路径文件名 only inspect the string. The
        ' aliases 文件, 文件存在, 绝对路径 and 默认 share 文件名's value, so they all run File.Exists. Any other
        ' value returns False.
        Select Case enum1
            Case 路径判断条件.文件名
                Return File.Exists(strFileName)
            Case 路径判断条件.目录名
                Return Directory.Exists(strFileName)
            Case 路径判断条件.带扩展名文件名
                Return Path.HasExtension(strFileName)
            Case 路径判断条件.绝对路径文件名
                Return Path.IsPathRooted(strFileName)
            Case 路径判断条件.任意
                Return File.Exists(strFileName) OrElse Directory.Exists(strFileName)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' 合并文件路径
    ''' </summary>
    ''' <param name="path1"></param>
    ''' <param name="path2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CombineFilePath(ByVal path1 As String, ByVal path2 As String) As String
        ' When both parts are non-empty, one leading backslash is removed from path2, so "C:\a"
        ' and "\b.txt" combine to "C:\a\b.txt".
        If path1 = String.Empty OrElse path2 = String.Empty OrElse path2.Chars(0) <> "\"c Then
        Else
            path2 = path2.Remove(0, 1)
        End If
        Return My.Computer.FileSystem.CombinePath(path1, path2)
    End Function

    ''' <summary>
    ''' 合并文件路径,适用于多级路径合并
    ''' </summary>
    ''' <param name="path">绝对文件路径数组，从上层路径到下层路径排列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CombineFilePath(ByVal path() As String) As String
        Dim strPath As String = String.Empty
        ' The first non-empty element becomes the base, and each later one is joined with the
        ' two-part overload: {"C:\a", "b", "\c.txt"} gives "C:\a\b\c.txt".
        For Each strFilePath As String In path
            If strPath = String.Empty Then
                strPath = strFilePath
            Else
                strPath = CombineFilePath(strPath, strFilePath)
            End If
        Next
        Return strPath
    End Function

    Public Shared Function RenameFile(ByVal strOldName As String, ByVal strNewName As String) As Boolean
        Try
            ' The source must exist as a file; otherwise the call is logged and returns False.
            If Not IsFileExists(strOldName, FileLib.路径判断条件.文件名) Then
                Dim strNoName As String = "文件" & strOldName & "不存在!"
                OutputLog(strNoName)
                Return False
            End If
            'strNewName代表的文件不存在,代表的是仅重命名
            If Not IsFileExists(strNewName, FileLib.路径判断条件.绝对路径文件名) Then
                ' A name that is not rooted is placed in the source's folder: old "C:\d\a.txt"
                ' with new "b.txt" becomes "C:\d\b.txt".
                strNewName = CombineFilePath(GetPathProperty(strOldName, FileLib.路径属性.目录名), strNewName)
            End If

            ' Identical paths skip the move and still return True.
            If Not strOldName = strNewName Then
                ' File.Move does not overwrite, so an existing file at the target is deleted
                ' first, unless the names differ only in case: then the target is the source.
                If Not strOldName.ToLower = strNewName.ToLower Then DeleteFile(strNewName)
                IO.File.Move(strOldName, strNewName)
            End If
            Return True
        Catch ex As Exception
            OutputLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 复制文件至目的路径,如为重命名则重命名,覆盖目的路径下同名文件
    ''' </summary>
    ''' <param name="strSrcFile">源文件名，绝对路径</param>
    ''' <param name="strDesFile">目的文件名，绝对或相对路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyFile(ByVal strSrcFile As String, ByVal strDesFile As String, ByVal bOverWrite As Boolean) As Boolean
        ' Exceptions are not caught, so a failed copy throws; a value is returned only on success,
        ' and it is always True.
        My.Computer.FileSystem.CopyFile(strSrcFile, strDesFile, bOverWrite)
        Return True
    End Function

    ''' <summary>
    ''' 复制文件至目的路径,如为重命名则重命名,覆盖目的路径下同名文件
    ''' </summary>
    ''' <param name="strSrcDir">源文件路径名，绝对路径</param>
    ''' <param name="strDesDir">目的文件路径名，绝对或相对路径</param>
    ''' <param name="bOverWrite"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyFiles(ByVal strSrcDir As String, ByVal strDesDir As String, ByVal bOverWrite As Boolean) As Boolean
        ' CreateDirectory treats strDesDir as a file path and creates only its parent;
        ' CopyDirectory creates the target folder itself. With OnlyErrorDialogs, errors may show a
        ' system dialog.
        CreateDirectory(strDesDir)
        My.Computer.FileSystem.CopyDirectory(strSrcDir, strDesDir, FileIO.UIOption.OnlyErrorDialogs)
        Return True
    End Function


    ''' <summary>
    ''' 删除文件
    ''' </summary>
    ''' <param name="strFileName">文件名，绝对路径</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DeleteFile(ByVal strFileName As String) As Boolean
        Try
            ' A missing file returns False without setting LastError, so callers cannot tell this
            ' case apart from a failed delete.
            If Not My.Computer.FileSystem.FileExists(strFileName) Then
                Return False
            End If
            ' Deletes permanently, bypassing the Recycle Bin.
            FileIO.FileSystem.DeleteFile(strFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Return True
        Catch ex As Exception
            m_strLastError = ex.ToString
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Aliases share the value of the member they are set to, so Select Case treats 文件名 exactly
    ''' like 带扩展名的文件名 and 无文件名路径 exactly like 目录名.
    ''' </summary>
    Public Enum 路径属性
        目录名
        带扩展名的文件名
        不带扩展名的文件名
        文件扩展名
        文件绝对路径
        文件根目录信息
        文件名 = 带扩展名的文件名
        无文件名路径 = 目录名
    End Enum

    Public Enum 文件属性
        创建日期
        修改日期
    End Enum

    ''' <summary>
    ''' 文件, 文件存在, 绝对路径 and 默认 all equal 文件名, so IsFileExists runs File.Exists for each of them.
    ''' </summary>
    Public Enum 路径判断条件
        文件名
        目录名
        带扩展名文件名
        绝对路径文件名
        任意
        文件 = 文件名
        文件存在 = 文件名
        绝对路径 = 文件名
        默认 = 文件名
    End Enum

    Public Enum 文件日期
        创建日期
        修改日期
        访问日期
    End Enum

    ''' <summary>
    ''' Maps each 路径属性 value to one System.IO.Path call; 文件扩展名 keeps the leading dot, and any other
    ''' value returns Nothing.
    ''' </summary>
    Public Shared Function GetPathProperty(ByVal strFileName As String, ByVal enum1 As 路径属性) As String
        Select Case enum1
            Case 路径属性.目录名
                Return Path.GetDirectoryName(strFileName)
            Case 路径属性.带扩展名的文件名
                Return Path.GetFileName(strFileName)
            Case 路径属性.不带扩展名的文件名
                Return Path.GetFileNameWithoutExtension(strFileName)
            Case 路径属性.文件扩展名
                Return Path.GetExtension(strFileName)
            Case 路径属性.文件绝对路径
                Return Path.GetFullPath(strFileName)
            Case 路径属性.文件根目录信息
                Return Path.GetPathRoot(strFileName)
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Sets one of the file's three timestamps, chosen by enum1; any other value changes nothing.
    ''' </summary>
    Public Shared Sub SetFileTime(ByVal strFilePath As String, ByVal date1 As Date, ByVal enum1 As 文件日期)
        Select Case enum1
            Case 文件日期.创建日期
                File.SetCreationTime(strFilePath, date1)
            Case 文件日期.修改日期
                File.SetLastWriteTime(strFilePath, date1)
            Case 文件日期.访问日期
                File.SetLastAccessTime(strFilePath, date1)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Returns a boxed Date. File.GetCreationTime and GetLastWriteTime return a fixed default time
    ''' for a missing file instead of throwing. Any other enum1 value returns Nothing.
    ''' </summary>
    Public Shared Function GetFileProperty(ByVal strFileName As String, ByVal enum1 As 文件属性) As Object

        Select Case enum1
            Case 文件属性.创建日期
                Return File.GetCreationTime(strFileName)
            Case 文件属性.修改日期
                Return File.GetLastWriteTime(strFileName)
            Case Else
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' 比较两文件内容是否相同
    ''' </summary>
    ''' <param name="strFile1"></param>
    ''' <param name="strFile2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileCompare2(ByVal strFile1 As String, ByVal strFile2 As String) As Boolean
        Dim fs1 As FileStream = Nothing
        Dim fs2 As FileStream = Nothing
        Try
            fs1 = New FileStream(strFile1, FileMode.Open, FileAccess.Read, FileShare.Read)
            fs2 = New FileStream(strFile2, FileMode.Open, FileAccess.Read, FileShare.Read)

            ' Different lengths answer the question without reading any content.
            If fs1.Length <> fs2.Length Then
                Return False
            End If
            Dim int1 As Integer = 0
            Dim int2 As Integer = 0
            ' Reads both files in step, one byte at a time, until the bytes differ or both return
            ' -1 at end of file; equal lengths make both streams end together.
            While (int1 = int2 AndAlso int1 <> -1)
                int1 = fs1.ReadByte()
                int2 = fs2.ReadByte()
            End While

            ' True only when the loop ended on matching -1 values, that is, every byte matched.
            Return (int1 = int2)
        Catch ex As Exception
            m_strLastError = ex.ToString()
            Return False
        Finally
            ' Each stream is closed only if it was opened, so a failure opening the second file
            ' still releases the first.
            If Not fs1 Is Nothing Then
                fs1.Close()
                fs1.Dispose()
            End If
            If Not fs2 Is Nothing Then
                fs2.Close()
                fs2.Dispose()
            End If
        End Try
    End Function

    Public Shared Function GetFileMD5(ByVal fs As FileStream) As String
        Dim md5Pro As New MD5CryptoServiceProvider
        ' Hashes from the stream's current position to its end, so the caller must pass a stream
        ' positioned at the start.
        Dim md5 As Byte() = md5Pro.ComputeHash(fs)
        Dim strMD5 As String = BitConverter.ToString(md5)
        ' BitConverter produces text like "A1-B2-..."; removing the dashes leaves 32 uppercase hex
        ' characters.
        strMD5 = strMD5.Replace("-", String.Empty)
        Return strMD5
    End Function

    ''' <summary>
    ''' 比较两文件内容是否相同
    ''' </summary>
    ''' <param name="strFile1"></param>
    ''' <param name="strFile2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FileCompare(ByVal strFile1 As String, ByVal strFile2 As String) As Boolean
        Dim fs1 As FileStream = Nothing
        Dim fs2 As FileStream = Nothing
        Try
            fs1 = New FileStream(strFile1, FileMode.Open, FileAccess.Read, FileShare.Read)
            fs2 = New FileStream(strFile2, FileMode.Open, FileAccess.Read, FileShare.Read)
            If fs1.Length <> fs2.Length Then
                Return False
            End If
            ' Both streams are freshly opened at position 0, so each hash covers the whole file;
            ' equal hashes are taken to mean equal content.
            Return GetFileMD5(fs1) = GetFileMD5(fs2)
        Catch ex As Exception
            m_strLastError = ex.ToString()
            Return False
        Finally
            If Not fs1 Is Nothing Then
                fs1.Close()
                fs1.Dispose()
            End If
            If Not fs2 Is Nothing Then
                fs2.Close()
                fs2.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' 文件夹是否为空
    ''' </summary>
    ''' <param name="strFolder">文件夹名称</param>
    ''' <param name="strFilter">筛选</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function isFolderEmpty(ByVal strFolder As String, Optional ByVal strFilter As String = "") As Boolean
        ' A missing folder counts as empty.
        If Not My.Computer.FileSystem.DirectoryExists(strFolder) Then
            Return True
        End If
        ' Searches every subfolder with the filter pattern and counts only files, so a folder that
        ' holds nothing but empty subfolders counts as empty.
        Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(strFolder, FileIO.SearchOption.SearchAllSubDirectories, New String() {strFilter})
        If files.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
