' Connects the program to a remote service object using channel, host and port settings kept in an
' ini file under My Documents, and falls back to a settings dialog when that attempt fails.
' ServerSet reads the saved values with defaults and tries Render.NetInfo.GetReomteObject
' directly. Otherwise it opens FrmServerSet, which must be prepared with Beloaded before
' ShowDialog. On OK it writes the dialog's values back and returns the object the dialog obtained.
' Errors travel as YWMessage values through each class's LastError. The file also keeps a bounded
' list of combo entries, checks the registry for an installed dwg control, and provides a control
' that mirrors its form's native enabled state.
Imports UICommon
Imports DalteTia
Imports DalteTia.LogModule
Imports DalteTia.FileLib
Imports DalteTia.ReportModule

'服务器设置
Partial Public Class FrmServerSet

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private m_sLastError As YWMessage
    Private m_objRemote As Object '返回创建的远程对象
    Private m_strServiceName As String '远程对象的名字
    Private m_pServiceType As Type '远程对象的类型
    ''' <summary>
    ''' Stored by Beloaded and passed unchanged to every connection attempt made by TestConn.
    ''' </summary>
    Private m_pCheckFun As Render.CheckRemote '检查的函数


    '最后一次的错误信息
    ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property
    '返回配置通道
    ReadOnly Property Channel() As String
        Get
            Return cboChannel.Text
        End Get
    End Property
    ReadOnly Property Host() As String
        Get
            Return cboHost.Text
        End Get
    End Property
    ReadOnly Property Port() As String
        Get
            Return txtPort.Text
        End Get
    End Property
    '创建的远程对象,非对话返回该对象
    Property Remote() As Object
        Get
            ' Holds the object from the last successful TestConn, so after ShowDialog returns OK
            ' it is never Nothing.
            Return m_objRemote
        End Get
        Set(ByVal Value As Object)
            m_objRemote = Value
        End Set
    End Property

    '窗体加载的时候调用
    Function Beloaded(ByVal strType As String, ByVal strHost As String, ByVal strPort As String, ByVal strServiceName As String, ByVal pServiceType As Type, ByVal pCheckFun As Render.CheckRemote) As Boolean
        ' The channel list is rebuilt from the ChannelType enum names on every call, and index 0
        ' is selected first so the list always has a selection even if strType matches nothing.
        With cboChannel
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .Items.AddRange(System.Enum.GetNames(GetType(ChannelType)))
            .SelectedIndex = 0
        End With
        '设置最后配置的,默认第一个
        If String.IsNullOrEmpty(strType) Then
            cboChannel.SelectedIndex = 0
        Else
            cboChannel.Text = strType
        End If
        '主机名默认跟上次一样
        If String.IsNullOrEmpty(strHost) Then strHost = "daltetia"
        cboHost.Text = strHost
        '默认端口号
        If String.IsNullOrEmpty(strPort) Then strPort = "9091"
        txtPort.Text = strPort

        With cboHost
            .UserDataDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\RaldaRel\DalteTia\AppSet"
        End With
        ' These three values must be set before TestConn runs, so Beloaded has to be called before
        ' the form is shown.
        m_strServiceName = strServiceName
        m_pServiceType = pServiceType
        m_pCheckFun = pCheckFun
        Return True
    End Function

    '测试连接并获取远程对象
    Private Function TestConn() As Boolean
        ' The entered host is recorded before the connection is tried, so it is kept even when the
        ' test fails.
        cboHost.SaveInputValue()

        '转换对象引用
        Dim obj As Object
        Dim strChannel As String = cboChannel.Text
        Dim strHost As String = cboHost.Text
        Dim strPort As String = txtPort.Text
        ' Reads the current control values rather than the values passed to Beloaded, so any edit
        ' the user made is what gets tested.
        obj = Render.NetInfo.GetReomteObject(strChannel, strHost, strPort, m_strServiceName, m_pServiceType, m_pCheckFun)
        If obj Is Nothing Then
            ' On failure the error is copied from NetInfo, and m_objRemote keeps whatever an
            ' earlier successful test stored.
            m_sLastError = DalteTia.Render.NetInfo.LastError
            Return False
        End If
        m_objRemote = obj
        Return True
    End Function

    '测试连接
    Private Sub llblTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llblTest.Click
        Cursor.Current = Cursors.WaitCursor
        If TestConn() = False Then
            MessageShow.ShowMsg(m_sLastError)
        Else
            ' A successful test also stores the remote object, so pressing OK afterwards connects
            ' again instead of reusing it.
            MessageShow.ShowMsg("连接成功!", MessageShow.MsgStyle.Infor)
        End If
        Cursor.Current = Cursors.Default
    End Sub

    '确定并退出窗体
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Cursor.Current = Cursors.WaitCursor
        ' The dialog closes with OK only after a fresh successful connection; on failure the error
        ' is shown and the form stays open for correction.
        If TestConn() = False Then
            MessageShow.ShowMsg(m_sLastError)
            Cursor.Current = Cursors.Default
            Return
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub FrmServerSet_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close, so after the dialog ends LastError holds a new empty message rather
        ' than the last connection error.
        m_sLastError = New YWMessage
    End Sub
End Class

'--------------------------------------------------------------------------


'备注：请注意不要通过故意报错，捕捉异常，来转移局域网，直连DALTETIA的方法来绕过IP地址和端口配置
Public Class ServerSet
    ''' <summary>
    ''' 获取返回的远程对象
    ''' </summary>
    ''' <param name="strServiceName"></param>
    ''' <param name="pServiceType"></param>
    ''' <param name="pCheckFun"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strServiceName As String, ByVal pServiceType As Type, ByVal pCheckFun As Render.CheckRemote)
        '设置默认
        m_strServiceName = strServiceName
        ' The name, type and check function are only stored here and are later passed to both the
        ' direct attempt and the settings dialog.
        m_pServiceType = pServiceType
        m_pCheckFun = pCheckFun
    End Sub
    Private m_sLastError As YWMessage
    Private m_strServiceName As String '远程对象的名字
    Private m_pServiceType As Type '远程对象的类型
    Private m_pCheckFun As Render.CheckRemote '检查的函数
    ReadOnly Property LastError() As YWMessage
        Get
            Return m_sLastError
        End Get
    End Property
    ''' <summary>
    ''' The same ini file supplies the defaults and receives the values confirmed in the dialog.
    ''' </summary>
    Private m_strServerSetFile As String = _
        My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\RaldaRel\DalteTia\ServerSet.ini"
    Const Section As String = "ServerSet"
    Const Channel As String = "Channel"
    Const Host As String = "Host"
    Const Port As String = "Port"
    ''' <summary>
    ''' '获取返回的远程对象
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReomtObject() As Object
        ' The flow is: read settings with defaults (for example, an empty Port entry becomes
        ' "9091"), try to connect directly unless ShowSetForm is set, and otherwise ask the user
        ' through FrmServerSet.
        Try
            '获取默认配置
            Dim strChannel As String = GetIniKey(m_strServerSetFile, Section, Channel)
            If String.IsNullOrEmpty(strChannel) Then strChannel = "TCP"
            Dim strHost As String = GetIniKey(m_strServerSetFile, Section, Host)
            If String.IsNullOrEmpty(strHost) Then strHost = "daltetia"
            Dim strPort As String = GetIniKey(m_strServerSetFile, Section, Port)
            If String.IsNullOrEmpty(strPort) Then strPort = "9091"

            Dim strShowSetForm As String = GetIniKey(m_strServerSetFile, Section, "ShowSetForm")
            ' Any non-empty ShowSetForm value skips the direct attempt and always leads to the
            ' dialog.
            If String.IsNullOrEmpty(strShowSetForm) Then
                '开始配置检查
                Dim obj As Object = Render.NetInfo.GetReomteObject(strChannel, strHost, strPort, m_strServiceName, m_pServiceType, m_pCheckFun)
                If obj IsNot Nothing Then
                    Return obj
                End If
            End If


            '加载检测失败，显示配置窗体
            MessageShow.ShowMsg(Render.NetInfo.LastError)
            ' The last NetInfo error is shown first. The dialog then opens pre-filled with the
            ' values just read, so the user edits the failing settings.
            Dim frm As New FrmServerSet
            frm.Beloaded(strChannel, strHost, strPort, m_strServiceName, m_pServiceType, m_pCheckFun)
            If frm.ShowDialog() = DialogResult.OK Then
                '更新保存的配置
                '更新配置
                DalteTia.FileLib.WriteIniKey(m_strServerSetFile, Section, Channel, frm.Channel)
                DalteTia.FileLib.WriteIniKey(m_strServerSetFile, Section, Host, frm.Host)
                DalteTia.FileLib.WriteIniKey(m_strServerSetFile, Section, Port, frm.Port)

                Return frm.Remote
            Else
                ' A cancelled dialog returns Nothing without setting this class's LastError.
                Return Nothing
            End If

        Catch ex As Exception
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = "检测服务器配置出现异常!"
            m_sLastError.DetailMsg = ex
            Return Nothing
        End Try
    End Function


    '从服务器配置信息(ini文件)取出主机名
    ReadOnly Property ServiceName() As String
        Get
            ' Reads the Host entry directly from the ini file, so it returns an empty result until
            ' a host has been saved through the dialog.
            Return GetIniKey(m_strServerSetFile, Section, Host)
        End Get
    End Property

