' A progress form that runs an export on a second thread as soon as it loads, so OpObject and
' FileName must be set before it is shown. The worker calls the late-bound OpObject and marshals
' the outcome back to the UI thread. FinishExport then sets OK or Abort and closes the form. The
' Closing handler refuses every other close and instead raises IsCancelExp on the same object.
Imports System
Imports System.ComponentModel
Public Class frm导出文件进度

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナーで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private m_object As Object
    Public Property OpObject() As Object
        Get
            Return m_object
        End Get
        Set(ByVal Value As Object)
            m_object = Value
        End Set
    End Property
    Private m_sFilename As String
    Public Property FileName() As String
        Get
            Return m_sFilename
        End Get
        Set(ByVal Value As String)
            m_sFilename = Value
        End Set
    End Property

    Private Sub frm导出文件进度_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The thread is never joined; the form learns of completion only through the Invoke in
        ' tSub.
        Dim ts As New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf tSub))
        ts.Priority = Threading.ThreadPriority.Highest
        ts.Start()
    End Sub

    Private Sub tSub()
        Dim result As Windows.Forms.DialogResult
        ' OpObject is typed Object, so this call is resolved at run time. It receives the progress
        ' bar control itself, and its return value is coerced with CBool.
        If CBool(m_object.Exp2ExcelNoByExcel(Me.m_sFilename, Me.pbFile)) = True Then
            result = Windows.Forms.DialogResult.OK
        Else
            result = Windows.Forms.DialogResult.Abort
        End If
        ' Setting DialogResult and closing must happen on the thread that owns the form. Invoke
        ' runs FinishExport there and blocks the worker until it returns.
        Me.Invoke(New Action(Of Windows.Forms.DialogResult)(AddressOf FinishExport), result)
    End Sub

    Private Sub FinishExport(ByVal result As Windows.Forms.DialogResult)
        Me.DialogResult = result
        Me.Close()
    End Sub

    Private Sub frm导出文件进度_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only OK or Abort, chosen by tSub, lets the form close; any other close raises the cancel
        ' flag and keeps the form open.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK AndAlso Me.DialogResult <> Windows.Forms.DialogResult.Abort Then
            ' The form stays open after a cancel, so even a cancelled export still ends through
            ' tSub and FinishExport.
            m_object.IsCancelExp = True
            e.Cancel = True
        End If
    End Sub
End Class
