' Shared helpers for converting strings, objects and dates, spelling money amounts and small
' numbers in Chinese, reading fields from ID numbers, running an external archiver, and building
' date ranges, colors and images. Every member is Shared, so callers use the class without an
' instance. The only state is m_strLastError, which RarExe sets when the archiver executable is
' missing and LastError exposes. The compress and extract overloads only build quoted argument
' strings and pass them to RarExe, which starts the process and blocks until it exits. Several
' converters return DBNull.Value, 0, an empty string or the current time instead of throwing.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Drawing


Public Class CommonFun

    Private Const ModuleName As String = "CommonFun"
    ''' <summary>
    ''' Shared by every caller in the process, so a later failure overwrites an earlier message; in
    ''' the shown code only RarExe assigns it.
    ''' </summary>
    Private Shared m_strLastError As String
    ''' <summary>
    ''' 获取最后一个错误
    ''' </summary>
    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
#Region " 通用函数 "

    ''' <summary>
    ''' The Dispose call is late-bound, so any object with a dispose method works. Because obj is
    ''' ByRef, the caller's own variable is set to Nothing afterwards.
    ''' </summary>
    Public Shared Sub ClearObj(ByRef obj As Object)
        If Not (obj Is Nothing) Then
            obj.dispose()
            obj = Nothing
        End If
    End Sub


#End Region


#Region " 转换函数 "

    Public Enum 转换格式
        其他 = 0
    End Enum

    ''' <summary>
    ''' 转换成日期
    ''' </summary>
    ''' <param name="Str1">yyyy-MM-dd或者 yyyy-MM或者是yyyy</param>
    ''' <returns>2004/1/1 or dbnull</returns>
    Public Shared Function Str2Date(ByRef Str1 As String) As Object
        Try
            If Str1 = String.Empty Then Return DBNull.Value
            'YYYY  year 

            'yyyyMMdd

            If Regex.IsMatch(Str1, "^\d+$") Then
                Str1 = Left(Str1, 8)
                Select Case Str1.Length
                    Case 0
                        Return DBNull.Value
                    Case 4 '年
                        Str1 = Str1 + "0101"
                    Case 6 '月
                        Str1 = Str1 + "01"
                End Select
                Dim sb As New StringBuilder(Str1)
                sb.Insert(4, "/"c)

                sb.Insert(7, "/"c)

                Return DateTime.Parse(sb.ToString)
            End If
            ' Dashed input must have a 2- or 4-digit year and 1- or 2-digit month and day, such as
            ' "2004-3-5". Any other shape returns DBNull.Value without logging.
            If Regex.IsMatch(Str1, "^(\d{2}|\d{4})-\d{1,2}-\d{1,2}$") Then
                Return DateTime.Parse(Str1)
            End If

            Return DBNull.Value
        Catch ex As Exception
            Call OutputLog(ModuleName, ex)
            Return DBNull.Value
        End Try

    End Function
    '将object转换成date
    Public Shared Function Obj2Date(ByRef obj As Object) As Object
        If IsDate(obj) Then
            Return obj
        Else
            ' A value that is not a date becomes the current date and time, not DBNull.
            Return Now
        End If
    End Function

    ''' <summary>
    ''' 转换成yyyyMMdd的字符串形式
    ''' </summary>
    Public Shared Function Date2Str(ByVal Date1 As Object) As String
        If IsDBNull(Date1) Then Return String.Empty
        With Date1
            ' The members are read late-bound, so any date-like object works. For 5 Jan 2004 the
            ' result is "20040105".
            Return .Year.ToString + (.Month.ToString.PadLeft(2, "0"c)) + (.Day.ToString.PadLeft(2, "0"c))
        End With
    End Function

    Public Shared Function Date2Str(ByVal date1 As Date, ByVal enum1 As 转换格式) As Object
        If IsDBNull(date1) Then Return String.Empty
        Try
            Select Case enum1
                Case 转换格式.其他

            End Select
        Catch ex As Exception
            Call OutputLog(ex)
            Return String.Empty
        End Try
    End Function
    Public Shared Function Date2Str(ByVal date1 As Date, ByVal strFormat As String) As String
        Try
            Return date1.ToString(strFormat)
        Catch ex As Exception
            Call OutputLog(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' str1 is ByRef, so the caller's string is trimmed, and it is cleared when not numeric. A
    ''' numeric input is returned as the trimmed string, not as a number.
    ''' </summary>
    Public Shared Function Str2Number(ByRef str1 As String) As Object
        str1 = Trim(str1)
        If str1 = String.Empty Then
            Return DBNull.Value
        ElseIf Not IsNumeric(str1) Then
            str1 = String.Empty
            Return DBNull.Value
        Else
            Return str1
        End If
    End Function

    ''' <summary>
    ''' 转换Object到number,如果不能转换,返回0
    ''' </summary>
    Public Shared Function Obj2Number(ByRef obj As Object) As Object
        If IsNumeric(obj) Then
            Return obj
        Else
            Try
                ' Reached only when IsNumeric is false; if CInt also throws, the result is 0.
                Return CInt(obj)
            Catch ex As Exception
                Return 0
            End Try
        End If
    End Function
    Public Shared Function Obj2Dbl(ByRef obj As Object) As Double
        If IsNumeric(obj) Then
            Return CDbl(obj)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns three strings: birth date digits, sex, and region. A 15-digit number gets "19"
    ''' prefixed to characters 7–12; an 18-digit number uses characters 7–14. Sex comes from the
    ''' parity of the 15th or 17th character: odd gives 男, even gives 女. For any other length the
    ''' date and sex are empty and the region slot stays Nothing.
    ''' </summary>
    Public Shared Function GetInfoFromSFZ(ByVal strSFZH As String, ByVal dsSFZBMDQ As DataSet) As String()
        Dim strInfo(2) As String
        Dim iSex As Integer
        Select Case strSFZH.Length
            Case 15
                strInfo(0) = "19" + Mid(strSFZH, 7, 6)

                iSex = CDbl(Mid(strSFZH, 15, 1)) Mod 2
            Case 18
                strInfo(0) = Mid(strSFZH, 7, 8)

                iSex = CDbl(Mid(strSFZH, 17, 1)) Mod 2
            Case Else
                strInfo(0) = String.Empty
                iSex = -1
        End Select

        Select Case iSex
            Case 0
                strInfo(1) = "女"
            Case 1
                strInfo(1) = "男"
            Case Else
                strInfo(1) = String.Empty

        End Select
        If iSex <> -1 AndAlso Not dsSFZBMDQ Is Nothing Then
            Dim strFilter As String
            Dim drs() As System.Data.DataRow
            ' The region is looked up by the first six characters in column BM of the first table,
            ' with quotes doubled for the filter syntax; column DQ of the first match is returned.
            strFilter = String.Format("BM = '{0}'", strSFZH.Substring(0, 6).Replace("'", "''"))
            drs = dsSFZBMDQ.Tables(0).Select(strFilter)
            If drs.Length > 0 Then
                strInfo(2) = drs(0).Item("DQ").ToString
            Else
                strInfo(2) = String.Empty
            End If
        End If
        Return strInfo
    End Function

    ''' <summary>
    ''' Amounts are rounded to 2 decimals and scaled by 100, and the digits are reversed. Position j
    ''' then counts from the least significant digit, and j picks the unit from "分角元拾佰仟…". Example:
    ''' "1234.5" gives 123450, reversed "054321", and the result is 壹仟贰佰叁拾肆元伍角整. A zero amount
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function ChineseFormat(ByVal strXXJE As String) As String
        strXXJE = CheckData.checkJE(strXXJE)
        Dim j As Integer, c As String
        If strXXJE = String.Empty Then strXXJE = 0
        c = Format(CDbl(strXXJE), "0.00")
        If CDbl(c) = 0 Then Return String.Empty
        c = (CDbl(c) * 100).ToString
        Dim y As Integer, iRmbDx As String = ""
        Dim strNum As String
        c = StrReverse(c)
        y = Len(c)
        For j = y To 1 Step -1
            strNum = Mid(c, j, 1)
            If strNum = "0" Then
                Select Case j
                    Case 1
                        ' A zero 分 digit ends the loop, so no 零分 is written.
                        Exit For
                    Case 3
                        ' The 元 and 亿 unit words are written even when that digit is zero, and 万
                        ' when its group is not all zeros (else 零 before a nonzero 仟), so the
                        ' scale stays readable.
                        iRmbDx = iRmbDx + "元"
                    Case 7
                        If Val(Mid(c, 8, 3)) <> 0 Then
                            iRmbDx = iRmbDx + "万"
                        ElseIf Mid(c, 6, 1) <> "0" Then
                            iRmbDx = iRmbDx + "零"
                        End If
                    Case 11
                        iRmbDx = iRmbDx + "亿"
                    Case Else
                        ' A zero in other positions writes 零 only when the next lower digit is
                        ' nonzero, so a run of zeros collapses to one 零: 1005 gives 壹仟零伍元整.
                        If Not Mid(c, j - 1, 1) = "0" Then iRmbDx = iRmbDx + "零"
                End Select
            Else
                iRmbDx = iRmbDx + Mid("零壹贰叁肆伍陆柒捌玖", Val(strNum) + 1, 1) + Mid("分角元拾佰仟万拾佰仟亿拾佰仟万", j, 1)
            End If
        Next

        Return iRmbDx + "整"
    End Function

    Public Shared Function GetBoolean(ByVal s As Char) As Boolean
        Try
            ' Any character other than '0' counts as True, so both '1' and 'Y' do.
            Return s <> "0"c
        Catch ex As Exception
            Call OutputLog(ex)
            Return True
        End Try
    End Function
    Public Shared Function GetBoolean(ByVal iVal As Integer) As Boolean
        Try
            Return (iVal <> 0)
        Catch ex As Exception
            Call OutputLog(ex)
            Return True
        End Try
    End Function