End Class

'--------------------------------------------------------------------------
'管理服务器名称等框中的输入内容
Public Class CboInputManage
    '获取保存的输入值
    Public Shared Function GetInputValues(ByVal strFileName As String) As String()
        Dim StringArray() As String = Nothing
        StringArray = ReadFromFile(strFileName)
        Return StringArray
    End Function

    '保存一个输入值
    Public Shared Function SaveInputValue(ByVal strFileName As String, ByVal strValue As String, _
        ByVal iMaxValues As Integer) As Boolean
        ' An empty value counts as success and leaves the file untouched.
        If String.IsNullOrEmpty(strValue) = True Then Return True
        Dim StringArray() As String = GetInputValues(strFileName)

        '更新保存的输入值
        If StringArray Is Nothing OrElse StringArray.Length = 0 Then
            ' With no stored values the file is written with just this one value.
            Return WriteToFile(strFileName, strValue, False)
        End If

        '判断是否存在
        If Array.IndexOf(StringArray, strValue) >= 0 Then Return True

        '不存在的情况
        Dim intOldLen As Integer = StringArray.Length
        ' When the list is full, the oldest entry at the end is dropped and the new value goes
        ' first. For example, with a maximum of 3, [a,b,c] plus d becomes [d,a,b].
        If intOldLen >= iMaxValues Then
            Dim ColStr As New List(Of String)
            ColStr.AddRange(StringArray)
            ColStr.RemoveAt(ColStr.Count - 1) '删除最后一个
            ColStr.Insert(0, strValue)
            ColStr.TrimExcess() '清空无用空间
            StringArray = ColStr.ToArray
        Else
            '没有达到最大数,扩展一个数
            ReDim Preserve StringArray(intOldLen)
            StringArray(intOldLen) = strValue
        End If


        Return WriteToFile(strFileName, StringArray, False)
    End Function
