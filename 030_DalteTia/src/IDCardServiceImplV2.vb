' A second IIDCardService implementation that differs from the first mainly in how the photo is
' obtained. The native read is asked to store the photo in the process's current directory, and
' the bytes of photo.bmp there are loaded straight into the IDCardInfo. Opening, closing, the
' combined ReadIDCardInfoExt sequence and the LastError handling follow the same steps as in
' IDCardServiceImpl.
Imports System.Runtime.InteropServices
Imports System.IO
Imports DalteTia.LogModule

<ComVisible(True)> _
Public Class IDCardServiceImplV2
    Implements IIDCardService
    Private m_sLastError As YWMessage

    ''' <summary>
    ''' 获取最后一次操作时，所发生的错误.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastError() As YWMessage Implements IIDCardService.LastError
        Get
            Return m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' 打开设备
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenDevice() As Boolean Implements IIDCardService.OpenDevice
        If (IDCardReader.OpenPort() <> True) Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "设备打开错误,请确定是否正确安装了居民身份证阅读器驱动."
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 读身份证信息,前提是设备已经打开!!!
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadIDCardInfo(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfo
        If (info Is Nothing) Then
            info = New IDCardInfo()
        Else
            info.Clear()
        End If

        If (IDCardReader.VerifyCard <> True) Then
            m_sLastError.DetailMsg = "请放上卡..."
            m_sLastError.Type = 消息类型.警告
            Return False
        End If

        ' Environment.CurrentDirectory can differ from the application folder that GetPhotoPath
        ' uses. The same path is passed to the native call and reused for PhotoPath, which keeps
        ' both in one directory.
        Dim strAppPath As String = System.Environment.CurrentDirectory
        If (IDCardReader.ReadCardEx(info.Name, info.Gender, info.Folk, info.BirthDay, _
                                  info.Code, info.Address, info.Agency, info.ExpireStart, info.ExpireEnd, strAppPath) <> True) Then
            m_sLastError.Message = "居民身份证信息读取失败."
            m_sLastError.Type = 消息类型.错误
            Return False
        End If
        ' PhotoPath is set even when no file exists there. A missing photo is not treated as an
        ' error, and PhotoOfByte is then left unassigned by this method.
        info.PhotoPath = strAppPath & "\photo.bmp"
        Dim objImag As New FileInfo(info.PhotoPath)
        If (objImag.Exists) = True Then
            Dim reader As BinaryReader = New BinaryReader(objImag.OpenRead)
            info.PhotoOfByte = reader.ReadBytes(CInt(objImag.Length))
            ' ReDim Preserve makes the array exactly the file's length, padding with zeros if
            ' ReadBytes returned fewer bytes.
            ReDim Preserve info.PhotoOfByte(CInt(objImag.Length - 1))
            reader.Close()
        End If
        Console.Beep()
        Return True
    End Function


    ''' <summary>
    ''' 关闭设备
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseDevice() As Boolean Implements IIDCardService.CloseDevice
        If (IDCardReader.ClosePort() <> True) Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "设备关闭失败."
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 统一处理，一次调用读身份证信息。
    ''' </summary>
    ''' <param name="info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadIDCardInfoExt(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfoExt
        If (OpenDevice() <> True) Then
            Return False
        End If
        ' On a failed read the port is still closed, with the close result ignored so the read
        ' failure decides the return value.
        If (ReadIDCardInfo(info) <> True) Then
            CloseDevice()
            Return False
        End If
        If (CloseDevice() <> True) Then
            Return False
        End If
        Return True
    End Function

End Class
