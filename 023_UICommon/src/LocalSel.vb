' Wraps the WinForms open, save, folder and colour dialogs as shared functions that return a path,
' a list of paths or a colour value. Each function builds and configures a dialog, shows it
' modally, reads the result and disposes it before returning. File filters are built as
' "description|pattern" pairs, either from the 文件类型 enum or from caller-supplied text. Several
' functions fall back to a caller default when the result is empty or no longer exists. Only the
' enum overload of SelectFile reads and writes the shared m_strLastDirectory.
Imports System.Runtime.InteropServices
Imports DalteTia

''' <summary>
''' 本地选择器
''' </summary>
''' <remarks></remarks>
Public Class LocalSel
#Region "定义"
    Public Enum 对话框类型
        打开
        保存
    End Enum

    ''' <summary>
    ''' 文件类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum 文件类型
        空
        应用程序
        日志文件
        其他文件
        TIF文件
        图片
        声音
        Excel文件
        XML文件
        文本文件
        SQL脚本文件
        可执行文件 = 应用程序
        XML = XML文件
    End Enum

    ''' <summary>
    ''' 为了使上下文的操作保持一致需要记住上一次打开的文件的目录
    ''' 防止每次打开都是C:盘根目录
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared m_strLastDirectory As String
#End Region


    ''' <summary>
    ''' Returns an empty string on Cancel. Otherwise it returns the chosen path, or strDefFileName
    ''' when the dialog gave nothing usable. An existing absolute default is preselected; otherwise
    ''' the dialog opens in the remembered last directory.
    ''' </summary>
    Public Shared Function SelectFile(ByVal iWJLX As 文件类型, ByVal strDefFileName As String) As String
        Dim filt As String
        Dim FileDialog As New OpenFileDialog
        With FileDialog
            .Title = "请选择文件"
            .Multiselect = False
            .InitialDirectory = Application.StartupPath '设置默认目录
            .RestoreDirectory = True '默认不还原，在桌面出现，一个一个的打开文件不妥
            If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.绝对路径) Then
                .FileName = strDefFileName
            Else
                ' This overrides the startup path set above, so the startup path only stays in
                ' effect when a default file is preselected.
                .InitialDirectory = m_strLastDirectory
            End If

            Select Case iWJLX
                Case 文件类型.应用程序
                    filt = "应用程序 (*.exe)|*.exe|所有文件(*.*)|*.*"
                Case 文件类型.日志文件
                    filt = "日志文件(*.log;*.txt)|*.log;*.txt|所有文件(*.*)|*.*"
                Case 文件类型.图片
                    filt = "图片(*.jpg;*.gif;*.png)|*.jpg;*.gif;*.png|所有文件(*.*)|*.*"
                Case 文件类型.声音
                    filt = "声音 (*.wav;*.mid)|*.wav;*.mid|所有文件(*.*)|*.*"
                Case 文件类型.Excel文件
                    filt = "Excel文件 (*.xls)|*.xls|所有文件(*.*)|*.*"
                Case 文件类型.XML文件
                    filt = "XML文件 (*.xml)|*.xml|所有文件(*.*)|*.*"
                Case 文件类型.文本文件
                    filt = "文本文件 (*.txt)|*.txt|所有文件(*.*)|*.*"
                Case 文件类型.SQL脚本文件
                    filt = "SQL脚本文件 (*.sql)|*.sql|所有文件(*.*)|*.*"
                ' 空, 其他文件 and TIF文件 reach this branch, because this overload has no filter of its
                ' own for them.
                Case Else
                    filt = "所有文件(*.*)|*.*"
            End Select

            .Filter = filt
            Dim r As DialogResult
            r = .ShowDialog()
            ' Only Cancel is treated as "no choice"; any other result goes on to read FileName.
            If r = Windows.Forms.DialogResult.Cancel Then
                .Dispose()
                Return String.Empty
            Else
                SelectFile = .FileName
                .Dispose()

                ' For example, if the user types a name that does not exist, the caller's default
                ' comes back instead.
                If SelectFile = String.Empty OrElse Not IO.File.Exists(SelectFile) Then
                    SelectFile = strDefFileName
                End If
                ' 取得当前目录名，供下一次保持一致
                m_strLastDirectory = IO.Path.GetDirectoryName(SelectFile)
            End If
        End With
    End Function

    ''' <summary>
    ''' Uses a caller-supplied filter and never touches m_strLastDirectory. The dialog result is not
    ''' inspected, so after Cancel the value comes from whatever FileName holds, with strDefFileName
    ''' as the fallback when that is empty or missing.
    ''' </summary>
    Public Shared Function SelectFile(ByVal strWJBT As String, ByVal strWJLX As String, Optional ByVal strDefFileName As String = "") As String
        Dim filt As String
        Dim FileDialog As New OpenFileDialog
        With FileDialog
            .Title = "请选择文件"
            .Multiselect = False
            .InitialDirectory = Application.StartupPath '设置默认目录
            .RestoreDirectory = True '默认不还原，在桌面出现，一个一个的打开文件不妥
            If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.绝对路径) Then
                .FileName = strDefFileName
            Else
            End If
            ' For example, strWJBT "Excel文件" and strWJLX "*.xls" give
            ' "Excel文件(*.xls)|*.xls|所有文件(*.*)|*.*".
            filt = strWJBT & "(" & strWJLX & ")|" & strWJLX & "|所有文件(*.*)|*.*"
            .Filter = filt
            .ShowDialog()
            SelectFile = .FileName
            .Dispose()

            If SelectFile = String.Empty OrElse Not IO.File.Exists(SelectFile) Then
                SelectFile = strDefFileName
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns an empty string unless the user confirms with OK. No existence check is made,
    ''' because a save target may not exist yet.
    ''' </summary>
    Public Shared Function SaveFile(ByVal strWJBT As String, ByVal strWJLX As String) As String
        Dim filt As String
        Dim SaveFileDialog As New SaveFileDialog
        With SaveFileDialog
            .Title = "保存文件为"
            .InitialDirectory = Application.StartupPath '设置默认目录
            .RestoreDirectory = True '默认不还原，在桌面出现，一个一个的打开文件不妥
            filt = strWJBT & "(" & strWJLX & ")|" & strWJLX & "|所有文件(*.*)|*.*"
            .Filter = filt
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                .Dispose()
                Return String.Empty
            End If
            SaveFile = .FileName
            .Dispose()
        End With
    End Function

    ''' <summary>
    ''' Multi-select variant with a smaller filter table. Its 应用程序 and TIF文件 filters offer no "all
    ''' files" entry, so only those extensions can be picked.
    ''' </summary>
    Public Shared Function SelectFiles(ByVal iWJLX As 文件类型, ByVal strDefFileName As String) As String()
        Dim filt As String
        Dim SelectFileDialog As New OpenFileDialog
        With SelectFileDialog
            .Title = "请选择文件"
            .Multiselect = True
            .InitialDirectory = Application.StartupPath '设置默认目录
            .RestoreDirectory = True '默认不还原，在桌面出现，一个一个的打开文件不妥
            If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.绝对路径) Then
                .FileName = strDefFileName
            Else
                If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.任意) Then

                End If
            End If
            Select Case iWJLX
                Case 文件类型.应用程序
                    filt = "应用程序 (*.exe)|*.exe"
                Case 文件类型.日志文件
                    filt = "日志文件(*.log;*.txt)|*.log;*.txt|所有文件(*.*)|*.*"
                Case 文件类型.TIF文件
                    filt = "TIF文件(*.tif)|*.tif"
                Case Else
                    filt = "所有文件(*.*)|*.*"
            End Select
            .Filter = filt
            ' The dialog result is ignored; the returned array is whatever FileNames holds
            ' afterwards.
            Call .ShowDialog()
            SelectFiles = .FileNames
            .Dispose()
            ' Sorting happens in place on the returned array, so the order follows the default
            ' string comparison and not the order in which the user clicked.
            Array.Sort(SelectFiles)
        End With
    End Function

    ''' <summary>
    ''' Same as the enum overload above, but with a filter built from the caller's description and
    ''' pattern, as in the single-file version.
    ''' </summary>
    Public Shared Function SelectFiles(ByVal strWJBT As String, ByVal strWJLX As String, ByVal strDefFileName As String) As String()
        Dim filt As String
        Dim SelectFileDialog As New OpenFileDialog
        With SelectFileDialog
            .Title = "请选择文件"
            .Multiselect = True
            .InitialDirectory = Application.StartupPath '设置默认目录
            .RestoreDirectory = True '默认不还原，在桌面出现，一个一个的打开文件不妥
            If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.绝对路径) Then
                .FileName = strDefFileName
            Else
                If FileLib.IsFileExists(strDefFileName, FileLib.路径判断条件.任意) Then

                End If
            End If
            filt = strWJBT & "(" & strWJLX & ")|" & strWJLX & "|所有文件(*.*)|*.*"
            .Filter = filt
            Call .ShowDialog()
            SelectFiles = .FileNames
            .Dispose()
            Array.Sort(SelectFiles)
        End With
    End Function

    ''' <summary>
    ''' The dialog starts at strDefDir and its result is not inspected. strDefDir comes back
    ''' whenever the selected path is empty or does not exist as a directory.
    ''' </summary>
    Public Shared Function SelectDirectory(ByVal strDefDir As String) As String
        Dim DirectoryDialog As New FolderBrowserDialog
        With DirectoryDialog
            .Description = "请选择路径"
            .SelectedPath = strDefDir
            .ShowNewFolderButton = True
            .ShowDialog()
            SelectDirectory = .SelectedPath
            .Dispose()
            If SelectDirectory = String.Empty OrElse Not IO.Directory.Exists(SelectDirectory) Then
                SelectDirectory = strDefDir
            End If
        End With
    End Function

    ''' <summary>
    ''' Converts the integer to a Color for the dialog and back with CommonFun. Any result other
    ''' than OK returns the input value unchanged.
    ''' </summary>
    Public Shared Function SelectColor(ByVal iRgb As Integer) As Integer
        Dim newColorDialog As New ColorDialog
        With newColorDialog
            .Color = CommonFun.GetColorFromRGB(iRgb)
        End With
        If newColorDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SelectColor = CommonFun.GetColorRGB(newColorDialog.Color)
        Else
            SelectColor = iRgb
        End If
        newColorDialog.Dispose()
    End Function
End Class
