' Searches a control's children, descending into Form, GroupBox and Panel containers, for the
' first child implementing IControlFind.
Imports System.Windows.Forms
Public Class ControlFindFun
    Public Shared Function GetControlFindControl(ByRef ctl As Control) As Control
        Dim cc As Control
        For Each cc In ctl.Controls
            If TypeOf cc Is IControlFind Then
                Return cc
            ElseIf TypeOf cc Is Form OrElse TypeOf cc Is GroupBox OrElse TypeOf cc Is Panel Then
                ' The nested result is returned as is, so siblings after the first container are
                ' never checked.
                Return GetControlFindControl(cc)
            End If
        Next
        Return Nothing
    End Function
End Class
