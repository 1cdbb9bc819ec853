' A dialog that reads a name and an executable path from two text boxes and closes with OK only
' when both pass validation. Callers read the trimmed values back through AppName and AppPath. The
' browse button fills the path box, and the confirm button runs the checks.
Imports System.Windows.Forms
Imports DalteTia
Imports UICommon.LocalSel
Public Class Frm快捷方式

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private m_strAppName As String
    Private m_strAppPath As String
    Public ReadOnly Property AppName() As String
        Get
            Return Me.m_strAppName
        End Get
    End Property
    Public ReadOnly Property AppPath() As String
        Get
            Return Me.m_strAppPath
        End Get
    End Property

    ''' <summary>
    ''' The trimmed values are stored before any check, so AppName and AppPath hold the last attempt
    ''' even when validation fails. Setting DialogResult to OK is what closes a modal dialog. Each
    ''' failure only shows an error and leaves the dialog open.
    ''' </summary>
    Private Sub SetValue()
        m_strAppName = txtKJFSM.Text.Trim
        m_strAppPath = txtYXLJ.Text.Trim

        If m_strAppName = String.Empty Then
            MessageShow.ShowMsg("快捷方式名为空!", MessageShow.MsgStyle.Err)
        ElseIf m_strAppPath = String.Empty Then
            MessageShow.ShowMsg("运行路径为空!", MessageShow.MsgStyle.Err)
        ElseIf Not FileLib.IsFileExists(Me.m_strAppPath, FileLib.路径判断条件.默认) Then
            MessageShow.ShowMsg(String.Format("运行路径[{0}]不存在!", m_strAppPath), MessageShow.MsgStyle.Err)
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btn浏览_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn浏览.Click
        ' The selection replaces any typed path and is trimmed and validated only when confirm is
        ' pressed.
        Me.txtYXLJ.Text = SelectFile(文件类型.可执行文件, "")
    End Sub

    Private Sub btn确定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn确定.Click
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        SetValue()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub btn关闭_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn关闭.Click
        ' Closing a modal dialog this way yields Cancel, which tells the caller nothing was
        ' chosen.
        Me.Close()
    End Sub
End Class
