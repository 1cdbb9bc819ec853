' Static helpers for strings and arrays: membership tests, reshaping between one-dimensional and
' jagged arrays, joining, splitting, replacing, type conversions, a character-code-to-letter
' lookup, expansion of typed number lists and ranges into values, a 15-to-18-character conversion
' with a check character, and object comparison. GetInputValues picks a format by testing regular
' expressions in a fixed order. It then hands the string to GetValuesBySep, GetValuesByComma or
' GetValuesBySepAndComma, which share the separator array built from SepSplitChar1. Several
' methods sort the array they are given in place, so callers see their own arrays reordered.
Imports System.Text.RegularExpressions
Imports System.Drawing

''' <summary>
''' 字符串处理类
''' </summary>
Public Class clsString
    Public Enum 字段类型
        字符型
        数字型
    End Enum
#Region "自定义变量及函数"
    Private Const SepSplitChar1 As String = ",|，|、|。"
    ''' <summary>
    ''' Holds the four separators of SepSplitChar1. GetInputValues and GetValuesByComma both split
    ''' lists with it.
    ''' </summary>
    Private Shared SepSplitChar1s As String() = SepSplitChar1.Split("|"c)

#End Region

#Region "字符串判断"
    ''' <summary>
    ''' 判断字符串中是否包含特定的子字符串
    ''' </summary>
    ''' <param name="strSrc">源字符串</param>
    ''' <param name="strInstr">子字符串</param>
    ''' <returns>Boolean</returns>
    Public Shared Function IsStrContains(ByVal strSrc As String, ByVal strInstr As String) As Boolean
        ' InStr returns a one-based position, or 0 when the text is absent, so any positive result
        ' means found. An empty strInstr counts as found.
        Return InStr(strSrc, strInstr) > 0
    End Function

    ''' <summary>
    ''' 判断成员是否符含成员的字符 
    ''' </summary>
    ''' <param name="strSrc">Sring</param>
    ''' <param name="strFilter">包含字符的字符串数组</param>
    ''' <returns>Boolean</returns>
    Public Shared Overloads Function Instrs(ByVal strSrc As String, ByVal strFilter As String()) As Boolean
        If strFilter Is Nothing Then Return False

        Dim s As String
        For Each s In strFilter
            ' Returns on the first filter element found anywhere inside strSrc. An empty filter
            ' array yields False.
            If InStr(strSrc, s) > 0 Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' 判断成员是否符含相同的串
    ''' </summary>
    ''' <param name="strSrc">Sring</param>
    ''' <param name="strFilter">字符串数组</param>
    ''' <returns>Boolean</returns>
    Public Shared Overloads Function EqualStrs(ByVal strSrc As String, ByVal strFilter As String()) As Boolean
        If strFilter Is Nothing Then Return False

        Dim s As String
        For Each s In strFilter
            ' Matches the whole string, ignoring case, by ordinal comparison. It is not a
            ' substring test.
            If String.Equals(strSrc, s, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 在排序的数组总使用二分法查找值
    ''' </summary>
    ''' <param name="ary">排序的数组</param>
    ''' <param name="obj">object</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Public Shared Function BinarySearch(ByVal ary As Array, ByVal obj As Object) As Boolean
        If ary Is Nothing Then Return False
        ' Array.BinarySearch needs sorted input, so the caller's array is sorted in place and
        ' stays reordered after the call.
        Array.Sort(ary)
        Return (Array.BinarySearch(ary, obj) >= 0)
    End Function
    ''' <summary>
    ''' 包含
    ''' </summary>
    ''' <param name="strSrc">String()</param>
    ''' <param name="strDes">String()</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>strDes需包含strSrc的所有成员</remarks>
    Public Overloads Shared Function Instrs(ByVal strSrc As String(), ByVal strDes As String()) As Boolean
        Dim s As String
        For Each s In strSrc
            ' Sorts strDes in place before each lookup. An empty strSrc returns True without
            ' touching strDes.
            Array.Sort(strDes)
            If Array.BinarySearch(strDes, s) < 0 Then Return False
        Next
        Return True
    End Function
#End Region

#Region "数组操作"
    ''' <summary>
    ''' 将数组按指定数量转换
    ''' </summary>
    ''' <param name="ary">一维数组</param>
    ''' <param name="maxCount">要转换的数量</param>
    ''' <returns>二维数组</returns>
    Public Overloads Shared Function ChangeDime2(ByVal ary As String(), ByVal maxCount As Integer) As String()()
        ' Worked example: 7 elements with maxCount 3 give g = 2 full rows and r = 1 leftover, so
        ' the result has rows of 3, 3 and 1 elements. A maxCount of 0 makes the integer division
        ' throw.
        Dim g As Integer = ary.Length \ maxCount
        Dim r As Integer = ary.Length Mod maxCount
        Dim rt(g - 1)() As String
        Dim i As Integer
        For i = 0 To g - 1
            ' Each jagged row starts as Nothing, so ReDim Preserve here simply allocates it at the
            ' full row length.
            ReDim Preserve rt(i)(maxCount - 1)
            Array.Copy(ary, i * maxCount, rt(i), 0, rt(i).Length)
        Next
        If r > 0 Then
            i = g
            ' Grows the outer array by one slot for the shorter final row, which holds the r
            ' remaining elements.
            ReDim Preserve rt(i)
            ReDim Preserve rt(i)(r - 1)
            Array.Copy(ary, i * maxCount, rt(i), 0, rt(i).Length)
        End If
        Return rt
    End Function
    Public Overloads Shared Function ChangeDime2(ByVal ary As String(), ByVal strFilter As String) As String()()
        Dim maxCount As Integer = ary.Length
        Dim maxR As Integer
        Dim rt(maxCount - 1)() As String
        Dim strAry() As String
        For i As Integer = 0 To maxCount - 1
            ' Resolves to this class's Split(String, String), which keeps empty pieces. Rows can
            ' therefore differ in length and may contain empty strings.
            strAry = Split(ary(i), strFilter)
            maxR = strAry.Length
            ReDim Preserve rt(i)(maxR - 1)
            For j As Integer = 0 To maxR - 1
                rt(i)(j) = strAry(j)
            Next
        Next
        Return rt
    End Function

    ''' <summary>
    ''' 将数组按指定数量转换为一维数组
    ''' </summary>
    ''' <param name="ary">二维数组</param>
    ''' <returns>一维数组</returns>
    Public Shared Function ChangeDime1(ByVal ary As String()()) As String()
        Dim iLen As Integer = 0
        Dim tempAry() As String
        Dim rtAry() As String
        ' Each row is appended after the previous ones: for rows {a,b} and {c}, the copies land at
        ' offsets 0 and 2. An empty outer array returns Nothing, since rtAry is never allocated.
        For Each tempAry In ary
            iLen += tempAry.Length
            ReDim Preserve rtAry(iLen - 1)

            Array.Copy(tempAry, 0, rtAry, iLen - tempAry.Length, tempAry.Length)
        Next
        Return rtAry
    End Function
    ''' <summary>
    ''' 将一数组以strFilter为单位合成字符串
    ''' </summary>
    ''' <param name="str1">String()</param>
    ''' <param name="strFilter">char</param>
    ''' <returns></returns>
    Public Shared Function CombineArray(ByVal str1() As String, ByVal strFilter As Char) As String
        If str1 Is Nothing OrElse str1.Length = 0 Then Return String.Empty

        Dim value As String

        For i As Integer = 0 To str1.Length - 1
            ' Every element is followed by the separator, including the last one; the line below
            ' removes that trailing separator.
            value = value & str1(i) & strFilter
        Next
        ' Example: {"a","b"} with ',' builds "a,b," and returns "a,b". Trim also strips leading
        ' and trailing spaces from the joined text.
        Return Trim(value.Remove(value.LastIndexOf(strFilter), 1))

    End Function

    ''' <summary>
    ''' 将object转换为Array输出
    ''' </summary>
    ''' <param name="obj">object</param>
    ''' <returns>Array</returns>
    Public Shared Function ChangeToArray(ByVal obj As Object) As String()
        ' Only a String or a String array is handled. Any other value, including Nothing, falls
        ' through and the function returns Nothing.
        If TypeOf (obj) Is [String] Then
            Dim rt(0) As String
            rt(0) = (CType(obj, String))
            Return rt
        ElseIf TypeOf (obj) Is String() Then
            Return (CType(obj, String()))
        End If

    End Function
    ''' <summary>
    ''' 将二维数组转换成一维dataset
    ''' </summary>
    ''' <param name="str1">二维数组</param>
    ''' <param name="strCol">列标识数组</param>
    ''' <returns>dataset</returns>
    Public Shared Function ChangeArray2DataSet(ByVal str1()() As String, ByVal strCol() As String) As System.Data.DataSet
        Dim ds As New System.Data.DataSet()
        ds.Tables.Add(New System.Data.DataTable()) '添加表
        Dim myCol As String
        For Each myCol In strCol
            ' strCol fixes the column order. Values in each row are placed by position, so
            ' strCol(j) receives subAry(j).
            ds.Tables(0).Columns.Add(myCol) '添加列
        Next

        Dim subAry() As String
        Dim dr As System.Data.DataRow
        Dim dt As System.Data.DataTable
        Dim j As Integer
        For Each subAry In str1
            dt = ds.Tables(0)
            dr = dt.NewRow()

            For j = 0 To subAry.Length - 1
                ' A row longer than strCol throws on the index. Shorter rows leave their later
                ' columns as DBNull.
                dr(strCol(j)) = subAry(j)
            Next
            dt.Rows.Add(dr) '添加行
            dt = Nothing
        Next
        ' Marks every added row as unchanged, so the returned DataSet reports no pending changes.
        ds.AcceptChanges()
        Return ds
    End Function

#End Region

#Region "排序"
    Public Shared Function Left(ByVal str As String, ByVal length As Integer) As String
        Dim i As Integer = str.Length

        ' Returns the first length characters when the string is long enough, and otherwise the
        ' whole string unchanged.
        If i >= length Then Return Strings.Left(str, length)

        Return str
    End Function
    ''' <summary>
    ''' 排序
    ''' </summary>
    ''' <param name="ary">一维数组</param>
    ''' <returns>Array</returns>
    Public Shared Function Sort(ByVal ary As Array) As Array
        ' Sorts in place and returns the same array reference; Nothing is returned as it is.
        If Not ary Is Nothing Then Array.Sort(ary)

        Return ary
    End Function
