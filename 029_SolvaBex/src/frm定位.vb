' Dialog that checks a sheet number typed in TxtSheet against SheetCount, which the caller must
' set before showing it. Closing with OK is cancelled unless the value lies from 1 to SheetCount.
' When it is out of range, a warning is shown, DialogResult is reset to None and TxtSheet regains
' focus. Val gives 0 for non-numeric text, so such input fails the lower bound, and every entry
' fails while SheetCount is still 0.
Partial Class frm定位

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private totalSheet As Integer
    Public Property SheetCount() As Integer
        Get
            Return totalSheet
        End Get
        Set(ByVal Value As Integer)
            totalSheet = Value
        End Set
    End Property

    Private Sub frm定位_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If Val(Me.TxtSheet.Text) < 1 Or Val(Me.TxtSheet.Text) > totalSheet Then
                MessageBox.Show("页表号不在允许范围内", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                TxtSheet.Focus()
            Else
                e.Cancel = False
            End If
        End If

    End Sub
End Class
