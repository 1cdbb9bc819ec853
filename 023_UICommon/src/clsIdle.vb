' Converts the time of the system's last user input, reported as a tick count, into a wall-clock
' time.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Public Class clsIdle

    Private Structure LASTINPUTINFO
        Public cbSize As Int32
        Public dwTime As Int32
    End Structure

    Private Shared lii As LASTINPUTINFO

    <DllImport("kernel32.dll", EntryPoint:="GetTickCount", CharSet:=CharSet.Ansi)>
    Private Shared Function GetTickCount() As Int32
    End Function

    <DllImport("user32.dll", EntryPoint:="GetLastInputInfo", CharSet:=CharSet.Ansi)>
    Private Shared Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
    End Function

    Public Shared Function GetLastActionTime() As Date

        ' cbSize must hold the structure size before the call. The tick difference is the negative
        ' elapsed milliseconds: last input at tick 10000 with the current tick at 15000 gives Now
        ' minus 5 seconds.
        lii.cbSize = Len(lii)
        GetLastInputInfo(lii)
        Return Now.AddMilliseconds(lii.dwTime - GetTickCount)

    End Function


End Class
