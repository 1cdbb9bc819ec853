' Exposes the static reader calls through a COM-visible IIDCardService implementation. OpenDevice,
' ReadIDCardInfo and CloseDevice turn each False from IDCardReader into a typed message in
' LastError. ReadIDCardInfoExt runs all three in that order for one-shot use. A read needs the
' port already open, and the photo data comes from the photo.bmp file beside the application.
Imports System.Runtime.InteropServices
Imports DalteTia.LogModule

<ComVisible(True)> _
Public Class IDCardServiceImpl
    Implements IIDCardService
    ''' <summary>
    ''' Written only when an operation fails and never reset on success, so after a True result it
    ''' may still describe an earlier failure.
    ''' </summary>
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
        ' A passed-in object is cleared rather than replaced, so the caller's own instance is
        ' reused.
        If (info Is Nothing) Then
            info = New IDCardInfo()
        Else
            info.Clear()
        End If

        ' A missing or unreadable card is reported as a warning through DetailMsg, not as an error
        ' through Message.
        If (IDCardReader.VerifyCard <> True) Then
            m_sLastError.DetailMsg = "请放上卡..."
            m_sLastError.Type = 消息类型.警告
            Return False
        End If

        If (IDCardReader.ReadCard(info.Name, info.Gender, info.Folk, info.BirthDay, _
                                  info.Code, info.Address, info.Agency, info.ExpireStart, info.ExpireEnd) <> True) Then
            m_sLastError.Message = "居民身份证信息读取失败."
            m_sLastError.Type = 消息类型.错误
            Return False
        End If
        ' The photo steps run only if PhotoOfByte is not Nothing at this point. They read the file
        ' bytes, then the 102x126 image, then the path, and the first failure returns False with
        ' the same message.
        If (info.PhotoOfByte IsNot Nothing) Then
            If (IDCardReader.ReadPhotoExt(info.PhotoOfByte) <> True) Then
                m_sLastError.Message = "相片读取失败"
                m_sLastError.Type = 消息类型.错误
                Return False
            End If

            If (IDCardReader.ReadPhoto(info.PhotoOfImage) <> True) Then
                m_sLastError.Message = "相片读取失败"
                m_sLastError.Type = 消息类型.错误
                Return False
            End If

            If (IDCardReader.GetPhotoPath(info.PhotoPath) <> True) Then
                m_sLastError.Message = "相片读取失败"
                m_sLastError.Type = 消息类型.错误
                Return False
            End If
        End If
        ' A beep signals a complete successful read.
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
        ' On a failed read the port is still closed, but that close result is ignored, so the read
        ' failure decides the return; a failing close there can still overwrite LastError.Message.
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
