' Lets the user assign single keys to the start, append and replace scan actions. On load, the
' three text boxes are filled from the "自定义快捷键" section through ScanProParam. One shared KeyDown
' handler turns each key press into a key name, and refuses a key that another box in the group
' already holds. The set button writes all three values back before closing, and cancel closes
' without saving.
Imports System.Windows.Forms
Imports DalteTia
Public Class Frm设置快捷键

    Public Sub New()
        InitializeComponent()
    End Sub

    ''初始化界面控件
    Private Sub Beloaded()
        txtKSSM.Text = ScanProParam.GetParamValue("自定义快捷键", ScanProParam.扫描参数.开始扫描快捷键)
        txtZJSM.Text = ScanProParam.GetParamValue("自定义快捷键", ScanProParam.扫描参数.追加扫描快捷键)
        txtTHSM.Text = ScanProParam.GetParamValue("自定义快捷键", ScanProParam.扫描参数.替换扫描快捷键)
    End Sub

    ''设置当前扫描仪快捷键设置
    Private Sub SetShortCut()
        ScanProParam.SetParamValue("自定义快捷键", ScanProParam.扫描参数.开始扫描快捷键, txtKSSM.Text)
        ScanProParam.SetParamValue("自定义快捷键", ScanProParam.扫描参数.追加扫描快捷键, txtZJSM.Text)
        ScanProParam.SetParamValue("自定义快捷键", ScanProParam.扫描参数.替换扫描快捷键, txtTHSM.Text)
    End Sub
    Private Sub txtKSSM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKSSM.KeyDown, txtZJSM.KeyDown, txtTHSM.KeyDown
        Dim objTB As TextBox = sender
        ' Presses made with Alt, Control or Shift held are ignored, so the box keeps its old text
        ' and only unmodified keys can be stored.
        If e.Alt OrElse e.Control OrElse e.Shift Then Exit Sub
        ' Backspace clears the box rather than being recorded as a key name.
        If e.KeyCode = Keys.Back Then
            objTB.Text = String.Empty
        Else
            ' The stored text is the Keys enum name, so pressing F5 gives "F5".
            Dim strText As String = e.KeyCode.ToString
            If strText <> String.Empty Then
                ' Only text boxes inside grpKJJ are checked for duplicates; on a clash the error
                ' is shown and this box stays unchanged.
                For Each c As Control In grpKJJ.Controls
                    If TypeOf c Is TextBox AndAlso c IsNot objTB Then
                        If c.Text = strText Then
                            MessageShow.ShowMsg(String.Format("快捷键[{0}]已经被使用!", strText), MessageShow.MsgStyle.ErrFormat)
                            Exit Sub
                        End If
                    End If
                Next
            End If
            objTB.Text = strText
        End If
    End Sub

    Private Sub btn取消_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn取消.Click
        Me.Close()
    End Sub

    Private Sub Frm设置快捷键_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Beloaded()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn设置_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn设置.Click
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Saving happens before Close, so the values are on disk before the form goes away.
        SetShortCut()
        Me.Close()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Class