#End Region

#Region "字符串操作"
    ''' <summary>
    ''' 替换字符串
    ''' </summary>
    ''' <param name="strSrc">原串</param>
    ''' <param name="strFind">被替换子串</param>
    ''' <param name="strVal">替换子串</param>
    ''' <returns>string</returns>
    Public Overloads Shared Function Replace(ByVal strSrc As String, ByVal strFind As String, ByVal strVal As String) As String
        Return strSrc.Replace(strFind, strVal)

    End Function
    Public Overloads Shared Function Replace(ByVal strSrc As String, ByVal strFind As String(), ByVal strVal As Object()) As String
        Dim ipv As Integer = strFind.Length
        Dim Value As Integer = strVal.Length
        Dim Length As Integer
        ' Only pairs up to the shorter of the two arrays are used; extra entries in either array
        ' are ignored.
        Length = CInt(IIf(ipv > Value, Value, ipv))
        For i As Integer = 0 To Length - 1
            ' Replacements apply in sequence to the updated string: finds {"a","b"} with values
            ' {"b","c"} turn "a" first into "b" and then into "c".
            strSrc = Replace(strSrc, strFind(i), CStr(strVal(i)))
        Next
        Return strSrc
    End Function
    ''' <summary>
    ''' 切分字符串
    ''' </summary>
    ''' <param name="strExp">初始串</param>
    ''' <param name="strFilter">切分字符</param>
    ''' <returns>Array()</returns>
    Public Overloads Shared Function Split(ByVal strExp As String, ByVal strFilter As String) As String()
        Return Strings.Split(strExp, strFilter)
    End Function

    Public Overloads Shared Function Split(ByVal strExp As String, ByVal strFilters As String()) As String()
        ' Unlike the single-separator overload, this drops empty pieces: "1,,2" split on ","
        ' yields {"1","2"}.
        Return strExp.Split(strFilters, StringSplitOptions.RemoveEmptyEntries)
    End Function
#End Region



#Region "检索相关"

    ''' <summary>
    ''' 取一数组的最大值(未验证)
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetMaxValue(ByVal iValues As Integer()) As Integer
        ' Sorts the caller's array in place and takes the last element. An empty array throws.
        Array.Sort(iValues)
        Return iValues(iValues.Length - 1)
    End Function

    ''' <summary>
    ''' 在一二维数组中查找指定元素的位置，返回位置
    ''' </summary>
    Public Shared Function GetValuePos(ByVal strValues As String(,), ByVal strFindValue As String) As Point
        For i As Integer = 0 To strValues.GetLength(0) - 1  '行
            For j As Integer = 0 To strValues.GetLength(1) - 1 '列
                If strValues(i, j) = strFindValue Then
                    ' Scans row by row, so the first match in row order wins. X holds the row
                    ' index and Y the column index.
                    Return New Point(i, j)
                End If

            Next
        Next
        ' (-1, -1) signals that no element matched.
        Return New Point(-1, -1)
    End Function
