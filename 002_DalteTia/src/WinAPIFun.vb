''' <summary>
''' The user32/gdi32 calls the WinForms helpers make (Windows only; handles as Integer, as the
''' callers hold them).
''' </summary>
Public Class WinAPIFun
    ''' <summary>
    ''' ShowWindow's result tells whether the window was visible before the call, not whether the
    ''' call succeeded.
    ''' </summary>
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Public Declare Function SetActiveWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Rectangle receives the Win32 RECT fields in order, so Width and Height hold the right and
    ''' bottom edges.
    ''' </summary>
    Public Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As Rectangle) As Integer
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function CreateCompatibleDC Lib "gdi32" (ByVal hdc As Integer) As Integer
    Public Declare Function CreateCompatibleBitmap Lib "gdi32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    ''' <summary>
    ''' BitBlt draws into a compatible bitmap only after the bitmap is selected into the memory DC
    ''' here.
    ''' </summary>
    Public Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Public Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, _
        ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
End Class
