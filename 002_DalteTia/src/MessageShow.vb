''' <summary>
''' The message boxes and log lines every part shows: a text with a style, a YWMessage by its
''' type, an exception; WriteLog puts them in the application log (modOutputLog).
''' </summary>
Public Class MessageShow
    ''' <summary>
    ''' Box styles. The other names are the spellings the callers use for the same box.
    ''' </summary>
    Public Enum MsgStyle
        Information = 0
        Warning = 1
        Critical = 2
        YesNo = 3
        OKCancel = 4
        YesNoCancel = 5
        OKOnly = 6
        Informaiton = Information
        MsgInfomation = Information
        Msg_IconInfo = Information
        info_ = Information
        Infor = Information
        Warn = Warning
        MsgWarning = Warning
        警告 = Warning
        Exclamation = Warning
        Exlamation = Warning
        Err = Critical
        [ERROR] = Critical
        error_ = Critical
        Msg_Error = Critical
        Msg_IconError = Critical
        ErrFormat = Critical
        错误 = Critical
        sYesNo = YesNo
        YES_No = YesNo
        是否键 = YesNo
        QuestionYesNo = YesNo
        Msg_Question = YesNo
        MsgQuery = YesNo
        询问 = YesNo
        是可否 = YesNoCancel
        OK = OKOnly
        None = OKOnly
    End Enum

    Private Shared Function GetBoxStyle(ByVal style As MsgStyle, ByRef strTitle As String) As MsgBoxStyle
        Select Case style
            Case MsgStyle.Warning
                strTitle = "警告"
                Return MsgBoxStyle.Exclamation
            Case MsgStyle.Critical
                strTitle = "错误"
                Return MsgBoxStyle.Critical
            Case MsgStyle.YesNo
                strTitle = "询问"
                Return MsgBoxStyle.YesNo Or MsgBoxStyle.Question
            Case MsgStyle.OKCancel
                strTitle = "询问"
                Return MsgBoxStyle.OkCancel Or MsgBoxStyle.Question
            Case MsgStyle.YesNoCancel
                strTitle = "询问"
                Return MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question
            Case MsgStyle.OKOnly
                strTitle = "提示"
                Return MsgBoxStyle.OkOnly
            Case Else
                strTitle = "提示"
                Return MsgBoxStyle.Information
        End Select
    End Function

    Public Shared Function ShowMsg(ByVal strMsg As String, Optional ByVal style As MsgStyle = MsgStyle.Information) As MsgBoxResult
        Dim strTitle As String = String.Empty
        Dim boxStyle As MsgBoxStyle = GetBoxStyle(style, strTitle)
        Return MsgBox(strMsg, boxStyle, strTitle)
    End Function

    ''' <summary>
    ''' Shows a message by its type: 警告 warns, 错误 and 异常错误 are errors, 选择/删除选择 ask
    ''' yes or no, 提示保存 asks yes/no/cancel, 重试取消 asks retry or cancel; the rest inform.
    ''' </summary>
    Public Shared Function ShowMsg(ByVal sMsg As YWMessage) As MsgBoxResult
        Select Case sMsg.Type
            Case 消息类型.重试取消
                Return MsgBox(sMsg.Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "警告")
            Case 消息类型.警告
                Return ShowMsg(sMsg.Message, MsgStyle.Warning)
            Case 消息类型.错误, 消息类型.异常错误
                Return ShowMsg(sMsg.Message, MsgStyle.Critical)
            Case 消息类型.选择, 消息类型.删除选择
                Return ShowMsg(sMsg.Message, MsgStyle.YesNo)
            Case 消息类型.提示保存
                Return ShowMsg(sMsg.Message, MsgStyle.YesNoCancel)
            Case Else
                Return ShowMsg(sMsg.Message, MsgStyle.Information)
        End Select
    End Function

    ''' <summary>
    ''' Logs the exception in full and shows its message as an error.
    ''' </summary>
    Public Shared Sub ShowExceptionMsg(ByVal ex As Exception, Optional ByVal iLevel As Integer = 0)
        If ex Is Nothing Then Return
        WriteLog(ex.ToString())
        ShowMsg(ex.Message, MsgStyle.Critical)
    End Sub

    ''' <summary>Type names for the log; 消息类型 has aliases, so its own ToString may give any of them.</summary>
    Private Shared ReadOnly m_strTypeNames() As String = {"空", "提示", "警告", "错误", "选择", "其他", "提示保存", "重试取消", "删除选择", "异常错误"}

    ''' <summary>
    ''' Writes one line "[type] message detail" to the application log.
    ''' </summary>
    Public Shared Sub WriteLog(ByVal sMsg As YWMessage)
        Dim iType As Integer = CInt(sMsg.Type)
        Dim strType As String = If(iType >= 0 AndAlso iType < m_strTypeNames.Length, m_strTypeNames(iType), iType.ToString())
        Dim strLine As String = String.Format("[{0}] {1}", strType, sMsg.Message)
        If sMsg.DetailMsg IsNot Nothing AndAlso Not String.Equals(sMsg.DetailMsg.ToString(), sMsg.Message) Then
            strLine &= " " & sMsg.DetailMsg.ToString()
        End If
        WriteLog(strLine)
    End Sub

    Public Shared Sub WriteLog(ByVal strMsg As String)
        modOutputLog.OutputLog(CObj(strMsg))
    End Sub

    Public Shared Sub SaveSuccessMsg()
        ShowMsg("保存成功!", MsgStyle.Information)
    End Sub

    ''' <summary>
    ''' Asks before a delete; True when the user answers Yes.
    ''' </summary>
    Public Shared Function DelQuestion() As Boolean
        Return ShowMsg("确定要删除吗?", MsgStyle.YesNo) = MsgBoxResult.Yes
    End Function
End Class