#End Region

#Region "计算字符数量"
    ''' <summary>
    ''' 统计包含连续的字符的个数
    ''' </summary>
    ''' <param name="str1">Source String()</param>
    ''' <param name="ch1">Target Char</param>
    ''' <returns>Integer</returns>
    Public Shared Function CountChr(ByVal str1 As String, ByVal ch1 As Char) As Integer
        Dim chs() As Char
        chs = str1.ToCharArray()
        Dim iCount As Integer = 0
        For i As Integer = 0 To chs.Length - 1
            ' Counts every occurrence anywhere in the string, not only adjacent ones: "a-b-c" with
            ' '-' gives 2.
            If chs(i) = ch1 Then iCount += 1
        Next

        Return iCount
    End Function
#End Region
#Region "拼音"
    ''' <summary>
    ''' 取汉子的拼音
    ''' </summary>
    ''' <param name="chr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function getPYChar(ByVal chr As String) As String
        Dim tmp As Long
        Dim strValue As String

        Dim i As Integer
        i = Asc(chr)
        If i >= 0 And i <= 160 Then
            strValue = chr(0)
        End If
        ' Asc reads only the first character of chr. Adding 65536 brings negative Asc results into
        ' the positive ranges tested below. Non-negative results land above every range, so codes
        ' 0 to 160 keep the character itself.
        tmp = 65536 + Asc(chr)
        'beginning calculate
        If (tmp >= 45217 And tmp <= 45252) Then
            strValue = "A"
        End If
        If (tmp >= 45253 And tmp <= 45760) Then
            strValue = "B"
        End If
        If (tmp >= 45761 And tmp <= 46317) Then
            strValue = "C"
        End If
        If (tmp >= 46318 And tmp <= 46825) Then
            strValue = "D"
        End If
        If (tmp >= 46826 And tmp <= 47009) Then
            strValue = "E"
        End If
        If (tmp >= 47010 And tmp <= 47296) Then
            strValue = "F"
        End If
        If (tmp >= 47297 And tmp <= 47613) Then
            strValue = "G"
        End If
        If (tmp >= 47614 And tmp <= 48118) Then
            strValue = "H"
        End If
        If (tmp >= 48119 And tmp <= 49061) Then
            strValue = "J"
        End If
        If (tmp >= 49062 And tmp <= 49323) Then
            strValue = "K"
        End If
        If (tmp >= 49324 And tmp <= 49895) Then
            strValue = "L"
        End If
        If (tmp >= 49896 And tmp <= 50370) Then
            strValue = "M"
        End If
        If (tmp >= 50371 And tmp <= 50613) Then
            strValue = "N"
        End If
        If (tmp >= 50614 And tmp <= 50621) Then
            strValue = "O"
        End If
        If (tmp >= 50622 And tmp <= 50905) Then
            strValue = "P"
        End If
        If (tmp >= 50906 And tmp <= 51386) Then
            strValue = "Q"
        End If
        If (tmp >= 51387 And tmp <= 51445) Then
            strValue = "R"
        End If
        If (tmp >= 51446 And tmp <= 52217) Then
            strValue = "S"
        End If
        If (tmp >= 52218 And tmp <= 52697) Then
            strValue = "T"
        End If
        If (tmp >= 52698 And tmp <= 52979) Then
            strValue = "W"
        End If
        If (tmp >= 52980 And tmp <= 53688) Then
            strValue = "X"
        End If
        If (tmp >= 53689 And tmp <= 54480) Then
            strValue = "Y"
        End If
        If (tmp >= 54481 And tmp <= 56289) Then
            strValue = "Z"
        End If
        ' A character with a code above 160 that matches no range leaves strValue as Nothing,
        ' which adds nothing when GetPYByZW concatenates it.
        Return (strValue)
    End Function
     
    ''' <summary>
    ''' 根据中文字符串获取拼音
    ''' </summary>
    ''' <param name="strZW">中文字符串</param>
    ''' <returns>拼音,不成功返回String.Empty</returns>
    Public Shared Function GetPYByZW(ByVal strZW As String) As String
        Dim len As Integer, i As Integer, str As String, zh As String
        len = strZW.Length
        str = ""
        If len <= 0 Then Return String.Empty
        For i = 0 To len - 1
            ' Substring(i) passes the rest of the string from position i, but getPYChar only looks
            ' at its first character, so each pass maps exactly one character.
            zh = strZW.Substring(i)
            str = str + getPYChar(zh)
        Next
        Return str
    End Function
#End Region

#Region "类型转换"

    ''' <summary>
    ''' 用于将给定的一维数组中的所有元素转改成字符串
    ''' </summary>
    ''' <param name="objs">object()</param>
    ''' <returns>String()</returns>
    Public Shared Function ArrObj2ArrStr(ByVal objs() As Object) As String()
        Dim converter As New Converter(Of Object, String)(AddressOf Obj2Str)
        ' Each element goes through String.Format, so a Nothing element becomes an empty string
        ' rather than raising an error.
        Return Array.ConvertAll(Of Object, String)(objs, converter)

    End Function
    Private Shared Function Obj2Str(ByVal obj As Object) As String
        Return String.Format("{0}", obj)
    End Function

