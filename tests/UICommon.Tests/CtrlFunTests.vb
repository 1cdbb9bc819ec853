Imports System.Windows.Forms

''' <summary>
''' ClearControls must empty the panel and dispose each of the four buttons, which the test keeps in
''' its own array to check afterwards.
''' </summary>
Public Class CtrlFunTests
    <Fact>
    Public Sub ClearControlsDisposesEveryLeafControl()
        Using pnl As New Panel()
            Dim buttons As Button() = {New Button(), New Button(), New Button(), New Button()}
            pnl.Controls.AddRange(buttons)
            UICommon.CtrlFun.ClearControls(pnl)
            Assert.Equal(0, pnl.Controls.Count)
            Assert.All(buttons, Sub(b) Assert.True(b.IsDisposed))
        End Using
    End Sub
End Class
