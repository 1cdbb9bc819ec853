' Keeps the scan images for one business number under ScanTemp\<number>\<item>, with new images in
' an UpLoad folder and downloaded ones in DownLoad. It also tracks them in a dictionary from item
' id to lists of ImageInfo. IsNew decides a file's state from its folder name, and
' MoveImageInfo2Download moves a new file into DownLoad and updates its record so it stops
' counting as new. Setting CLID recomputes the current item's folders, which GetLocalFilePath
' relies on, so CLID must be set first. GetMaxXH derives the next sequence number from both the
' records and the numeric file names.
Imports System.IO
Imports DalteTia
Namespace SouthCameraScan
''' <summary>
''' 扫描目录管理
''' </summary>
Public Class LocalPathFileManageWPF
    ''' <summary>
    ''' 扫描临时目录
    ''' </summary>
    Private m_strScanTmpDir As String = String.Empty

    Private m_strDownLoadDir As String = String.Empty '已下载文件目录，下载子目录
    Private m_strUpLoadDir As String = String.Empty '本地上传文件目录
    ''' <summary>
    ''' The constructor sets this to "jpg"; the setter lets callers change the extension that
    ''' GetFilePath and GetLocalFilePath append.
    ''' </summary>
    Private m_strFileType As String = String.Empty 'jpg

    Private m_strDJBH As String = String.Empty '登记编号

    Private m_dicImageList As New Dictionary(Of String, List(Of ImageInfo))
    ''' <summary>
    ''' The current item id. Only its setter, through SetCLIDDir, updates the UpLoad and DownLoad
    ''' fields.
    ''' </summary>
    Private m_strCLID As String = String.Empty

    Public Property FileType() As String
        Get
            Return m_strFileType
        End Get
        Set(ByVal value As String)
            m_strFileType = value
        End Set
    End Property

    Public ReadOnly Property DJBH() As String
        Get
            Return m_strDJBH
        End Get
    End Property

    Public Property CLID() As String
        Get
            Return m_strCLID
        End Get
        Set(ByVal value As String)
            m_strCLID = value
            ' Recomputes the current item's folders so GetLocalFilePath follows the new item.
            SetCLIDDir()
        End Set
    End Property

    Public Property DicImageList() As Dictionary(Of String, List(Of ImageInfo))
        Get
            Return m_dicImageList
        End Get
        Set(ByVal value As Dictionary(Of String, List(Of ImageInfo)))
            ' Replaces the whole map. If it is set to Nothing, the lookup methods return Nothing
            ' or 1, but GetImageList and DelCurSLCLDir throw.
            m_dicImageList = value
        End Set
    End Property

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="strYWH">业务号 or 登记编号</param>
    Public Sub New(ByVal strYWH As String)
        ' Unlike LocalPathFileManage, the business number is used unsplit as a single folder, e.g.
        ' "<startup>\ScanTemp\123".
        m_strScanTmpDir = IO.Path.Combine(Application.StartupPath, "ScanTemp\" & strYWH) '初始化影像扫描目录
        m_strFileType = "jpg"
        m_strDJBH = strYWH
    End Sub

    Public Function GetImageListByCLID(ByVal strCLID As String) As List(Of ImageInfo)
        ' Returns Nothing for an unknown item, whereas GetImageList creates an empty list.
        If m_dicImageList Is Nothing OrElse Not m_dicImageList.ContainsKey(strCLID) Then Return Nothing
        Return m_dicImageList(strCLID)
    End Function

    Public Function GetMaxXH(ByVal strCLID As String) As Integer
        ' Starts at 1, so an unknown item, or one with only deleted records, yields 1.
        Dim intXH As Integer = 1
        If m_dicImageList IsNot Nothing AndAlso m_dicImageList.ContainsKey(strCLID) Then
            Dim strFileName As String = String.Empty
            Dim intFileNO As Integer = 0
            For Each info As ImageInfo In m_dicImageList(strCLID)
                ' Deleted records are skipped, as are records whose CLID differs from the key they
                ' are filed under.
                If Not info.DeleteFlag AndAlso info.CLID = strCLID Then
                    If info.XH >= intXH Then
                        intXH = info.XH + 1
                    End If
                    strFileName = IO.Path.GetFileNameWithoutExtension(info.FilePath)
                    ' Numeric file names also count, so the result is above both the largest XH
                    ' and the largest numbered file: XH 2 and 5 with files 7.jpg and x.jpg gives
                    ' 8. A numeric name too large for Int32 makes Convert.ToInt32 throw.
                    If System.Text.RegularExpressions.Regex.IsMatch(strFileName, "^\d+$") Then
                        intFileNO = Convert.ToInt32(strFileName)
                        If intFileNO >= intXH Then   '获取文件名最大
                            intXH = intFileNO + 1
                        End If
                    End If
                End If
            Next
        End If
        Return intXH
    End Function

    Public Function GetImageInfoByPath(ByVal strCLID As String, ByVal strPath As String) As ImageInfo
        If m_dicImageList IsNot Nothing AndAlso m_dicImageList.ContainsKey(strCLID) Then
            For Each info As ImageInfo In m_dicImageList(strCLID)
                ' Exact, case-sensitive path match; the first matching record is returned.
                If info.FilePath = strPath Then
                    Return info
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 是否为新影像文件
    ''' </summary>
    Public Function IsNew(ByVal strPath As String) As Boolean
        Dim strDir As String = IO.Path.GetDirectoryName(strPath)
        Return strDir.EndsWith("UpLoad")
    End Function

    ''' <summary>
    ''' 获取类别名称目录
    ''' </summary>
    ''' <param name="strCLID">项目目录</param>
    Public Function GetImageList(ByVal strCLID As String) As List(Of ImageInfo)

        ' Creates and stores an empty list on first access, so callers can add to the returned
        ' list directly.
        If Not m_dicImageList.ContainsKey(strCLID) Then
            Dim li As New List(Of ImageInfo)
            m_dicImageList(strCLID) = li
        End If
        Return m_dicImageList(strCLID)

    End Function

    Public Function MoveImageInfo2Download(ByVal info As ImageInfo) As Boolean
        ' Only files in an UpLoad folder are moved, and the target is the DownLoad folder of the
        ' record's own CLID, not the current one. The method returns True whether or not a move
        ' happened.
        If IsNew(info.FilePath) Then
            Dim strFileName As String = IO.Path.GetFileName(info.FilePath)
            Dim strPath = IO.Path.Combine(GetDownLoadFileDir(info.CLID), strFileName)
            FileLib.CopyFile(info.FilePath, strPath, True)
            FileLib.DeleteFile(info.FilePath)
            ' Updating the path makes later IsNew calls on this record return False.
            info.FilePath = strPath
        End If
        Return True
    End Function

    ''' <summary>
    ''' 设置项目目录信息
    ''' </summary>
    Private Sub SetCLIDDir()
        ' With no item, both folders become empty, and GetLocalFilePath then yields a
        ' root-relative "\name.jpg".
        If String.IsNullOrEmpty(m_strCLID) Then
            m_strDownLoadDir = String.Empty
            m_strUpLoadDir = String.Empty
        Else
            m_strDownLoadDir = IO.Path.Combine(m_strScanTmpDir, m_strCLID & "\DownLoad")
            m_strUpLoadDir = IO.Path.Combine(m_strScanTmpDir, m_strCLID & "\UpLoad")
        End If
    End Sub

    ''' <summary>
    ''' 获取本地目录
    ''' </summary>
    ''' <param name="strCLID">项目编号</param>
    Public Function GetCurSLCLDir(ByVal strCLID As String) As String
        Return IO.Path.Combine(m_strScanTmpDir, strCLID)
    End Function

    ''' <summary>
    ''' 获取当前业务扫描目录
    ''' </summary>
    Public Function GetCurYWScanDir() As String
        Return m_strScanTmpDir
    End Function

    ''' <summary>
    ''' 删除本地业务号扫描目录
    ''' </summary>
    Public Function DelCurYWScanDir() As Boolean
        ' Clears the whole business folder, with all its items, but leaves m_dicImageList
        ' unchanged.
        FileLib.DelDirectoryFiles(m_strScanTmpDir)
        Return True
    End Function

    ''' <summary>
    ''' 删除项目扫描缓存文件
    ''' </summary>
    ''' <param name="strCLID">项目编号</param>
    Public Function DelCurSLCLDir(ByVal strCLID As String) As Boolean
        Dim strScanTemp As String = GetCurSLCLDir(strCLID)
        If Directory.Exists(strScanTemp) Then
            FileLib.DelDirectoryFiles(strScanTemp)
        End If
        ' Removing the entry makes GetImageListByCLID return Nothing and GetImageList start a
        ' fresh list.
        If m_dicImageList.ContainsKey(strCLID) Then
            m_dicImageList.Remove(strCLID)
        End If
        Return True
    End Function

    Public Function HasScaned(ByVal strCLID As String) As Boolean
        ' Any file, of any extension, in UpLoad and then in DownLoad counts as scanned.
        Dim strDir As String = GetLocalFileDir(strCLID)
        If Directory.Exists(strDir) Then
            Dim files As String() = Directory.GetFiles(strDir)
            If files IsNot Nothing AndAlso files.Length > 0 Then Return True
        End If
        strDir = GetDownLoadFileDir(strCLID)
        If Directory.Exists(strDir) Then
            Dim files As String() = Directory.GetFiles(strDir)
            If files IsNot Nothing AndAlso files.Length > 0 Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取本地文件(修改)目录
    ''' </summary>
    ''' <param name="strCLID">项目编号</param>
    Public Function GetLocalFileDir(ByVal strCLID As String) As String
        ' This is the folder IsNew treats as holding new images, and the one m_strUpLoadDir points
        ' at for the current item.
        Return IO.Path.Combine(m_strScanTmpDir, strCLID & "\UpLoad")
    End Function
    Public Function GetDownLoadFileDir(ByVal strCLID As String) As String
        Return IO.Path.Combine(m_strScanTmpDir, strCLID & "\DownLoad")
    End Function
    Public Function GetFilePath(ByVal strDir As String, ByVal strName As String) As String
        ' Lower-cases the name before the check, so "7.JPG" is kept as long as FileType is lower
        ' case; "7" becomes "7.jpg".
        If strName.ToLower.EndsWith(m_strFileType) Then
            Return String.Format("{0}\{1}", strDir, strName)
        Else
            Return String.Format("{0}\{1}.{2}", strDir, strName, m_strFileType)
        End If
    End Function
    Public Function GetLocalFilePath(ByVal strName As String) As String
        ' Same rule as GetFilePath, but always in the current item's UpLoad folder, set through
        ' CLID.
        If strName.ToLower.EndsWith(m_strFileType) Then
            Return String.Format("{0}\{1}", m_strUpLoadDir, strName)
        Else
            Return String.Format("{0}\{1}.{2}", m_strUpLoadDir, strName, m_strFileType)
        End If
    End Function
    ''' <summary>
    ''' 获取临时文件
    ''' </summary>
    ''' <param name="strCLID">项目编号</param>
    Public Function GetTmpFilePath(ByVal strCLID As String) As String
        Dim strFileDir As String = GetLocalFileDir(strCLID)
        ' temp.jpg sits in the UpLoad folder, so IsNew reports it as a new image.
        Return String.Format("{0}\temp.{1}", strFileDir, m_strFileType)
    End Function

End Class
End Namespace
