' Dialog offering three radio-button choices. RadFile enables the path box TxtAdd and the browse
' button ButOpen, while RadClean and RadCur disable both. ButOpen fills TxtAdd with the path
' returned by UICommon.LocalSel.SelectFile, limited to *.cll files. Any path typed in TxtAdd is
' never checked here.
Partial Class frm插入表页

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RadClean_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadClean.CheckedChanged
        Me.TxtAdd.Enabled = False
        Me.ButOpen.Enabled = False
    End Sub

    Private Sub RadCur_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadCur.CheckedChanged
        Me.ButOpen.Enabled = False
        Me.TxtAdd.Enabled = False
    End Sub

    Private Sub RadFile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadFile.CheckedChanged
        Me.TxtAdd.Enabled = True
        Me.ButOpen.Enabled = True
    End Sub

    Private Sub ButOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButOpen.Click
        Me.TxtAdd.Text = UICommon.LocalSel.SelectFile("华表文件(*.cll)", "*.cll", "")
    End Sub

End Class