End Class

Public Class CheckComponent
    '检查Dwg控件
    Shared m_sLastError As YWMessage
    Public Shared Property LastError() As DalteTia.LogModule.YWMessage
        Get
            Return m_sLastError
        End Get
        Set(ByVal Value As DalteTia.LogModule.YWMessage)
            m_sLastError = Value
        End Set
    End Property

    '检查控件是否安装
    Public Shared Function CheckDwgControl(ByVal iHandle As Integer) As Boolean
        Try
            ' The key is opened read-only, and a missing key, a missing Version value, or any
            ' Version other than exactly "2002-811" is treated as not installed.
            Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\Autodesk\Volo View\Installed", False)
                If key Is Nothing OrElse key.GetValue("Version") Is Nothing OrElse _
                        key.GetValue("Version").ToString <> "2002-811" Then
                    If DalteTia.MessageShow.ShowMsg("程序未安装dwg控件，是否现在安装?", MessageShow.MsgStyle.YesNo) = MsgBoxResult.Yes Then
                        '打开dwg控件安装程序
                        DalteTia.FileLib.ViewFileFromPath(iHandle, Application.StartupPath & "\DwgSetup.exe")
                        ' Returns False even after the installer is launched, because the control
                        ' is not usable until installation finishes.
                        Return False
                    Else
                        ' Declining the install records an error that callers can read from
                        ' LastError.
                        m_sLastError.Type = LogModule.消息类型.错误
                        m_sLastError.Message = "没有安装dwg控件,打开附图出错!"
                        m_sLastError.DetailMsg = m_sLastError.Message
                        Return False
                    End If
                End If

                ' This is the only path that returns True: the registry value matched.
                Return True
            End Using
        Catch ex As Exception
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = "验证dwg控件安装出现异常!"
            m_sLastError.DetailMsg = ex
            Return False
        End Try
    End Function
End Class

Public Class Class1

End Class

Public Class FCDisableMaskControl
    Inherits Windows.Forms.Control

    Private WithEvents myTimer As Timer
    Public Sub New()
        myTimer = New Timer
        ' Polls every 100 ms for as long as the control exists; the timer is stopped only in
        ' Dispose.
        myTimer.Interval = 100
        myTimer.Start()
    End Sub
    Private Sub myTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles myTimer.Tick
        Dim myForm As Form = Me.FindForm
        ' Skips the tick while the control is not yet on a form, or when the form or control is
        ' disposed or the form has no window handle yet.
        If myForm Is Nothing OrElse myForm.IsDisposed OrElse _
            Me.IsDisposed OrElse Not myForm.IsHandleCreated Then Exit Sub
        '查询窗口是否有效
        If IsWindowEnabled(myForm.Handle) = False Then
            '不能通过Sendmsg关闭模式输入窗体，所以在父窗体中发送事件设置为有效
            myForm.Enabled = False
        Else
            myForm.Enabled = True
        End If
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Stopping and disposing the timer before the base Dispose keeps ticks from running
        ' against a disposed control.
        If disposing AndAlso myTimer IsNot Nothing Then
            myTimer.Stop()
            myTimer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '查询窗口是否有效
    Declare Function IsWindowEnabled Lib "user32" (ByVal hwnd As Integer) As Integer
End Class