#End Region


#Region "非技术类函数"
    ''' <summary>
    ''' 获取字符串数据,支持单个数,数字区域如1-10,用逗号隔开,以及两者的组合如1-10，15，20
    ''' </summary>
    ''' <param name="strValue">用户输入的字符串</param>
    ''' <param name="enumFieldType">enum字段类型</param>
    Public Shared Function GetInputValues(ByVal strValue As String, ByVal enumFieldType As 字段类型) As Object()
        ' The patterns below are tried in order, and a string that matches an earlier one never
        ' reaches a later one. "5" gives {5}, "1-3" gives {1,2,3}, and "1,2,2" gives {1,2} through
        ' the comma branch. "1-3,5" reaches only the mixed branch and gives {1,2,3,5}.
        Dim colValues As New ArrayList
        '^-{0,1}\d+$   单个数字符串 enumFieldType int类型
        If Regex.IsMatch(strValue, "^-{0,1}\d+$") Then
            colValues.Add(CInt(strValue))
        ElseIf Regex.IsMatch(strValue, "^-{0,1}\d+-\d+$") Then ' 数字间隔类,exp:1-10
            colValues.AddRange(GetValuesBySep(strValue))
        ElseIf Regex.IsMatch(strValue, "^-{0,1}\d+((,|，|、|。)\d+)*$") Then '逗号类，exp:1,2,3,4,5
            colValues.AddRange(GetValuesByComma(strValue))
        ElseIf Regex.IsMatch(strValue, "^(-{0,1}\d+|-{0,1}\d+-\d+)(,(-{0,1}\d+|-{0,1}\d+-\d+))+$") Then '逗号与间隔的混合,exp:1-10,20,30-40
            ' The mixed format accepts only the ASCII comma between parts. Its results are not
            ' deduplicated, unlike those of the pure comma branch.
            colValues.AddRange(GetValuesBySepAndComma(strValue))

        Else
            ' Reached only when no numeric pattern matched. The field type decides whether the
            ' text is kept as words or parsed as a single number.
            Select Case enumFieldType
                Case 字段类型.字符型
                    If Regex.IsMatch(strValue, "^(\w|\s)+$") Then
                        colValues.Add(strValue) '单个字符串
                    ElseIf Regex.IsMatch(strValue, "^(\w|\s)+((,|，|、|。)(\w|\s)+)*$") Then '逗号类，exp:1,2,3,4,5
                        ' Splits on any of the SepSplitChar1 separators and drops empty pieces.
                        Dim strs() As String = Split(strValue, SepSplitChar1s)
                        colValues.AddRange(strs)
                    End If
                Case 字段类型.数字型
                    If IsNumeric(strValue) Then
                        ' IsNumeric accepts forms the patterns above reject, such as decimals,
                        ' which are stored as Double.
                        colValues.Add(CDbl(strValue))
                    End If
            End Select
        End If
        colValues.TrimToSize()
        Dim ilen As Integer = colValues.Count
        ' An empty result is returned as Nothing, not as an empty array.
        If ilen = 0 Then Return Nothing
        Dim objs(ilen - 1) As Object
        colValues.CopyTo(objs)
        Return objs
    End Function

    ''' <summary>
    ''' 逗号类，exp:1,2,3,4,5
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetValuesByComma(ByVal strValue As String) As ArrayList
        Dim strs() As String = Split(strValue, SepSplitChar1s)
        Dim clist As New ArrayList
        For Each i As String In strs
            ' Duplicates are skipped, and values keep the order of their first occurrence.
            If Not clist.Contains(CInt(i)) Then clist.Add(CInt(i))
        Next
        Return clist
    End Function
    ''' <summary>
    ''' 数字间隔类,exp:1-10
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetValuesBySep(ByVal strValue As String) As ArrayList
        Dim a() As String = strValue.Split("-"c)
        Dim clist As New ArrayList
        ' A leading minus makes Split yield an empty first element: "-10-20" becomes {"", "10",
        ' "20"}, which this block rewrites to {"-10", "20"}.
        If a.Length = 3 Then ' -10-20
            Dim tmplist(1) As String
            tmplist(0) = CStr(-CInt(a(1)))
            tmplist(1) = a(2)
            a = tmplist
        End If
        Dim icount As Integer = CInt(a(0)), iEndIndex As Integer = CInt(a(1))

        ' Both bounds are inclusive. When the start exceeds the end, as in "5-1", the loop does
        ' not run and the list is empty.
        For i As Integer = icount To iEndIndex
            clist.Add(i)
        Next
        Return clist
    End Function
    ''' <summary>
    ''' 逗号与间隔的混合,exp:1-10,20,30-40
    ''' </summary>
    ''' <param name="strValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetValuesBySepAndComma(ByVal strValue As String) As ArrayList
        Dim a() As String = strValue.Split(","c)
        Dim clist As New ArrayList
        For Each i As String In a
            ' Each comma part is classified again, so "1-3,5" adds 1, 2, 3 and then 5. Parts
            ' matching neither pattern are skipped.
            If Regex.IsMatch(i, "^-{0,1}\d+$") Then
                clist.Add(CInt(i)) '单个字符串
            ElseIf Regex.IsMatch(i, "^-{0,1}\d+-\d+$") Then ' 数字间隔类,exp:1-10
                clist.AddRange(GetValuesBySep(i))
            End If
        Next
        Return clist
    End Function
    ''' <summary>
    ''' 转15为定到18为身份证
    ''' </summary>
    ''' <param name="strSFZH">15为身份证</param>
    ''' <returns></returns>
    Public Shared Function ID15TO18(ByVal strSFZH As String) As String
        ' Strings of length 18, and strings of any length other than 15, come back unchanged.
        If strSFZH.Length = 18 Then
            Return strSFZH
        ElseIf strSFZH.Length <> 15 Then
            Return strSFZH
        End If
        Try
            Dim rightCode() As Char = {"1"c, "0"c, "X"c, "9"c, "8"c, "7"c, "6"c, "5"c, "4"c, "3"c, "2"c}
            Dim arrInt() As Integer = {7, 9, 10, 5, 8, 4, 2, 1, 6, 3, 7, 9, 10, 5, 8, 4, 2, 1}
            Dim strAll As String = String.Empty
            Dim iSum As String = CStr(0)
            ' Inserts "19" after the first six characters, giving 17 characters, so only the first
            ' 17 weights in arrInt are used.
            strAll = strSFZH.Substring(0, 6) + "19" + strSFZH.Substring(6)
            For i As Integer = 0 To strAll.Length - 1
                ' Every character must be a digit. Otherwise Convert.ToInt32 throws and the catch
                ' below returns the input unchanged.
                iSum += (Convert.ToInt32(strAll.Substring(i, 1)) * arrInt(i))
            Next
            iSum = iSum Mod 11
            ' The remainder of the weighted sum modulo 11 indexes rightCode: a remainder of 0
            ' appends "1", and a remainder of 2 appends "X".
            Return strAll + rightCode(CInt(iSum))
        Catch ex As Exception
            Return strSFZH
        End Try
    End Function
