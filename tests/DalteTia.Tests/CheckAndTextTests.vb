Imports System.Globalization
Imports System.Threading

Public Class CheckDataTests
    <Fact>
    Public Sub IdNumberIsCheckedByDateAndCheckDigit()
        ' An 18-character number passes when its eight-digit birth date is a real date and its
        ' last character matches the check digit. The next line shows that a lower-case x is
        ' accepted as well as X.
        Assert.True(CheckData.CheckData("11010519491231002X", CheckData.chkDataType.身份证号))
        Assert.True(CheckData.CheckData("11010519491231002x", CheckData.chkDataType.身份证号))
        ' This is the same number ending in 1 instead of X. The date part is valid, so the refusal
        ' comes from the check digit, and LastError keeps that message after the call.
        Assert.False(CheckData.CheckData("110105194912310021", CheckData.chkDataType.身份证号))
        Assert.Equal("身份证校验码不正确!", CheckData.LastError)
        ' A 15-character number holds its date as six digits. Here they are 491331, with month 13,
        ' so the date check fails.
        Assert.False(CheckData.CheckData("110105491331002", CheckData.chkDataType.身份证号))
        Assert.Equal("身份证日期格式不正确!", CheckData.LastError)
        ' Ten characters is neither accepted length, so the number is refused.
        Assert.False(CheckData.CheckData("1101051949", CheckData.chkDataType.身份证号))
    End Sub

    <Fact>
    Public Sub DatePhoneAndMailFollowTheirRules()
        ' 2024 is a leap year and 2023 is not, so only the first 29 February passes.
        Assert.True(CheckData.CheckData("20240229", CheckData.chkDataType.日期))
        Assert.False(CheckData.CheckData("20230229", CheckData.chkDataType.日期))
        Assert.True(CheckData.CheckData("13812345678", CheckData.chkDataType.电话号码))
        ' A mobile number passes, and so does a landline written with an area code and an
        ' extension joined by hyphens. Five bare digits fail.
        Assert.True(CheckData.CheckData("0731-1234567-88", CheckData.chkDataType.电话号码))
        Assert.False(CheckData.CheckData("12345", CheckData.chkDataType.电话号码))
        Assert.True(CheckData.CheckData("li.si@example.com", CheckData.chkDataType.E_MAIL))
        ' The space and the dotless domain both make this address fail, and LastError is set.
        Assert.False(CheckData.CheckData("li si@example", CheckData.chkDataType.E_MAIL))
        Assert.Equal("Email格式不正确!", CheckData.LastError)
    End Sub

    <Fact>
    Public Sub QuoteCheckRefusesASingleQuote()
        ' 不允许单引号 refuses any text that contains a single quote.
        Assert.False(CheckData.CheckData("O'Brien", CheckData.chkDataType.不允许单引号))
        Assert.True(CheckData.CheckData("OBrien", CheckData.chkDataType.不允许单引号))
    End Sub
End Class

Public Class ClsStringTests
    <Fact>
    Public Sub PinyinInitialsUseTheChineseCodePage()
        ' GetPYByZW depends on the thread culture being zh-CN. Finally puts the old culture back,
        ' so later work on this thread is unaffected.
        Dim old As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
            Assert.Equal("ZSF", clsString.GetPYByZW("张三丰"))
            ' Latin letters and digits are copied through unchanged.
            Assert.Equal("A1B", clsString.GetPYByZW("A1B"))
        Finally
            Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    <Fact>
    Public Sub Id15BecomesId18WithCheckDigit()
        ' The 15-digit form gains 19 before its two-digit year and ends with a computed check
        ' digit. An 18-character input comes back as it is.
        Assert.Equal("11010519491231002X", clsString.ID15TO18("110105491231002"))
        Assert.Equal("11010519491231002X", clsString.ID15TO18("11010519491231002X"))
        ' A 15-character value that contains a letter is returned unchanged rather than converted.
        Assert.Equal("11010549123100A", clsString.ID15TO18("11010549123100A"))
    End Sub

    <Fact>
    Public Sub InputRangesExpandToValues()
        ' "1-3" expands to every integer in the range. The values come back as numbers because the
        ' field type is 数字型.
        Assert.Equal(New Object() {1, 2, 3, 5}, clsString.GetInputValues("1-3,5", clsSQL.字段类型.数字型))
        ' Both the ASCII comma and the full-width "，" separate values, and the repeated 1 appears
        ' only once in the result.
        Assert.Equal(New Object() {1, 2}, clsString.GetInputValues("1,1，2", clsSQL.字段类型.数字型))
        Assert.Equal(New Object() {"甲", "乙"}, clsString.GetInputValues("甲,乙", clsSQL.字段类型.文本))
        Assert.Equal(New Object() {1.5}, clsString.GetInputValues("1.5", clsSQL.字段类型.数字型))
        ' A range whose ends are not numbers makes the whole call return Nothing.
        Assert.Null(clsString.GetInputValues("a-b", clsSQL.字段类型.数字型))
    End Sub
End Class

