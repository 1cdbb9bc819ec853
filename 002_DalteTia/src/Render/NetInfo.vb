' Reads local network details and obtains remote objects through .NET Remoting. GetMacs queries
' IP-enabled adapters through WMI, and GetIPs resolves the machine's own host name.
' GetReomteObject validates each argument in turn and pings the host when a network is available.
' It then builds a URL for the chosen channel type and asks Activator for a proxy, which a
' caller-supplied check can confirm. Failures return Nothing, with the reason in the shared
' LastError.
Imports System.Net
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Ipc
Imports DalteTia.LogModule
Namespace Render
Public Class NetInfo
    ''' <summary>
    ''' Shared by every caller and thread; each failure in GetReomteObject overwrites it.
    ''' </summary>
    Private Shared m_sLastError As YWMessage
    Public Shared ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get

    End Property
    ''获取MAC地址的函数 
    Public Shared Function GetMacs() As String()
        Dim i As Integer
        Dim strMacs() As String
        Dim Mc As System.Management.ManagementClass = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim Moc As System.Management.ManagementObjectCollection = Mc.GetInstances()
        Dim Mo As System.Management.ManagementObject

        i = 0
        ' The array grows by one for each adapter whose IPEnabled is true, so when none qualifies
        ' the result is Nothing rather than an empty array.
        For Each Mo In Moc
            If Mo("IPEnabled") = True Then
                ReDim Preserve strMacs(i)
                strMacs(i) = Mo("MacAddress").ToString()
                i = i + 1
            End If
        Next
        Mc.Dispose()
        Return strMacs
    End Function
    ''获取IP地址的函数 
    Public Shared Function GetIPs() As String()
        Dim hostInfo As IPHostEntry
        Dim strIps() As String
        ' Dns.Resolve returns the addresses registered for the local host name, one string each;
        ' an empty list leaves the result Nothing.
        hostInfo = Dns.Resolve(Dns.GetHostName())
        Dim i As Integer = 0
        For Each ip As IPAddress In hostInfo.AddressList
            ReDim Preserve strIps(i)
            strIps(i) = ip.ToString()
            i = i + 1
        Next
        Return strIps
    End Function
    ''' <summary>
    ''' 获得远程对象
    ''' </summary>
    ''' <param name="strType">协议类型</param>
    ''' <param name="strHost"></param>
    ''' <param name="strPort"></param>
    ''' <param name="strServiceName"></param>
    ''' <param name="pServiceType"></param>
    ''' <param name="pCheckFun">远程对象验证函数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetReomteObject(ByVal strType As String, ByVal strHost As String, ByVal strPort As String, ByVal strServiceName As String, ByVal pServiceType As Type, ByVal pCheckFun As CheckRemote) As Object
        ' Checks run in a fixed order: type, host, port, service name, service type. The first
        ' failure sets LastError and returns Nothing.
        If String.IsNullOrEmpty(strType) Then
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "通道类型为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        Dim chType As ChannelType = ChannelType.TCP
        Try

            ' Enum.Parse is called without an ignore-case flag, so it needs the exact member name;
            ' a wrongly cased name throws and is reported as an unknown channel type.
            chType = [Enum].Parse(GetType(ChannelType), strType)
        Catch ex As Exception
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = String.Format("未知通道类型,通道名为[{0}]!", strType)
            m_sLastError.DetailMsg = ex

            Return Nothing
        End Try
        If String.IsNullOrEmpty(strHost) Then
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "服务器地址为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        If String.IsNullOrEmpty(strPort) Then
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "端口号为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        Dim Port As Integer = 0
        Try
            ' Implicit string-to-Integer conversion: 8080 converts, while 80a throws and is
            ' reported as not numeric.
            Port = strPort
        Catch ex As Exception
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "端口号不为数字!"
            m_sLastError.DetailMsg = ex
            Return Nothing
        End Try
        If String.IsNullOrEmpty(strServiceName) Then
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "远程服务名为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        If pServiceType Is Nothing Then
            m_sLastError.Type = 消息类型.误操作
            m_sLastError.Message = "远程服务类型为空!"
            m_sLastError.DetailMsg = m_sLastError.Message
            Return Nothing
        End If
        ' The ping is tried only when some network is available. With no network at all, the
        ' method goes straight on to build the proxy.
        If My.Computer.Network.IsAvailable Then
            If Not My.Computer.Network.Ping(strHost) Then
                m_sLastError.Type = 消息类型.误操作
                m_sLastError.Message = String.Format("无法连接远程服务器,地址为[{0}]!", strHost)
                m_sLastError.DetailMsg = m_sLastError.Message
                Return Nothing
            End If
        End If


        Dim channel As IChannel = Nothing
        Dim scheme As String = String.Empty

        Dim properties As IDictionary = New Hashtable
        properties.Add("port", Port)


        Select Case chType
            Case ChannelType.TCP
                channel = New TcpChannel()
            Case ChannelType.HTTP
                channel = New HttpChannel()
            Case ChannelType.IPC
                channel = New IpcChannel()
            ' Enum.Parse also accepts a numeric string, so a number that matches none of the cases
            ' above ends up here.
            Case Else
                m_sLastError.Type = 消息类型.误操作
                m_sLastError.Message = String.Format("未知通道方式,类型为[{0}].", chType.ToString())
                m_sLastError.DetailMsg = m_sLastError.Message
                Return Nothing
        End Select
        Try
            Dim url As String = String.Format("{0}://{1}:{2}/{3}", chType.ToString().ToLower(), strHost, Port, strServiceName)
            ' Activator.GetObject only builds a proxy without contacting the server. The check
            ' function therefore makes the first real call, and a connection failure inside it
            ' lands in the Catch below.
            Dim obj As Object = Activator.GetObject(pServiceType, url)
            If Not obj Is Nothing Then
                If Not pCheckFun Is Nothing Then
                    If Not pCheckFun(obj) Then
                        m_sLastError.Type = 消息类型.误操作
                        m_sLastError.Message = "获得远程对象失败!"
                        m_sLastError.DetailMsg = m_sLastError.Message
                        Return Nothing

                    Else
                        Return obj
                    End If
                Else
                    Return obj
                End If


            End If

        Catch ex As Exception
            m_sLastError.Type = 消息类型.异常
            m_sLastError.Message = "获得远程对象出现异常!"
            m_sLastError.DetailMsg = ex
        End Try
        ' Reached when the proxy is Nothing or after an exception. In the first case LastError is
        ' left as it was.
        Return Nothing
    End Function
    Public Sub New()
    End Sub

End Class
End Namespace
