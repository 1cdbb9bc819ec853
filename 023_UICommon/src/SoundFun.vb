' Plays a sound file through the Windows winmm PlaySound function. It does nothing when the file
' is not found, and it swallows any exception.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports DalteTia

Public Class SoundFun
    Overloads Declare Auto Function PlaySound Lib "winmm.dll" Alias "PlaySound" _
    (ByVal name As String, _
     ByVal hmod As Integer, _
     ByVal flags As Integer) As Integer

    Public Const SND_SYNC = 0
    Public Const SND_ASYNC = 1
    Public Const SND_FILENAME = &H20000
    Public Const SND_RESOURCE = &H40004

    Public Overloads Shared Sub PlaySound(ByVal strFileName As String)
        Try
            '在需要的地方打上PlaySound (strfilename, 0, 此参数)即可
            '本函数支持的文件WAVE (.WAV) 文件，MIDI （.MID) 文件，AIFF (.AIF )文件，
            If FileLib.IsFileExists(strFileName, FileLib.路径判断条件.绝对路径) Then
                ' SND_FILENAME makes the name a file path, and SND_ASYNC returns before playback
                ' ends.
                PlaySound(strFileName, 0, SND_FILENAME Or SND_ASYNC)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
