Imports System.Windows.Forms
Imports DalteTia.LogModule

''' <summary>
''' Keeps the database SID, user and password in an INI file, and uses the two callbacks from the
''' constructor to test and open a connection with them.
''' </summary>
Public Class DataBaseSet
    Private m_sLastError As DalteTia.LogModule.YWMessage
    Private m_pTestFun As TestDBConn      '测试数据库连接的回调函数
    Private m_pGetFun As GetDBAccess    '获取数据库连接对象的回调函数
    ''' <summary>
    ''' Built from the executable's startup folder. Every method here reads and writes this one
    ''' file, under the "DataBase" section.
    ''' </summary>
    Private m_strDataBaseSetFile As String = Application.StartupPath() & "\AppSet\DBSet.ini"

    Const Section As String = "DataBase"
    Const SID As String = "SID"
    Const USER As String = "USER"
    Const PWD As String = "PWD"

    ''' <summary>
    ''' Both callbacks are stored and also handed to the settings form, so the form can test and
    ''' build a connection from the values the user types.
    ''' </summary>
    Sub New(ByVal pTestFun As TestDBConn, ByVal pGetFun As GetDBAccess)
        m_pTestFun = pTestFun
        m_pGetFun = pGetFun
    End Sub

    Public ReadOnly Property LastError() As DalteTia.LogModule.YWMessage
        Get
            Return Me.m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' 获取数据库访问类对象
    ''' </summary>
    ''' <returns>返回一个数据库访问类对象</returns>
    Public Function GetDBAccessObject() As Object
        Try
            Dim strSID As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, SID)
            Dim strUser As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, USER)
            Dim strPwd As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, PWD)
            ' The password is stored DES-encrypted. It is decrypted only when non-empty, so an
            ' unset password stays an empty string.
            If Not String.IsNullOrEmpty(strPwd) Then
                strPwd = DalteTia.SimpleEncrypt.DESDecrypt(strPwd)
            End If
            ' If the saved settings pass the test callback, the get callback supplies the
            ' connection object and no dialog is shown.
            If Me.m_pTestFun(strSID, strUser, strPwd) = True Then
                Return Me.m_pGetFun(strSID, strUser, strPwd)
            Else
                ' Otherwise the settings form opens, filled in with the saved values, so the user
                ' can correct them.
                Using frm As New FrmDataBaseSet
                    frm.Beloaded(strSID, strUser, strPwd, Me.m_pTestFun, Me.m_pGetFun)

                    ' On OK the new values are saved. The password is encrypted first, matching
                    ' the decryption on read, so the next call can use it.
                    If frm.ShowDialog() = DialogResult.OK Then
                        DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, SID, frm.SID)
                        DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, USER, frm.User)
                        strPwd = frm.Pwd
                        If Not String.IsNullOrEmpty(strPwd) Then
                            strPwd = DalteTia.SimpleEncrypt.DESEncrypt(strPwd)
                        End If
                        DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, PWD, strPwd)

                        ' Returns the object the form already built, rather than calling the get
                        ' callback again.
                        Return frm.DBAccessObject
                    Else
                        ' On cancel, LastError is reset to a new YWMessage and Nothing is
                        ' returned, so callers must check for Nothing.
                        Me.m_sLastError = New YWMessage
                        Return Nothing
                    End If
                End Using
            End If
        Catch ex As Exception
            ' An exception while reading, decrypting, testing or showing the dialog goes into
            ' LastError as an error with the exception attached, and Nothing is returned.
            Me.m_sLastError.Type = 消息类型.错误提示
            Me.m_sLastError.Message = "检测数据库配置出现异常!"
            Me.m_sLastError.DetailMsg = ex
            Return Nothing
        End Try
    End Function
    ''' <summary>
    '''  显示数据库配置窗体
    ''' </summary>
    Public Function ShowDBSetForm() As Boolean
        ' Same load-and-save cycle as GetDBAccessObject, but it always shows the form and only
        ' reports whether the user confirmed.
        Dim strSID As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, SID)
        Dim strUser As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, USER)
        Dim strPwd As String = DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, PWD)
        If Not String.IsNullOrEmpty(strPwd) Then
            strPwd = DalteTia.SimpleEncrypt.DESDecrypt(strPwd)
        End If
        Using frm As New FrmDataBaseSet
            frm.Beloaded(strSID, strUser, strPwd, Me.m_pTestFun, Me.m_pGetFun)
            frm.ShowInTaskbar = False
            If frm.ShowDialog() = DialogResult.OK Then
                DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, SID, frm.SID)
                DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, USER, frm.User)
                strPwd = frm.Pwd
                If Not String.IsNullOrEmpty(strPwd) Then
                    strPwd = DalteTia.SimpleEncrypt.DESEncrypt(strPwd)
                End If
                DalteTia.FileLib.WriteIniKey(Me.m_strDataBaseSetFile, Section, PWD, strPwd)

                Return True
            Else
                Return False
            End If
        End Using
    End Function
    ''' <summary>
    ''' 获取SID
    ''' </summary>
    Public ReadOnly Property DBSID() As String
        Get
            ' Read from the INI on every access, so it reflects values saved by either method.
            Return DalteTia.FileLib.GetIniKey(Me.m_strDataBaseSetFile, Section, SID)
        End Get
    End Property
End Class