#End Region
    ''' <summary>
    ''' 以ABC方式返回列名
    ''' </summary>
    ''' <param name="iValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetABCColumnName(ByVal iValue As Integer) As String
        ' Offsets are counted from "A": 0 gives "A" and 25 gives "Z". Larger values continue into
        ' the characters after "Z" rather than forming two-letter names.
        Return Chr(CInt(Asc("A") + iValue)).ToString
    End Function

    ''' <summary>
    ''' 将整形的object数组转换成整形数组
    ''' </summary>
    ''' <param name="objs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertObjArrayToIntArray(ByVal objs() As Object) As Integer()
        ' Convert.ToInt32 throws on an element it cannot convert, so one bad element fails the
        ' whole call.
        Return Array.ConvertAll(Of Object, Integer)(objs, New Converter(Of Object, Integer)(AddressOf Convert.ToInt32))
    End Function

    ''' <summary>
    ''' 将整形的object数组转换成字符串数组
    ''' </summary>
    ''' <param name="objs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertObjArrayToStrArray(ByVal objs() As Object) As String()
        Return Array.ConvertAll(Of Object, String)(objs, New Converter(Of Object, String)(AddressOf Convert.ToString))
    End Function

    ''' <summary>
    ''' 将整形的object数组转换成字符串数组
    ''' </summary>
    ''' <param name="objs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertIntArrayToStrArray(ByVal objs() As Integer) As String()
        Return Array.ConvertAll(Of Integer, String)(objs, New Converter(Of Integer, String)(AddressOf Convert.ToString))
    End Function
    ''' <summary>
    ''' 比较两个对象(如果是数组,按顺序比较各成员的值是否相等,只有完全一样才Return True)
    ''' </summary>
    ''' <param name="obj1"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    ''' <remarks>2008-09-27增加判断过程中的异常处理是为了防止值均为null时,Convert.Equals的比较产生异常</remarks>
    Public Shared Function CompareObject(ByVal obj1 As Object, ByVal obj2 As Object) As Boolean
        Try
            ' Nothing on either side returns False, even when both sides are Nothing.
            If obj1 Is Nothing OrElse obj2 Is Nothing Then Return False
            ' Two non-Nothing values that are not both Object() arrays are compared with Object.Equals.
            If (TypeOf obj1 Is Object()) AndAlso (TypeOf obj2 Is Object()) Then
                Dim objs1() As Object = CType(obj1, Object()), objs2() As Object = CType(obj2, Object())
                If Not (objs1.Length = objs2.Length) Then Return False
                For i As Integer = 0 To (objs1.Length - 1)
                    ' Elements are compared with late-bound <>. An exception from mismatched
                    ' element types is caught below and reported as False.
                    If (objs1(i) <> objs2(i)) Then Return False
                Next
            Else
                Return Object.Equals(obj1, obj2)
            End If
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

End Class
