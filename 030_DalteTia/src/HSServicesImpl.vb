' Exposes the CVRSDK reader as a COM-visible IIDCardService and hands port search and card reading
' to HSCardReader. Failures are recorded in m_sLastError, which LastError returns and which is not
' cleared on success. ReadIDCardInfo closes the port after every attempt, so each read needs a new
' OpenDevice call. ReadIDCardInfoExt performs the open, read and close sequence in a single call.
Imports System.Runtime.InteropServices
Imports DalteTia.LogModule

<System.Runtime.InteropServices.ComVisibleAttribute(True)> Public Class HSServicesImpl
    Implements IIDCardService

    Private m_sLastError As YWMessage

    Public Function CloseDevice() As Boolean Implements IIDCardService.CloseDevice
        Try
            '关闭设备
            CVRSDK.CVR_CloseComm()
            Return True
        Catch ex As Exception
            m_sLastError.Message = "设备关闭失败" & ex.Message
            m_sLastError.Type = 消息类型.错误
            Return False
        End Try
    End Function

    Public ReadOnly Property LastError() As LogModule.YWMessage Implements IIDCardService.LastError
        Get
            Return m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' An empty string from OpenPort is treated as failure; HSCardReader also refuses reads until a
    ''' later OpenPort succeeds.
    ''' </summary>
    Public Function OpenDevice() As Boolean Implements IIDCardService.OpenDevice
        '打开设备
        Dim i = HSCardReader.OpenPort()
        If String.IsNullOrEmpty(i) Then
            m_sLastError.Type = 消息类型.错误
            m_sLastError.Message = "打开错误"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The port is closed whether or not the read succeeded.
    ''' </summary>
    Public Function ReadIDCardInfo(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfo
        Dim mResult As Boolean = HSCardReader.ReadCardInfo(info)

        If mResult = True Then
            CVRSDK.CVR_CloseComm()
            Return True
        Else
            CVRSDK.CVR_CloseComm()
            Return False

        End If
    End Function


    ''' <summary>
    ''' Stops at the first step that fails and returns False. A failed read sets no message, so
    ''' LastError describes only open or close failures.
    ''' </summary>
    Public Function ReadIDCardInfoExt(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfoExt
        Dim mResult As Boolean

        mResult = Not OpenDevice()
        If mResult = True Then
            Return False
        End If

        mResult = Not ReadIDCardInfo(info)
        If mResult = True Then
            Return False
        End If

        mResult = Not CloseDevice()
        If mResult = True Then
            Return False
        End If

        Return True
    End Function


End Class
