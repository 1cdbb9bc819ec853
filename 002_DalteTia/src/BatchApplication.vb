Public Class BatchApplication

    Private Shared m_sLastError As LogModule.YWMessage

    Public Shared ReadOnly Property LastError() As LogModule.YWMessage
        Get
            Return m_sLastError
        End Get
    End Property

    ''' <summary>
    ''' 执行批处理命令
    ''' </summary>
    ''' <param name="strCmd">批处理命令字符本身</param>
    ''' <returns>布尔值，表示操作是否成功</returns>
    Public Shared Function ExeBatCmd(ByVal strCmd As String) As Boolean
        Dim p As New Process
        Dim bOk As Boolean = False
        With p
            With .StartInfo
                .FileName = Environment.GetEnvironmentVariable("ComSpec")
                .WindowStyle = ProcessWindowStyle.Hidden
                .UseShellExecute = False
                .RedirectStandardInput = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .CreateNoWindow = True
            End With
            .Start()
            With .StandardInput
                ' The command is written to the interpreter's redirected input rather than passed
                ' as an argument.
                .WriteLine((strCmd & vbCrLf))
                .WriteLine("exit %ERRORLEVEL%")
                .Close()
            End With
            ' The error output is read alongside, so neither full pipe can stall the command.
            Dim tErr As Threading.Tasks.Task(Of String) = .StandardError.ReadToEndAsync()
            .StandardOutput.ReadToEnd()
            ' Waits for the command to finish before the exit code is read.
            .WaitForExit()
            bOk = (.ExitCode = 0 AndAlso tErr.Result.Trim().Length = 0)
            .Close()
            .Dispose()
        End With

        ' True is returned only when the exit code is zero and nothing was written to the
        ' error output.
        Return bOk
    End Function


    ''' <summary>
    '''  执行文件拷贝批处理命令
    ''' </summary>
    ''' <param name="strArg">拷贝参数，形如 "javanet.ini c:\javanet.ini"</param>
    Public Shared Function Copy(ByVal strArg As String) As Boolean
        ' /Y overwrites the target without prompting. strArg is inserted unchanged.
        Return ExeBatCmd(String.Format("copy {0} /Y", strArg))
    End Function

    ''' <summary>
    ''' 执行文件删除批处理命令
    ''' </summary>
    ''' <param name="strArg">删除参数，形如 "javanet.ini"</param>
    Public Shared Function Del(ByVal strArg As String) As Boolean
        Return ExeBatCmd(String.Format("del {0}", strArg))
    End Function

End Class