Public Class ClsSQLTests
    <Fact>
    Public Sub PagingCutsTheRequestedRows()
        ' Page 3 at 20 rows a page covers rows 41 to 60. That gives RowNum<=60 in the inner query
        ' and XH>40 outside it.
        Dim strSql As String = clsSQL.GetRePgSql("select * from T", clsSQL.显示结果.指定页, 20, 3, 5)
        Assert.Contains("RowNum<=60) where XH>40", strSql)
        ' For 尾页 the page comes from the last argument, 5, not from the current page, 2. Page 5 at
        ' 20 rows a page is rows 81 to 100.
        strSql = clsSQL.GetRePgSql("select * from T", clsSQL.显示结果.尾页, 20, 2, 5)
        Assert.Contains("RowNum<=100) where XH>80", strSql)
        ' A display value outside the enum gives an empty string instead of SQL.
        Assert.Equal(String.Empty, clsSQL.GetRePgSql("select * from T", 6, 20, 5))
    End Sub

    <Fact>
    Public Sub LongInListIsSplitIntoChunksOf900()
        ' At most 900 values go into one IN list, so 1900 values make lists of 900, 900 and 100
        ' joined by " or ". The first list ends at 899 and the third starts at 1800.
        Dim values(1899) As Object
        For i As Integer = 0 To values.Length - 1
            values(i) = i
        Next
        Dim strCond As String = clsSQL.GetMultiValCond("ID", values, clsSQL.字段类型.数字型)
        Dim parts() As String = Split(strCond, " or ")
        Assert.Equal(3, parts.Length)
        Assert.StartsWith("ID in (0,1,", parts(0))
        Assert.EndsWith(",899)", parts(0))
        Assert.Equal("ID in (1800,", parts(2).Substring(0, 12))
        ' For a character field each value is quoted and any embedded quote is doubled. An empty
        ' array gives an empty string.
        Assert.Equal("MC in ('a','b''c')", clsSQL.GetMultiValCond("MC", New Object() {"a", "b'c"}, clsSQL.字段类型.字符型))
        Assert.Equal(String.Empty, clsSQL.GetMultiValCond("ID", New Object() {}, clsSQL.字段类型.数字型))
    End Sub

    <Fact>
    Public Sub MultiValueConditionsQuoteAndJoin()
        ' Without a field name this overload returns only the quoted list in parentheses. With a
        ' field name it builds one instr test per value and joins them with or.
        Assert.Equal("('a', 'b''c')", clsSQL.GetMultiValCond(New String() {"a", "b'c"}))
        Assert.Equal("(instr(F, 'a')>0 or instr(F, 'b')>0)", clsSQL.GetMultiValCond(New String() {"a", "b"}, "F"))
        Assert.Equal("(1, 2)", clsSQL.GetMultiValCond(New Object() {1, 2}, clsSQL.字段类型.数字型))
    End Sub
End Class

Public Class CommonFunTests
    <Fact>
    Public Sub MoneyIsWrittenInChineseWords()
        ' The zero hundreds and zero tens of 1005 are written as a single 零 between 仟 and 伍.
        Assert.Equal("壹仟零伍元整", CommonFun.ChineseFormat("1005"))
        Assert.Equal("壹拾贰元伍角整", CommonFun.ChineseFormat("12.5"))
        Assert.Equal("壹万元整", CommonFun.ChineseFormat("10000"))
        Assert.Equal(String.Empty, CommonFun.ChineseFormat("abc"))
    End Sub

    <Fact>
    Public Sub SmallRoundAndHundredsAmountsAreWrittenInWords()
        Assert.Equal("伍角整", CommonFun.ChineseFormat("0.5"))
        ' In 100005000 the empty ten-thousands section between 亿 and 伍仟 is written as a single 零.
        Assert.Equal("壹亿元整", CommonFun.ChineseFormat("100000000"))
        Assert.Equal("壹亿零伍仟元整", CommonFun.ChineseFormat("100005000"))
        ' CHSLong writes everyday numerals such as 一 and 百, not the financial characters that
        ' ChineseFormat uses for money.
        Assert.Equal("一百二十五", CommonFun.CHSLong("125"))
    End Sub

    <Fact>
    Public Sub QuickDateRangesCoverWholePeriods()
        ' Each range is a two-element array holding the first day and then the last day.
        Dim d() As Date = CommonFun.GetQuickDateInfo(快速填充日期区间.上月)
        Dim firstOfMonth As Date = New Date(Date.Today.Year, Date.Today.Month, 1)
        Assert.Equal(firstOfMonth.AddMonths(-1), d(0))
        Assert.Equal(firstOfMonth.AddDays(-1), d(1))
        ' 本周 runs from this week's Monday to today, not to the end of the week.
        d = CommonFun.GetQuickDateInfo(快速填充日期区间.本周)
        Assert.Equal(DayOfWeek.Monday, d(0).DayOfWeek)
        Assert.Equal(Date.Today, d(1))
        d = CommonFun.GetQuickDateInfo(快速填充日期区间.上年)
        Assert.Equal(New Date(Date.Today.Year - 1, 1, 1), d(0))
        Assert.Equal(New Date(Date.Today.Year - 1, 12, 31), d(1))
    End Sub

    <Fact>
    Public Sub IdCardGivesBirthSexAndRegion()
        Dim ds As New DataSet
        ds.Tables.Add("BMDQ")
        ds.Tables(0).Columns.Add("BM")
        ds.Tables(0).Columns.Add("DQ")
        ds.Tables(0).Rows.Add("110105", "北京市朝阳区")
        ' The result holds birth date, sex and region in that order. The 17th character, 2, is
        ' even, so the sex is 女, and the region is looked up in BMDQ by the code 110105.
        Assert.Equal(New String() {"19491231", "女", "北京市朝阳区"}, CommonFun.GetInfoFromSFZ("11010519491231002X", ds))
        ' A 15-digit number gets 19 before its year. Its last digit, 1, is odd, so the sex is 男.
        ' Code 320105 has no row in the table, so the region is an empty string.
        Assert.Equal(New String() {"19491231", "男", ""}, CommonFun.GetInfoFromSFZ("320105491231001", ds))
        ' An invalid number gives an empty date and sex, and Nothing for the region.
        Assert.Equal(New String() {"", "", Nothing}, CommonFun.GetInfoFromSFZ("123", ds))
    End Sub
End Class
