Namespace SouthCameraScan
''' <summary>
''' Named by 003's scan pages (a using alias); they call no member of it.
''' </summary>
Public Class StatusBarOperate
End Class
End Namespace
