Imports DalteTia

''' <summary>
''' Database settings dialog of DataBaseSet: SID, user and password; OK tests the connection through the
''' caller's callback and, when it holds, keeps the access object the caller's other callback returns.
''' </summary>
Public Class FrmDataBaseSet
    Inherits FCBaseForm

    ''' <summary>
    ''' m_pTestFun and m_pGetFun stay Nothing until Beloaded sets them. With both Nothing, OK closes
    ''' the dialog with DialogResult.OK and DBAccessObject stays Nothing.
    ''' </summary>
    Private m_pTestFun As TestDBConn
    Private m_pGetFun As GetDBAccess
    ''' <summary>
    ''' Only OKClick sets this field. The caller reads it through DBAccessObject after the dialog
    ''' returns OK.
    ''' </summary>
    Private m_objDBAccess As Object
    Private ReadOnly txtSID As New TextBox With {.Width = 180}
    Private ReadOnly txtUser As New TextBox With {.Width = 180}
    Private ReadOnly txtPwd As New TextBox With {.Width = 180, .UseSystemPasswordChar = True}

    Public Sub New()
        Dim pnl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        pnl.Controls.AddRange(New Control() {New Label With {.Text = "数据库(SID)", .AutoSize = True}, txtSID, _
                                             New Label With {.Text = "用户名", .AutoSize = True}, txtUser, _
                                             New Label With {.Text = "密码", .AutoSize = True}, txtPwd})
        Dim btnOK As New Button With {.Text = "确定"}
        ' Cancel closes the dialog through its own DialogResult. OK has none, so OKClick alone
        ' decides whether the dialog closes.
        Dim btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        bar.Controls.AddRange(New Control() {btnCancel, btnOK})
        AddHandler btnOK.Click, AddressOf OKClick
        Me.Controls.Add(pnl)
        Me.Controls.Add(bar)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Text = "数据库设置"
        Me.Size = New Size(320, 190)
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Call this before showing the dialog. The texts fill the boxes as given, and both callbacks
    ''' are kept for OKClick.
    ''' </summary>
    Public Sub Beloaded(ByVal strSID As String, ByVal strUser As String, ByVal strPwd As String, ByVal pTestFun As TestDBConn, ByVal pGetFun As GetDBAccess)
        txtSID.Text = strSID
        txtUser.Text = strUser
        txtPwd.Text = strPwd
        m_pTestFun = pTestFun
        m_pGetFun = pGetFun
    End Sub

    Public ReadOnly Property SID() As String
        Get
            ' SID and User are trimmed but Pwd is not, so spaces around the password reach both
            ' callbacks unchanged.
            Return txtSID.Text.Trim
        End Get
    End Property

    Public ReadOnly Property User() As String
        Get
            Return txtUser.Text.Trim
        End Get
    End Property

    Public ReadOnly Property Pwd() As String
        Get
            Return txtPwd.Text
        End Get
    End Property

    Public ReadOnly Property DBAccessObject() As Object
        Get
            Return m_objDBAccess
        End Get
    End Property

    Private Sub OKClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' If the test fails, the handler returns before DialogResult is set. The dialog then stays
        ' open, and m_objDBAccess keeps its earlier value. Without a test callback, no test runs.
        If m_pTestFun IsNot Nothing AndAlso Not m_pTestFun(SID, User, Pwd) Then
            MessageShow.ShowMsg("数据库连接失败,请检查设置!", MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        ' The getter's result is stored as returned, even Nothing. Without a getter, the earlier
        ' value stays.
        If m_pGetFun IsNot Nothing Then m_objDBAccess = m_pGetFun(SID, User, Pwd)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
