Imports System.Windows.Forms

''' <summary>
''' Cancelling SelectXlsFile must give Nothing and keep the shared LastFileName. The call blocks
''' this thread, so the timer ticks inside the dialog's message loop, closing the first modal form
''' it finds and stopping itself.
''' </summary>
Public Class SheetProcessTests
    <Fact>
    Public Sub CancelledDialogReturnsNothingAndKeepsTheLastName()
        UICommon.SheetProcess.LastFileName = "C:\上次.xls"
        Using tmr As New Timer() With {.Interval = 500}
            AddHandler tmr.Tick, Sub()
                                     For Each frm As Form In Application.OpenForms
                                         If frm.Modal Then frm.Close() : tmr.Stop() : Exit For
                                     Next
                                 End Sub
            tmr.Start()
            Assert.Null(New UICommon.SheetProcess().SelectXlsFile())
        End Using
        Assert.Equal("C:\上次.xls", UICommon.SheetProcess.LastFileName)
    End Sub
End Class
