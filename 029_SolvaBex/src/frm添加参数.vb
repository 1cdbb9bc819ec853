''' <summary>
''' Collects a parameter in a dialog: btnOK sets the result to OK and closes, and the FormClosing
''' handler then checks the input. It cancels the close with a warning if txtCSM is blank or
''' whitespace, or if no cboLX type is selected. Load preselects the first type, so normally only
''' the text check fires.
''' </summary>
Public Class frm添加参数
    Private Sub frm添加参数_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closes with any other DialogResult skip both checks and close immediately.
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If txtCSM.Text.Trim = String.Empty Then
                DalteTia.MessageShow.ShowMsg("请输入参数!", DalteTia.MessageShow.MsgStyle.Warn)
                ' Cancelling keeps the dialog open so the user can correct the input.
                e.Cancel = True
                Return
            End If
            If cboLX.SelectedIndex = -1 Then
                DalteTia.MessageShow.ShowMsg("请选择参数类型!", DalteTia.MessageShow.MsgStyle.Warn)
                e.Cancel = True
                Return
            End If
        End If
    End Sub

    Private Sub frm添加参数_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cboLX.SelectedIndex = 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