#End Region

#Region " 错误处理 "


    ''' <summary>
    ''' Lets callers raise an FCException of a given message type in one call.
    ''' </summary>
    Public Shared Sub ThrowFCException(ByVal iMsgtype As FCException.消息类型, ByVal strMsg As String)
        Throw New FCException(iMsgtype, strMsg)
    End Sub

#End Region

    ''' <summary>
    ''' 把Num转换为数字(百，十，个位)
    ''' </summary>
    ''' <remarks>转换结果数字在0-999之间所以只考虑百，十，个位</remarks>
    Public Shared Function CHSLong(ByVal OldStr As String) As String
        Dim ValueTmp As Integer
        Dim Value(10) As String
        Value(0) = "零"
        Value(1) = "一"
        Value(2) = "二"
        Value(3) = "三"
        Value(4) = "四"
        Value(5) = "五"
        Value(6) = "六"
        Value(7) = "七"
        Value(8) = "八"
        Value(9) = "九"
        Value(10) = "十"
        Dim returnStr As New StringBuilder
        ' Non-numeric input makes CInt throw, and the exception is not caught here.
        ValueTmp = CInt(OldStr)
        '功能：传入的数字转化为汉字(处理1-999的数字)
        If ValueTmp > 10 Then
            '10-999
            Dim i As Integer
            ' Only values above 10 are split into hundreds, tens and units, so 15 gives 十五 and 25 gives 二十五.
            ' A value of 10 uses Value(10).
            i = (ValueTmp \ 10) Mod 10 '十位数
            ' For example, 105 gives 一百零五, since a zero tens digit with a nonzero unit adds 零. 110
            ' gives 一百一十, because the bare 十 form applies only below 100.
            If ValueTmp >= 100 Then
                returnStr.Append(Value(ValueTmp \ 100) + "百")
                If i = 0 AndAlso ValueTmp Mod 10 > 0 Then returnStr.Append("零")
            End If
            If i = 1 AndAlso ValueTmp < 100 Then '是否'10-19'
                returnStr.Append("十")
            ElseIf i > 0 Then
                returnStr.Append(Value(i) + "十")
            End If
            i = ValueTmp Mod 10 '个位数
            If i > 0 Then '如果i=0，则不处理
                returnStr.Append(Value(i))
            End If
        Else
            returnStr.Append(Value(ValueTmp))
        End If
        Return returnStr.ToString()
    End Function
#Region " 压缩 "
    ''' <summary>
    ''' Blocks the calling thread, polling every 500 ms until the process exits. The exit code is
    ''' not read, so True means only that the program was found and ran.
    ''' </summary>
    Private Shared Function RarExe(ByVal strRarExe As String, ByVal strArgs As String) As Boolean
        Dim iProcess As New Process
        If Not FileLib.IsFileExists(strRarExe, FileLib.路径判断条件.文件名) Then
            m_strLastError = "找不到解压缩程序!"
            Return False
        End If
        With iProcess.StartInfo
            .FileName = strRarExe
            .Arguments = strArgs
            .WindowStyle = ProcessWindowStyle.Hidden
        End With
        With iProcess
            .EnableRaisingEvents = True
            .Start()
            Do While Not .HasExited
                Call Threading.Thread.Sleep(500)
            Loop
            .Dispose()
        End With
        Return True
    End Function
    ''' <summary>
    ''' 压缩整个文件夹
    ''' </summary>
    ''' <param name="strRarExe">压缩执行程序带路径</param>
    ''' <param name="strSrcFileName">被压缩的源文件夹完全路径名称</param>
    ''' <param name="strCompressFileName">保存的文件包含全路径的名称</param>
    Public Shared Function CompressFile(ByVal strRarExe As String, ByVal strSrcFileName As String, ByVal strCompressFileName As String) As Boolean

        ' The trailing backslash is removed and both paths are wrapped in quotes, so paths
        ' containing spaces stay single arguments.
        If strSrcFileName.EndsWith("\") Then strSrcFileName = strSrcFileName.Substring(0, strSrcFileName.Length - 1)

        strSrcFileName = String.Format("""{0}""", strSrcFileName)

        strCompressFileName = String.Format("""{0}""", strCompressFileName)

        ' This overload uses a built-in password; the next overload takes the password from the
        ' caller.
        Dim strArgs As String = String.Format("a -r -ep1 -o+ -df -pdaltetia {0} {1}", strCompressFileName, strSrcFileName)

        Return RarExe(strRarExe, strArgs)

    End Function
    ''' <summary>
    ''' 压缩整个文件夹
    ''' </summary>
    ''' <param name="strRarExe">压缩执行程序带路径</param>
    ''' <param name="strSrcFileName">被压缩的源文件夹完全路径名称</param>
    ''' <param name="strCompressFileName">保存的文件包含全路径的名称</param>
    ''' <param name="strPwd">密码</param>
    Public Shared Function CompressFile(ByVal strRarExe As String, ByVal strSrcFileName As String, ByVal strCompressFileName As String, ByVal strPwd As String) As Boolean

        If strSrcFileName.EndsWith("\") Then strSrcFileName = strSrcFileName.Substring(0, strSrcFileName.Length - 1)

        strSrcFileName = String.Format("""{0}""", strSrcFileName)

        strCompressFileName = String.Format("""{0}""", strCompressFileName)

        Dim strArgs As String = String.Format("a -r -ep1 -o+ -df -p{2} {0} {1}", strCompressFileName, strSrcFileName, strPwd)

        Return RarExe(strRarExe, strArgs)

    End Function

    Public Shared Function UnCompressFile(ByVal strRarExe As String, ByVal strCompressFileName As String, ByVal strDesFileName As String) As Boolean

        If strDesFileName.EndsWith("\") Then strDesFileName = strDesFileName.Substring(0, strDesFileName.Length - 1)

        ' The destination directory is handled through FileLib before extraction, with a child
        ' path under it passed to CreateDirectory.
        FileLib.CreateDirectory(strDesFileName & "\a")

        strCompressFileName = String.Format("""{0}""", strCompressFileName)

        strDesFileName = String.Format("""{0}""", strDesFileName)

        Dim strArgs As String = String.Format("x -r -ep1 -o+ -df -pdaltetia {0} {1}", strCompressFileName, strDesFileName)

        Return RarExe(strRarExe, strArgs)

    End Function
    Public Shared Function UnCompressFile(ByVal strRarExe As String, ByVal strCompressFileName As String, ByVal strDesFileName As String, ByVal strPwd As String) As Boolean

        If strDesFileName.EndsWith("\") Then strDesFileName = strDesFileName.Substring(0, strDesFileName.Length - 1)

        FileLib.CreateDirectory(strDesFileName & "\a")

        strCompressFileName = String.Format("""{0}""", strCompressFileName)

        strDesFileName = String.Format("""{0}""", strDesFileName)

        ' Same as the overload above except that the caller supplies the password.
        Dim strArgs As String = String.Format("x -r -ep1 -o+ -df -p{2} {0} {1}", strCompressFileName, strDesFileName, strPwd)

        Return RarExe(strRarExe, strArgs)

    End Function

#End Region

    ''' <summary>
    ''' GetColorRGB获得颜色值
    ''' </summary>
    Public Shared Function GetColorRGB(ByVal col As System.Drawing.Color) As Integer
        ' RGB packs the color as R + G×256 + B×65536, the OLE ordering that
        ' ColorTranslator.FromOle reads back, so GetColorFromRGB reverses this. Pure red gives
        ' 255.
        Return RGB(col.R, col.G, col.B)
    End Function

    Public Shared Function GetColorFromRGB(ByVal iRgb As Integer) As System.Drawing.Color
        Return ColorTranslator.FromOle(iRgb)
    End Function

    ''' <summary>
    ''' Returns {start, end} for the chosen period. Weeks start on Monday: (DayOfWeek + 6) Mod 7
    ''' counts the days since Monday, so Wednesday gives 2 and Sunday gives 6.
    ''' </summary>
    Public Shared Function GetQuickDateInfo(ByVal enumQuickDate As 快速填充日期区间) As Date()
        Dim dArr(1) As Date
        Select Case enumQuickDate
            Case 快速填充日期区间.今日
                dArr(0) = Date.Today
                dArr(1) = Date.Today
            Case 快速填充日期区间.昨日
                dArr(0) = DateAdd(DateInterval.Day, -1, Date.Today)
                dArr(1) = dArr(0)
            Case 快速填充日期区间.本周
                dArr(0) = DateAdd(DateInterval.Day, -((CInt(Date.Today.DayOfWeek) + 6) Mod 7), Date.Today)
                dArr(1) = Date.Today
            Case 快速填充日期区间.上周
                ' Last week ends on the Sunday before this week's Monday and starts six days
                ' earlier.
                dArr(1) = DateAdd(DateInterval.Day, -((CInt(Date.Today.DayOfWeek) + 6) Mod 7) - 1, Date.Today)
                dArr(0) = DateAdd(DateInterval.Day, -(6 - 0), dArr(1))
            Case 快速填充日期区间.本月
                dArr(0) = DateAdd(DateInterval.Day, -Date.Today.Day + 1, Date.Today)
                dArr(1) = Date.Today
            Case 快速填充日期区间.上月
                ' Subtracting the day of the month lands on the last day of the previous month.
                ' The start is that month's first day, reached by going back one month and then to
                ' day 1.
                dArr(1) = DateAdd(DateInterval.Day, -Date.Today.Day, Date.Today)

                dArr(0) = DateAdd(DateInterval.Month, -1, Date.Today)
                dArr(0) = DateAdd(DateInterval.Day, -dArr(0).Day + 1, dArr(0))
            Case 快速填充日期区间.本季
                ' (Month − 1) Mod 3 is the number of months since the quarter began. In May it is
                ' 1, so the start is 1 April. If the parse fails, dArr(0) keeps its default Date
                ' value.
                Date.TryParse(Now.AddMonths(0 - ((Now.Month - 1) Mod 3)).ToString("yyyy-MM-01"), dArr(0))

                dArr(1) = Date.Today
            Case 快速填充日期区间.上季
                ' In May this gives 1 January as the start, and 1 April minus one day, 31 March,
                ' as the end.
                Date.TryParse(Now.AddMonths(-3 - ((Now.Month - 1) Mod 3)).ToString("yyyy-MM-01"), dArr(0))

                Date.TryParse(Now.AddMonths(0 - ((Now.Month - 1) Mod 3)).ToString("yyyy-MM-01"), dArr(1))

                dArr(1) = DateAdd(DateInterval.Day, -1, dArr(1))
            Case 快速填充日期区间.本年
                Date.TryParse(String.Format("{0}-01-01", Date.Today.Year), dArr(0))

                dArr(1) = Date.Today
            Case 快速填充日期区间.上年
                Date.TryParse(String.Format("{0}-01-01", DateAdd(DateInterval.Year, -1, Date.Today).Year), dArr(0))

                Date.TryParse(String.Format("{0}-12-31", DateAdd(DateInterval.Year, -1, Date.Today).Year), dArr(1))
            Case Else
                dArr(0) = Date.Today
                dArr(1) = Date.Today
        End Select
        Return dArr
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing array or bytes that are not a valid image, and the exception
    ''' is discarded. The stream is left open because an image read by Image.FromStream needs its
    ''' stream for the image's lifetime.
    ''' </summary>
    Public Shared Function GetImageFormBytes(ByVal pBytes() As Byte) As System.Drawing.Image
        Dim objImageStream As MemoryStream, objImage As Image

        If Not pBytes Is Nothing Then

            Try

                objImageStream = New MemoryStream(pBytes)

                objImage = Image.FromStream(objImageStream)

                Return objImage

            Catch exp As Exception

            End Try

        End If


        Return Nothing

    End Function

End Class
