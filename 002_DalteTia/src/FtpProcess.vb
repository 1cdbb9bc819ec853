' Downloads, uploads, deletes and lists files on one FTP server through FtpWebRequest. Connect
' records the server address and credentials. Each operation then builds a fresh request for its
' own full URL through the private Connect overload, which replaces the shared reqFtpRequest
' field, and sets the FTP method before sending. Failures come back as False or Nothing, with
' details in LastError. Uploads first create the remote directory chain through MakeDirectory.
Imports System.IO
Imports System.Net
Imports System.Text
Imports DalteTia.LogModule


'------------------------------------------------------------------
'                   保存信息
'------------------------------------------------------------------
Public Class FtpProcess
    Private m_strServerIP As String

    Private m_strUserName As String
    Private m_strPassWord As String
    ''' <summary>
    ''' One message object is reused for every failure. It is overwritten but never cleared, so
    ''' after a success it can still hold an older error.
    ''' </summary>
    Private m_sLastError As YWMessage = New YWMessage()

    Public ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property
    ''' <summary>
    ''' 连接ftp服务器
    ''' </summary>
    ''' <param name="ServerIP"></param>
    ''' <param name="User"></param>
    ''' <param name="PassWord"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Connect(ByVal ServerIP As String, ByVal User As String, ByVal PassWord As String) As Boolean
        ' Must be called before any other operation, since every later URL and credential comes
        ' from the fields set here.
        Try
            reqFtpRequest = CType(WebRequest.Create(New Uri("ftp://" + ServerIP)), FtpWebRequest)
            reqFtpRequest.UseBinary = True

            reqFtpRequest.Credentials = New NetworkCredential(m_strUserName, m_strPassWord)
            m_strServerIP = ServerIP
            m_strUserName = User
            m_strPassWord = PassWord
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "连接ftp出现异常!"
            m_sLastError.DetailMsg = ex

            Return False
        End Try

    End Function

    ''' <summary>
    ''' Each operation needs its own request because an FtpWebRequest can be sent only once. Because
    ''' they share this field, one instance must not run two operations at the same time.
    ''' </summary>
    Private Sub Connect(ByVal strPath As String)
        reqFtpRequest = CType(WebRequest.Create(New Uri(strPath)), FtpWebRequest)
        reqFtpRequest.UseBinary = True

        reqFtpRequest.Credentials = New NetworkCredential(m_strUserName, m_strPassWord)
    End Sub
    ''' <summary>
    ''' 下载文件
    ''' </summary>
    ''' <param name="strServerFileName"></param>
    ''' <param name="strClientFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DownLoadServerFile(ByVal strServerFileName As String, ByVal strClientFileName As String) As Boolean
        Dim response As WebResponse = Nothing
        Dim ftpStream As Stream = Nothing
        Dim fs As FileStream = Nothing
        Try
            Dim strPath As String = "ftp://" + m_strServerIP + "/" + strServerFileName

            Connect(strPath)
            reqFtpRequest.Method = WebRequestMethods.Ftp.DownloadFile
            response = reqFtpRequest.GetResponse()
            ftpStream = response.GetResponseStream()
            Dim fi As FileInfo = New FileInfo(strClientFileName)
            ' FileMode.Create truncates an existing local file, and a failure mid-transfer leaves
            ' the partial file behind.
            fs = fi.Open(FileMode.Create)
            Dim bufferSize = 1024
            ' VB array bounds are inclusive, so this allocates 1025 bytes, but at most 1024 are
            ' filled per read.
            Dim buffer(bufferSize) As Byte
            Dim readLen As Integer = 0
            readLen = ftpStream.Read(buffer, 0, bufferSize)
            '将ftp数据写到文件
            Do While (Not (readLen = 0))
                fs.Write(buffer, 0, readLen)
                readLen = ftpStream.Read(buffer, 0, bufferSize)
                ' Loop End 后关闭流
            Loop
            fs.Close()
            ftpStream.Close()
            response.Close()
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "下载文件出现异常!"
            m_sLastError.DetailMsg = ex

            Return False
        Finally
            ' Closing after a failed write or a dropped connection can throw again, which must
            ' not replace the False result.
            Try
                If fs IsNot Nothing Then fs.Close()
            Catch
            End Try
            Try
                If ftpStream IsNot Nothing Then ftpStream.Close()
                If response IsNot Nothing Then response.Close()
            Catch
            End Try
        End Try


    End Function

    ''' <summary>
    ''' 上传文件
    ''' </summary>
    ''' <param name="strServerFileName"></param>
    ''' <param name="strClientFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpLoadFile(ByVal strServerFileName As String, ByVal strClientFileName As String) As Boolean
        Dim ftpStream As Stream = Nothing
        Dim fs As FileStream = Nothing
        Try
            ' The remote directory is the server path's directory with backslashes turned into
            ' slashes: a/b/c.txt gives a/b. MakeDirectory always returns True, so this check never
            ' stops the upload.
            If Not Me.MakeDirectory(Path.GetDirectoryName(strServerFileName).Replace("\", "/")) Then Return False
            Dim fileInfo As FileInfo = New FileInfo(strClientFileName)
            Connect("ftp://" + m_strServerIP + "/" + strServerFileName)
            reqFtpRequest.ContentLength = fileInfo.Length
            ' KeepAlive False closes the control connection after this upload instead of keeping
            ' it for reuse.
            reqFtpRequest.KeepAlive = False
            reqFtpRequest.Method = WebRequestMethods.Ftp.UploadFile
            ftpStream = reqFtpRequest.GetRequestStream()
            fs = fileInfo.Open(FileMode.Open)
            Dim bufferSize = 1024
            Dim buffer(bufferSize) As Byte
            Dim contenLen As Integer
            contenLen = fs.Read(buffer, 0, bufferSize)
            Do While (contenLen <> 0)
                ftpStream.Write(buffer, 0, contenLen)
                contenLen = fs.Read(buffer, 0, bufferSize)
            Loop
            fs.Close()
            ftpStream.Close()
            Return True
        Catch ex As WebException
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "上传文件出现异常!"
            m_sLastError.DetailMsg = ex

            Return False
        Finally
            If fs IsNot Nothing Then fs.Close()
            If ftpStream IsNot Nothing Then
                Try
                    ftpStream.Close()
                Catch
                End Try
            End If
        End Try
    End Function
    Public Function DeleteServerFile(ByVal strServerFileName As String) As Boolean
        Try

            ' A missing file or a refused delete surfaces as an exception from GetResponse and
            ' turns into False.
            Connect("ftp://" + m_strServerIP + "/" + strServerFileName)
            reqFtpRequest.Method = WebRequestMethods.Ftp.DeleteFile
            Dim response As FtpWebResponse
            response = CType(reqFtpRequest.GetResponse(), FtpWebResponse)
            response.Close()
            Return True
        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "删除文件出现异常!"
            m_sLastError.DetailMsg = ex

            Return False
        End Try
    End Function
    Public Function GetFileList(ByVal strServerPath As String) As String()
        Dim response As FtpWebResponse = Nothing
        Dim sr As StreamReader = Nothing
        Try

            Connect("ftp://" + m_strServerIP + "/" + strServerPath)
            reqFtpRequest.Method = WebRequestMethods.Ftp.ListDirectory
            response = CType(reqFtpRequest.GetResponse(), FtpWebResponse)
            sr = New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
            Dim strLine As String = sr.ReadLine()
            Dim lstFiles As List(Of String) = New List(Of String)
            ' Reading stops at the first empty line or at end of stream, because VB treats a
            ' Nothing from ReadLine as equal to an empty string. An empty directory yields an
            ' empty array; an error yields Nothing.
            While (Not (strLine = ""))
                lstFiles.Add(strLine)
                strLine = sr.ReadLine()
            End While
            Return lstFiles.ToArray()
        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "获得文件列表出现异常!"
            m_sLastError.DetailMsg = ex

            Return Nothing
        Finally
            Try
                If sr IsNot Nothing Then sr.Close()
                If response IsNot Nothing Then response.Close()
            Catch
            End Try
        End Try

    End Function


    ''' <summary>
    ''' Holds the current request; each call to the private Connect replaces it, and the operation
    ''' that made it then uses it.
    ''' </summary>
    Private reqFtpRequest As FtpWebRequest

    ''' <summary>
    ''' Sends one MakeDirectory request per level, building the path cumulatively: a/b sends a, then
    ''' a/b. A failing level, such as one that already exists, only records LastError and the loop
    ''' continues, so the result is always True. An empty path sends a single request for the server
    ''' root.
    ''' </summary>
    Private Function MakeDirectory(ByVal strServerPath As String) As Boolean
        Dim astrPath() As String
        Dim ftpPath As String = String.Empty
        astrPath = strServerPath.Split(New Char() {"/"c})
        For Each strPath As String In astrPath
            Try
                If ftpPath <> String.Empty Then ftpPath = ftpPath & "/" + strPath Else ftpPath = strPath


                Connect("ftp://" + m_strServerIP + "/" + ftpPath)
                reqFtpRequest.Method = WebRequestMethods.Ftp.MakeDirectory
                Dim response As FtpWebResponse
                response = CType(reqFtpRequest.GetResponse(), FtpWebResponse)
                response.Close()
            Catch ex As Exception
                m_sLastError.Type = 消息类型.异常
                m_sLastError.Message = "创建目录出现异常!"
                m_sLastError.DetailMsg = ex
            End Try

        Next
        Return True
    End Function
End Class
