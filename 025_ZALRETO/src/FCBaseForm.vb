''' <summary>
''' Turns the Enter key into a Tab key press so focus moves to the next control. The active control
''' is skipped when it is an HNCombo, a multiline TextBox or a Form. Visual styles are turned on
''' before the designer components are built.
''' </summary>
Public Class FCBaseForm


    Public Sub New()

        ' 必须将此代码置于 InitializeComponent 之前。
        Application.EnableVisualStyles()
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    Private Sub CRootFrm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then   '按回车键
            '解决加上控件按回车后，弹窗口；解决多行控件按回车跳到下行
            If (Not TypeOf (Me.ActiveControl) Is HNCombo) AndAlso (Not (TypeOf (Me.ActiveControl) Is System.Windows.Forms.TextBox AndAlso CType(Me.ActiveControl, TextBox).Multiline)) AndAlso (Not TypeOf (Me.ActiveControl) Is Form) Then
                System.Windows.Forms.SendKeys.Send("{TAB}")    '将按键热值为跳到下一空间
                e.Handled = True
            End If
        End If
    End Sub

End Class
