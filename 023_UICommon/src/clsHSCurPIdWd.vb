' Hides every visible top-level window owned by the running process and can later show those same
' windows again. HideCurrentProcessWin clears the shared handle list and lets EnumWindows call
' HideCurrentProcessWd once per top-level window; that callback records and hides the windows that
' match. ShowCurrentProcessWin shows exactly the recorded handles again, and IsHided reports which
' of the two public calls ran last. All state is Shared, so one list serves the whole process.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Public Class clsHSCurPIdWd

#Region "API"

    Private Delegate Function EnumWindowsProc(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean

    <DllImport("user32.dll", EntryPoint:="EnumWindows", CharSet:=CharSet.Ansi)>
    Private Shared Function EnumWindows(ByVal hwnd As EnumWindowsProc, ByVal lParam As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId", CharSet:=CharSet.Ansi)>
    Private Shared Function GetWindowThreadProcessId(ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="IsWindowVisible", CharSet:=CharSet.Ansi)>
    Private Shared Function IsWindowVisible(ByVal hwnd As Integer) As Boolean
    End Function

    Private Enum SW_ENUM
        SW_HIDE = 0
        SW_SHOW = 5
    End Enum

    <DllImport("user32.dll", EntryPoint:="ShowWindow", CharSet:=CharSet.Ansi)>
    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As SW_ENUM) As Boolean
    End Function


#End Region

#Region "私有成员"
    Private Shared m_bIsHide As Boolean = False
    Private Shared m_CurrentHideWindowsHwnd() As Integer
    ''' <summary>
    ''' EnumWindows callback: a window counts only if it is visible and its owning process id equals
    ''' the current process id. The array grows by one per match; with two stored handles, ReDim
    ''' Preserve to upper bound 2 gives three slots and the new handle goes to index 2. Returning
    ''' True keeps the enumeration going.
    ''' </summary>
    Private Shared Function HideCurrentProcessWd(ByVal hwnd As Integer, ByVal lParam As Integer) As Boolean
        Dim l_iCurrentProcessID As Integer = System.Diagnostics.Process.GetCurrentProcess().Id
        Dim l_iWindowProcessId As Integer
        If IsWindowVisible(hwnd) Then
            GetWindowThreadProcessId(hwnd, l_iWindowProcessId)
            If l_iCurrentProcessID = l_iWindowProcessId Then
                If m_CurrentHideWindowsHwnd Is Nothing Then
                    ReDim m_CurrentHideWindowsHwnd(0)
                Else
                    ReDim Preserve m_CurrentHideWindowsHwnd(m_CurrentHideWindowsHwnd.Length)
                End If
                m_CurrentHideWindowsHwnd(m_CurrentHideWindowsHwnd.Length - 1) = hwnd
                ShowWindow(hwnd, SW_ENUM.SW_HIDE)
            End If
        End If
        Return True
    End Function

    Private Shared Sub ShowCurrentProcessWd()
        If Not m_CurrentHideWindowsHwnd Is Nothing Then
            For Each hwnd As Integer In m_CurrentHideWindowsHwnd
                ShowWindow(hwnd, SW_ENUM.SW_SHOW)
            Next
        End If
    End Sub
#End Region

#Region "公共方法"

    Public Shared ReadOnly Property IsHided() As Boolean
        Get
            Return m_bIsHide
        End Get

    End Property

    Public Shared Sub HideCurrentProcessWin()
        ' Cleared first so only the windows hidden by this call are shown again later.
        m_CurrentHideWindowsHwnd = Nothing
        EnumWindows(AddressOf HideCurrentProcessWd, 0)
        m_bIsHide = True
    End Sub

    Public Shared Sub ShowCurrentProcessWin()
        ShowCurrentProcessWd()
        m_bIsHide = False
    End Sub
#End Region

End Class
