' Validates user-entered strings against the kinds listed in chkDataType. Two overloaded CheckData
' entry points dispatch to private regex and date checkers. The numeric overload checks digit
' lengths itself and hands every other kind to the general overload. Most failing checkers write a
' message into the shared m_strLastError, which is read through LastError. That field is never
' cleared on success, so it describes only the most recent failure and is shared by all callers.
' Standalone helpers also check ID numbers, money amounts, eight-character dates and start/end
' order.
Imports System.Text.RegularExpressions

Public Class CheckData

#Region "prop"
    Private Shared m_strLastError As String
#End Region

    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    Public Enum chkDataType
        不允许空值 = 0
        整数
        小数
        数字
        中文
        日期
        货币
        IP地址
        身份证号
        电话号码
        E_MAIL
        不允许单引号
        其他
    End Enum
    Public Const STR_EMAIL_REG As String = "^[a-zA-Z0-9_\.]+@[a-zA-Z0-9-]+[\.a-zA-Z]+$"
    Public Const STR_SFZH15_REG As String = "^\d{15}$"
    Public Const STR_SFZH18_REG As String = "^(\d{18}|\d{17}(x|X))$"
    Public Const STR_IP_REG As String = "^\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}$"
    Public Const STR_CHS_REG As String = "^[\u4e00-\u9fa5]+$"
    ''' <summary>
    ''' Per-position multipliers for the first 17 ID digits. CheckSFZJYM takes the weighted sum mod
    ''' 11 as an index into SFZH_VERIFYS, and that entry must equal the 18th character.
    ''' </summary>
    Public Shared SFZH_WEIGHTS() As Integer = New Integer() {7, 9, 10, 5, 8, 4, 2, 1, 6, 3, 7, 9, 10, 5, 8, 4, 2}
    Public Shared SFZH_VERIFYS() As String = New String() {"1", "0", "X", "9", "8", "7", "6", "5", "4", "3", "2"}
    ''' <summary>
    ''' Read only by the length-checking overload. When true, an empty numeric value is accepted and
    ''' replaced with 0 through the ByRef argument.
    ''' </summary>
    Public Shared isAllowNull As Boolean
    ''' <summary>
    ''' Dispatches on valType. Kinds without a checker (货币, 其他, and the numeric kinds, whose length
    ''' rules live in the other overload) return True. 不允许空值 fails only for an empty string, and it
    ''' does so without setting LastError.
    ''' </summary>
    Public Shared Function CheckData(ByRef val As Object, ByVal valType As chkDataType,
                                     Optional ByVal strRegExp As String = "") As Boolean
        Dim lastErrMsg As String = String.Empty
        Dim valstr = val.ToString
        Select Case valType
            Case chkDataType.不允许空值
                If String.IsNullOrEmpty(valstr) Then Return False
            Case chkDataType.身份证号
                Return checkSFZH(valstr)
            Case chkDataType.不允许单引号
                Return checkQuote(valstr)
            Case chkDataType.日期
                Return CheckDate(valstr)
            Case chkDataType.电话号码
                Return CheckDHHM(valstr)
            Case chkDataType.E_MAIL
                Return CheckEMail(valstr)
            Case chkDataType.IP地址
                Return CheckIP(valstr)
            Case chkDataType.中文
                Return CheckCHS(valstr)
            Case chkDataType.货币
            Case chkDataType.其他
            Case Else
                Return True
        End Select

        Return True
    End Function
    ''' <summary>
    ''' zsLen is the exact integer digit count and xsLen the maximum decimal digits. Example with
    ''' zsLen 3 and xsLen 2: "123" passes the first pattern; "123.45" fails it but, as 小数 or 数字,
    ''' matches ^\d{3}\.\d{1,2}$; "12.5" fails, as does any 整数 with a point.
    ''' </summary>
    Public Shared Function CheckData(ByRef val As Object, ByVal valType As chkDataType, ByVal zsLen As Integer, Optional xsLen As Integer = 0) As Boolean
        Dim chkRegStr As String
        Dim valstr As String = val
        Select Case valType
            Case chkDataType.整数, chkDataType.小数, chkDataType.数字
                If valstr = String.Empty Then
                    If isAllowNull Then
                        val = 0 : Return True
                    Else
                        Return False
                    End If
                End If
                ' IsNumeric runs before the regexes, so a sign or exponent that IsNumeric accepts
                ' still fails the digit-only patterns, e.g. "-5".
                If Not IsNumeric(valstr) Then Return False
                chkRegStr = "^\d{" & zsLen & "}$"
                If Not Regex.IsMatch(valstr, chkRegStr) Then

                    Select Case valType
                        Case chkDataType.整数
                            Return False
                        Case chkDataType.数字, chkDataType.小数
                            If xsLen = 0 Then
                                Return False
                            Else
                                chkRegStr = "^\d{" & zsLen & "}\.\d{1," & xsLen & "}$"
                                If Not Regex.IsMatch(valstr, chkRegStr) Then Return False
                                Return True
                            End If
                        Case Else
                            Return False
                    End Select
                Else
                    Return True
                End If
        End Select
        ' Non-numeric kinds fall through to the general overload, and the length arguments are
        ' ignored.
        Return CheckData(val, valType)
    End Function
    Private Shared Function SetDefVal(ByVal val As Object, ByVal valtype As chkDataType) As Object
        Dim obj As Object
        Select Case valtype
            Case chkDataType.整数, chkDataType.小数, chkDataType.数字
                obj = 0
            Case chkDataType.日期
        End Select
        Return obj
    End Function
    ''' <summary>
    ''' Stops at the first row with HasErrors in any table and passes the table name plus RowError
    ''' to OutputLog. Later errors are not reported.
    ''' </summary>
    Public Shared Function CheckData(ByRef dst As DataSet) As Boolean
        For Each dt As DataTable In dst.Tables
            For Each drow As DataRow In dt.Rows
                If drow.HasErrors Then
                    Dim errMeg As String = dt.TableName & "发生错误:" & drow.RowError
                    OutputLog(errMeg, Nothing)
                    Return False
                End If
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' Checks only that the value is non-empty and exactly eight characters long. The content
    ''' itself is not validated here; CheckDate does that.
    ''' </summary>
    Public Shared Function CheckEightDate(ByRef sVal As String) As Boolean
        If sVal = String.Empty Then Return False
        If sVal.Length <> 8 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 15-digit numbers get only a date check. 18-digit numbers, whose last character may be x or
    ''' X, get a date check and a check-character test.
    ''' </summary>
    Private Shared Function checkSFZH(ByVal strSFZH As String) As Boolean
        If Regex.IsMatch(strSFZH, STR_SFZH15_REG) Then Return Check15SFZH(strSFZH)
        If Regex.IsMatch(strSFZH, STR_SFZH18_REG) Then Return Check18SFZH(strSFZH)
        m_strLastError = "身份证号码格式不正确!"
        Return False
    End Function

    Private Shared Function Check15SFZH(ByVal strSFZH As String) As Boolean
        ' The digits at index 6 to 11 form a date with a two-digit year. Prefixing 19 makes it
        ' yyyyMMdd, e.g. 850312 becomes 19850312.
        Dim dateStr = "19" & strSFZH.Substring(6, 6)
        If Not CheckDate(dateStr) Then
            m_strLastError = "身份证日期格式不正确!"
            Return False
        End If
        Return True
    End Function

    Private Shared Function Check18SFZH(ByVal strSFZH As String) As Boolean
        Dim dateStr = strSFZH.Substring(6, 8)
        If Not CheckDate(dateStr) Then
            m_strLastError = "身份证日期格式不正确!"
            Return False
        End If

        Return CheckSFZJYM(strSFZH)
    End Function
    Private Shared Function CheckSFZJYM(ByVal strSFZH As String) As Boolean
        ' Upper-casing lets a lowercase x, which STR_SFZH18_REG allows, compare equal to the X in
        ' SFZH_VERIFYS.
        strSFZH = strSFZH.ToUpper
        Dim yvNum As Integer
        Dim status As Integer
        Dim weighs() As Integer = SFZH_WEIGHTS
        Dim verifys() As String = SFZH_VERIFYS
        status = 0
        For i As Integer = 0 To weighs.Length - 1
            ' CInt cannot fail here because the 18-digit pattern guarantees the first 17
            ' characters are digits.
            status += CInt(strSFZH.Substring(i, 1)) * weighs(i)
        Next
        ' Mod 11 gives 0 to 10, matching the 11 entries of SFZH_VERIFYS. For example, a remainder
        ' of 2 requires the last character to be X.
        yvNum = status Mod 11
        If verifys(yvNum) <> strSFZH.Substring(17, 1) Then
            m_strLastError = "身份证校验码不正确!"
            Return False
        End If
        Return True
    End Function

    Private Shared Function CheckDate(ByVal strValue As String) As Boolean
        Try
            ' Slashed input is parsed with Convert.ToDateTime, which uses the current culture. It
            ' is then normalised to yyyyMMdd so the substring steps below apply.
            If strValue.Contains("/") Then
                Dim outDate As DateTime = Convert.ToDateTime(strValue)
                strValue = outDate.ToString("yyyyMMdd")
            End If
            ' Strings shorter than eight characters, or containing non-digits, throw here and are
            ' caught as a format error. An impossible day such as 20230230 makes the DateTime
            ' constructor throw.
            Dim year As Integer = CInt(strValue.Substring(0, 4))
            Dim mon = CInt(strValue.Substring(4, 2))
            Dim day = CInt(strValue.Substring(6, 2))
            Dim d As New DateTime(year, mon, day)
            If d.Year <> year OrElse d.Month <> mon OrElse d.Day <> day Then
                m_strLastError = "日期格式不正确!"
                Return False
            End If
            Return True
        Catch ex As Exception
            m_strLastError = "日期格式不正确!"
            Return False
        End Try
    End Function

    Private Shared Function CheckEMail(ByVal strValue As String) As Boolean
        If Not Regex.IsMatch(strValue, STR_EMAIL_REG) Then
            m_strLastError = "Email格式不正确!"
            Return False
        End If
        Return True
    End Function

    Private Shared Function CheckIP(ByVal strValue As String) As Boolean
        If Not System.Text.RegularExpressions.Regex.IsMatch(strValue, STR_IP_REG) Then
            m_strLastError = "IP地址格式不正确!"
            Return False
        End If
        Dim strArr() As String = strValue.Split(New Char() {"."c})
        For i As Integer = 0 To strArr.Length - 1
            If CInt(strArr(i)) > 255 Then
                m_strLastError = "IP地址溢出!"
                Return False
            End If
        Next
        Return True
    End Function

    Private Shared Function CheckCHS(ByVal strValue As String) As Boolean
        If Not Regex.IsMatch(strValue, STR_CHS_REG) Then
            m_strLastError = "输入格式不正确,应为汉字!"
            Return False
        End If
        Return True
    End Function

    Private Shared Function checkQuote(ByVal str As String) As Boolean
        Dim REx1 As String
        ' Any single quote anywhere in the string fails. Unlike the other checkers, this one
        ' leaves LastError unchanged.
        REx1 = "\'+"
        If Not Regex.IsMatch(str, REx1) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns a normalised amount string. It returns an empty string when the input is not numeric
    ''' or when, after the CDbl round-trip, it is negative, has more than ten integer digits, or
    ''' uses exponent notation.
    ''' </summary>
    Public Shared Function checkJE(ByVal strXXJE As String) As String
        Dim REx1, REx2, REx3 As String
        REx1 = "^\d{1,10}\.{0,1}\d*$"
        REx2 = "^\d{1,14}$"
        REx3 = "^\d{1,10}\.\d{4,}$"
        If IsNumeric(strXXJE) Then
            ' Round-tripping through Double drops leading zeros and trailing decimal zeros, e.g.
            ' 0012.50 becomes 12.5. The decimal separator follows the current culture.
            strXXJE = CDbl(strXXJE).ToString
            If Regex.IsMatch(strXXJE, REx1) Then
                If Regex.IsMatch(strXXJE, REx2) Then
                    checkJE = strXXJE
                ElseIf Regex.IsMatch(strXXJE, REx3) Then
                    checkJE = Format(CDbl(strXXJE), "0.000")
                Else
                    checkJE = Left(strXXJE, 14)
                End If
            Else
                checkJE = String.Empty
            End If
        Else
            checkJE = String.Empty
        End If
    End Function

    Private Shared Function CheckDHHM(ByVal strValue As String) As Boolean
        ' Accepts an optional 2 to 5 digit area code with a dash, then 7 or 8 digits, then an
        ' optional dash extension, e.g. 010-12345678-123. It also accepts an 11-digit number
        ' starting with 13, 15 or 18.
        Dim RegExp As String = "^((\d{2,5}-){0,1}\d{7,8}(-\d{1,})?|(13\d{9})|(15\d{9})|(18\d{9}))$"
        If Not Regex.IsMatch(strValue, RegExp) Then
            m_strLastError = "电话号码格式不正确!"
            Return False
        End If
        Return True
    End Function
    Public Shared Function CheckStartEnd(ByVal strStart As String, ByVal strEnd As String) As Boolean
        If String.IsNullOrEmpty(strStart) Then
            m_strLastError = "开始日期为空!"
            Return False
        End If
        If String.IsNullOrEmpty(strEnd) Then
            m_strLastError = "结束日期为空!"
            Return False
        End If
        ' The dates are compared as strings, so both must share a fixed-width format such as
        ' yyyyMMdd. 20240105 against 20240110 orders correctly, but 2024-1-5 against 2024-01-10
        ' does not order by date. Equal dates pass.
        If strStart > strEnd Then
            m_strLastError = "开始日期大于结束日期."
            Return False
        End If
        Return True
    End Function
End Class
