' Builds Oracle-style SQL text fragments from .NET values and lookup tables. The main jobs are IN
' lists, chunked IN filters, INSTR filters, row-number paging wrappers, date and floating-point
' filters, and a column-list parser for SELECT text. A set of parallel code/name arrays
' (connectors, condition templates, field operators, join marker) feeds both GetLJYSFDS, which
' exposes them as tables for pickers, and the Get*SF/Get*LJF functions, which map a stored code
' back to its display name. Every member is Shared and only reads the arrays, so calls need no
' order or instance.
Option Explicit On

Imports ApplicationLog
Public Class clsSQL
    ''' <summary>
    ''' 文本 is an alias with the same value as 字符型 (0), so 数字型 is 1 and 日期型 is 2. The value builders
    ''' below treat 字符型 and 文本 identically and have no branch for 日期型.
    ''' </summary>
    Public Enum 字段类型
        字符型
        文本 = 字符型
        数字型
        日期型
    End Enum
    Public Enum 显示结果
        首页
        上一页
        下一页
        尾页
        显示全部
        指定页
    End Enum
    ''' <summary>
    ''' Connector codes and their display names, paired by index; index 0 is the empty "no
    ''' connector" entry in both arrays.
    ''' </summary>
    Private Shared m_strLJDMs() As String = New String() {"", "and", "or"}
    Private Shared m_strLJMCs() As String = New String() {"", "并且", "或者"}

    ''' <summary>
    ''' Condition templates take the field in {0} and the value in {1}. They are paired by index
    ''' with m_strYSFMCs, so both arrays must keep the same length and order.
    ''' </summary>
    Private Shared m_strYSFDMs() As String = New String() {"{0}=CHR(13){1}CHR(13)", "{0}<>CHR(13){1}CHR(13)", _
                                    "{0}>{1}", "{0}>={1}", _
                                    "{0}<{1}", "{0}<={1}", _
                                    "{0} like CHR(13){1}%CHR(13)", "{0} like CHR(13)%{1}CHR(13)", "{0} like CHR(13)%{1}%CHR(13)", "{0} not like CHR(13)%{1}%CHR(13)", _
                                    "{0} is null", "{0} is not null"}
    Private Shared m_strYSFMCs() As String = New String() {"等于", "不等于", _
                                   "大于", "大于等于", _
                                   "小于", "小于等于", _
                                   "左包含", "右包含", "包含", "不包含", _
                                   "为空", "不为空"}

    ''' <summary>
    ''' Operators for comparing one field with another field rather than with a literal, paired by
    ''' index with m_strZDYSFMCs.
    ''' </summary>
    Private Shared m_strZDYSFDMs() As String = New String() {"=", "<>", _
                                   ">", ">=", _
                                   "<", "<="}
    Private Shared m_strZDYSFMCs() As String = New String() {"等于", "不等于", _
                                      "大于", "大于等于", _
                                      "小于", "小于等于"}

    ''' <summary>
    ''' The "(+)" code is the Oracle outer-join marker appended to a join column; the empty code
    ''' means a plain join.
    ''' </summary>
    Private Shared m_strZDGLDMs() As String = New String() {"", "(+)"}
    Private Shared m_strZDGLMCs() As String = New String() {"", "连接"}


    ''' <summary>
    ''' 字符型 copies into a String array, so every element must already be a String or Nothing, and
    ''' the string overload then quotes them. 数字型 joins the values unquoted, e.g. {1,2,3} gives "1,
    ''' 2, 3, ", then the last comma is removed and trimmed, giving "(1, 2, 3)". Other types return
    ''' an empty string.
    ''' </summary>
    Public Shared Function GetMultiValCond(ByVal objVal() As Object, ByVal ZDLX As 字段类型) As String
        If objVal Is Nothing Then Return String.Empty
        Dim iLen As Integer = objVal.Length
        Select Case ZDLX
            Case 字段类型.字符型
                Dim strVal(objVal.Length - 1) As String
                Call objVal.CopyTo(strVal, 0)
                Return GetMultiValCond(strVal)
            Case 字段类型.数字型
                Dim strCond As String = String.Empty
                For i As Integer = 0 To iLen - 1
                    strCond &= "" & objVal(i) & ", "
                Next
                strCond = Trim(strCond.Remove(strCond.LastIndexOf(","), 1))
                Return "(" & strCond & ")"
        End Select
        Return String.Empty
    End Function


    ''' <summary>
    ''' Same unquoted join as the numeric branch above. The array must be non-empty, because the
    ''' trailing-comma removal needs a comma to find.
    ''' </summary>
    Public Shared Function GetMultiValCond(ByVal iValues() As Integer) As String
        Dim strCond As String = String.Empty
        For i As Integer = 0 To iValues.Length - 1
            strCond &= "" & iValues(i) & ", "
        Next
        strCond = Trim(strCond.Remove(strCond.LastIndexOf(","), 1))
        Return "(" & strCond & ")"
    End Function


    ''' <summary>
    ''' 返回多个字符串的条件
    ''' </summary>
    ''' <param name="strZDM">字段名称</param>
    ''' <param name="objVal">多个值(数组)</param>
    ''' <param name="ZDLX">字段类型</param>
    ''' <returns>条件</returns>
    Public Shared Function GetMultiValCond(ByVal strZDM As String, ByVal objVal() As Object, ByVal ZDLX As 字段类型) As String
        ' Values are split into IN lists of at most 900 joined by "or". For 2000 values, iCount =
        ' ceil(2000/900) - 1 = 2; chunks 0 and 1 take indexes 0-899 and 900-1799, and the last
        ' takes 2000 - 1800 - 1 = 199 as its top offset, i.e. 1800-1999.
        If objVal Is Nothing OrElse objVal.Length = 0 Then Return String.Empty
        Dim iLen As Integer = objVal.Length
        Dim strReturn As String = String.Empty
        Dim iCount As Integer = CInt(Math.Ceiling(objVal.Length / 900)) - 1  '执行的总次数-1（循环的最大值)


        For i As Integer = 0 To iCount
            Dim lPercount As Integer = CInt(IIf(i = iCount, objVal.Length - (i * 900) - 1, 899))
            Dim strVal As String = String.Empty  '每次循环的数据集
            For n As Integer = 0 To lPercount   '数组的下标最大值
                Select Case ZDLX
                    Case 字段类型.字符型
                        ' Text values are quoted with embedded single quotes doubled; numbers go
                        ' in as written.
                        strVal &= "'" & Replace(objVal((i * 900) + n) & "", "'", "''") & "',"
                    Case 字段类型.数字型
                        strVal &= "" & objVal((i * 900) + n) & ","
                End Select
            Next

            strVal = Trim(strVal.Remove(strVal.LastIndexOf(","), 1))
            strVal = strZDM & " in (" & strVal & ")"  '每次循环的数据集拼接成单个 filter

            strReturn &= strVal & " or "

        Next

        ' Cuts the final "or " and trims the space before it, leaving "F in (...) or F in (...)".
        strReturn = Trim(strReturn.Remove(strReturn.LastIndexOf("or "), 3))  '去除最后一个or
        Return strReturn
    End Function


    ''' <summary>
    ''' Quotes each value and doubles embedded quotes, e.g. {"a","b'c"} gives "('a', 'b''c')". A
    ''' non-empty array is required for the trailing-comma removal.
    ''' </summary>
    Public Shared Function GetMultiValCond(ByVal strVal() As String) As String
        If strVal Is Nothing Then Return String.Empty
        Dim iLen As Integer = strVal.Length
        Dim strCond As String
        For i As Integer = 0 To iLen - 1
            strCond &= "'" & Replace(strVal(i), "'", "''") & "', "
        Next
        strCond = Trim(strCond.Remove(strCond.LastIndexOf(","), 1))
        Return "(" & strCond & ")"
    End Function

    ''' <summary>
    ''' ORs one instr(field, 'value')&gt;0 test per value. After the loop runs to Length-2, the For
    ''' variable holds Length-1, so the last value is appended without "or". For one value the loop
    ''' is skipped and i stays 0. The array must have at least one element.
    ''' </summary>
    Public Shared Function GetMultiValCond(ByVal strVal() As String, ByVal strField As String) As String
        If strVal Is Nothing Then Return String.Empty
        Dim i As Integer
        Dim strCond As String = String.Empty
        For i = 0 To strVal.Length - 2
            strCond &= "instr(" & strField & ", '" & Replace(strVal(i), "'", "''") & "')>0 or "
        Next
        strCond &= "instr(" & strField & ", '" & Replace(strVal(i), "'", "''") & "')>0"
        Return "(" & strCond & ")"
    End Function
    ''' <summary>
    ''' 获取多行多列的多值条件
    ''' </summary>
    ''' <param name="ds">数据集</param>
    ''' <param name="strCol">列名称数据</param>
    ''' <returns>多列多行的多值条件</returns>
    Public Shared Function GetMultiValCond(ByVal ds As DataSet, ByVal strCol() As String) As String
        ' Reads only the first table. Each row becomes a tuple of quoted column values, and the
        ' tuples are wrapped in one list, e.g. "(('a', 'b'), ('c', 'd'))", for a multi-column IN.
        ' No rows gives an empty string.
        Dim dt As DataTable = ds.Tables(0)
        If dt.Rows.Count < 1 Then Return String.Empty
        Dim strReturn As String
        For Each dr As DataRow In dt.Rows
            Dim strRow As String = String.Empty
            For Each str As String In strCol
                strRow &= GetFiledValue(dr, str) & ", "
            Next
            strRow = Trim(strRow.Remove(strRow.LastIndexOf(","), 1))
            strRow = "(" & strRow & "), "
            strReturn &= strRow
        Next
        strReturn = Trim(strReturn.Remove(strReturn.LastIndexOf(","), 1))
        strReturn = "(" & strReturn & ")"

        Return strReturn
    End Function

    Private Shared Function GetFiledValue(ByVal dr As DataRow, ByVal strCol As String) As String
        Return "'" & Replace(dr.Item(strCol) & String.Empty, "'", "''") & "'"
    End Function


    Public Shared Function GetDateFiled(ByVal date1 As Date) As String
        ' ToShortDateString follows the current culture, so the 'YYYY-MM-DD' mask only matches
        ' when that culture's short date pattern is year-month-day.
        Return "to_date('" & date1.ToShortDateString & "', 'YYYY-MM-DD')"
    End Function

    ''' <summary>
    ''' Returns a one-table DataSet of OldColName/NewColName pairs for each column in the select
    ''' list. For "select a, b as 名称 from t" it gives (a, a) and (b, 名称). Nothing is returned when
    ''' the text contains " * " or when any step throws.
    ''' </summary>
    Public Shared Function GetSqlInfo(ByVal Sqlstr As String) As DataSet
        Try
            Sqlstr = clsString.Replace(Sqlstr, vbCrLf, " ")
            Dim str() As String = New String(50) {}
            Dim index As Integer = 0

            Dim dsSql As New DataSet
            If Sqlstr.IndexOf(" * ") >= 0 Then Return Nothing

            ' Takes the text between the first "SELECT " and the first " FROM ", matched
            ' case-insensitively, as the column list.
            Dim strTemp As String = Sqlstr.Substring(Sqlstr.ToUpper.IndexOf("SELECT ") + 7).Trim
            strTemp = strTemp.Substring(0, strTemp.ToUpper.IndexOf(" FROM ")).Trim

            ' Splits the column list on every comma into str. The buffer has 51 slots, and more
            ' columns raise an exception that the Catch turns into Nothing.
            While strTemp.IndexOf(",") >= 0
                index += 1
                str(index - 1) = strTemp.Substring(0, strTemp.IndexOf(","))
                strTemp = strTemp.Substring(strTemp.IndexOf(",") + 1)
            End While
            index += 1
            str(index - 1) = strTemp


            Dim strFieldName() As String = New String(index) {}
            Dim strFieldCap() As String = New String(index) {}

            For i As Integer = 0 To index - 1
                ' Text before " AS " is the source expression and text after it is the caption;
                ' without an alias both are the trimmed column text.
                If str(i).ToUpper.IndexOf(" AS ") >= 0 Then
                    strFieldName(i) = str(i).Substring(0, str(i).ToUpper.IndexOf(" AS ")).Trim
                    strFieldCap(i) = str(i).Substring(str(i).ToUpper.IndexOf(" AS ") + 4).Trim
                Else : strFieldName(i) = str(i).Trim
                    strFieldCap(i) = str(i).Trim
                End If
            Next

            Dim newDT As New DataTable("SqlInfo")

            Dim oldCol As New DataColumn()

            oldCol.DataType = System.Type.GetType("System.String")
            oldCol.ColumnName = "OldColName"
            oldCol.Caption = "OldColName"

            Dim newCol As New DataColumn()

            newCol.DataType = System.Type.GetType("System.String")
            newCol.ColumnName = "NewColName"
            newCol.Caption = "NewColName"

            newDT.Columns.Add(oldCol)
            newDT.Columns.Add(newCol)

            For i As Integer = 0 To index - 1
                Dim nRow As DataRow
                nRow = newDT.NewRow

                nRow("OldColName") = strFieldName(i)
                nRow("NewColName") = strFieldCap(i)

                newDT.Rows.Add(nRow)
            Next

            dsSql.Tables.Add(newDT)

            Return dsSql
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Shared Function GetRePgSql(ByVal SqlStr As String, ByVal Style As 显示结果, ByVal RowPerPg As Integer, ByVal CurPgIndex As Integer, ByVal PgCount As Integer) As String
        Try
            Dim selectStr As String = SqlStr
            ' Numbers the caller's rows as XH so the outer filters can select a window by
            ' position.
            selectStr = "select RowNum XH, t.* from (" & selectStr & ") t "
            Select Case Style
                Case 显示结果.首页
                    selectStr = "select * from (" & selectStr & ") t where RowNum<=" & RowPerPg
                Case 显示结果.上一页
                    ' Worked case with RowPerPg = 20 and CurPgIndex = 3: previous page keeps
                    ' RowNum <= 40 and XH > 20 (rows 21-40), next page keeps RowNum <= 80 and XH >
                    ' 60 (rows 61-80). With PgCount = 5, last page gives rows 81-100. CurPgIndex
                    ' is the page being left, not the target.
                    selectStr = "select * from (select * from (" & selectStr & ") t where  RowNum<=" & RowPerPg * (CurPgIndex - 1) & ") where XH>" & RowPerPg * (CurPgIndex - 2)
                Case 显示结果.下一页
                    selectStr = "select * from (select * from (" & selectStr & ") t where  RowNum<=" & RowPerPg * (CurPgIndex + 1) & ") where XH>" & RowPerPg * (CurPgIndex)
                Case 显示结果.尾页
                    selectStr = "select * from (select * from (" & selectStr & ") t where  RowNum<=" & RowPerPg * (PgCount) & ") where XH>" & RowPerPg * (PgCount - 1)
                Case 显示结果.显示全部
                    selectStr = "select * from (" & selectStr & ") t "
                Case 显示结果.指定页
                    selectStr = "select * from (select * from (" & selectStr & ") t where  RowNum<=" & RowPerPg * (CurPgIndex) & ") where XH>" & RowPerPg * (CurPgIndex - 1)
            End Select
            Return selectStr
        Catch ex As Exception
            ' On failure the error is logged through OutputLog and the unpaged SQL is returned, so
            ' callers still get a runnable query.
            OutputLog(ex.ToString, Nothing)
            Return SqlStr
        End Try
    End Function

    Public Shared Function GetRePgSql(ByVal SqlStr As String, ByVal PgIndex As Integer, ByVal RowPerPg As Integer, ByVal PgCount As Integer) As String
        Try
            Dim selectStr As String = SqlStr
            ' Page numbers are 1-based; anything outside 1..PgCount yields an empty string instead
            ' of SQL. PgIndex = 2 with RowPerPg = 10 selects rows 11-20.
            If PgIndex < 1 Or PgIndex > PgCount Then Return String.Empty
            selectStr = "select RowNum XH, t.* from (" & selectStr & ") t "
            selectStr = "select * from (select * from (" & selectStr & ") t where  RowNum<=" & RowPerPg * (PgIndex) & ") where XH>" & RowPerPg * (PgIndex - 1)
            Return selectStr
        Catch ex As Exception
            OutputLog(ex.ToString, Nothing)
            Return SqlStr
        End Try
    End Function

    ''' <summary>
    ''' Returns four tables with DM (code) and MC (display name) columns, in this order: connectors,
    ''' condition templates, field operators, join markers. Each loop runs over the name array and
    ''' reads the code array at the same index, so each pair must be the same length. AcceptChanges
    ''' leaves every row Unchanged.
    ''' </summary>
    Public Shared Function GetLJYSFDS() As DataSet
        Dim dsLJY As New DataSet
        dsLJY.Tables.Add(New DataTable)
        Dim DTLJF As DataTable = dsLJY.Tables(0)
        DTLJF.Columns.Add(New DataColumn("DM", GetType(String)))
        DTLJF.Columns.Add(New DataColumn("MC", GetType(String)))
        Dim strDMs() As String = m_strLJDMs
        Dim strMCs() As String = m_strLJMCs
        For i As Integer = 0 To strMCs.Length - 1
            Dim drLJF As DataRow = DTLJF.NewRow
            With drLJF
                .Item("DM") = strDMs(i)
                .Item("MC") = strMCs(i)
            End With
            DTLJF.Rows.Add(drLJF)
        Next
        DTLJF.AcceptChanges()

        ' Clearing the local only drops this variable; the table stays in the DataSet.
        DTLJF = Nothing


        dsLJY.Tables.Add(New DataTable)
        Dim DTYSF As DataTable = dsLJY.Tables(1)
        DTYSF.Columns.Add(New DataColumn("DM", GetType(String)))
        DTYSF.Columns.Add(New DataColumn("MC", GetType(String)))
        strDMs = m_strYSFDMs
        strMCs = m_strYSFMCs
        For i As Integer = 0 To strMCs.Length - 1
            Dim drYSF As DataRow = DTYSF.NewRow
            With drYSF
                .Item("DM") = strDMs(i)
                .Item("MC") = strMCs(i)
            End With
            DTYSF.Rows.Add(drYSF)
        Next
        DTYSF.AcceptChanges()

        DTYSF = Nothing

        dsLJY.Tables.Add(New DataTable)
        Dim DTZDYSF As DataTable = dsLJY.Tables(2)
        DTZDYSF.Columns.Add(New DataColumn("DM", GetType(String)))
        DTZDYSF.Columns.Add(New DataColumn("MC", GetType(String)))
        strDMs = m_strZDYSFDMs
        strMCs = m_strZDYSFMCs
        For i As Integer = 0 To strMCs.Length - 1
            Dim drZDYSF As DataRow = DTZDYSF.NewRow
            With drZDYSF
                .Item("DM") = strDMs(i)
                .Item("MC") = strMCs(i)
            End With
            DTZDYSF.Rows.Add(drZDYSF)
        Next
        DTZDYSF.AcceptChanges()

        DTZDYSF = Nothing

        dsLJY.Tables.Add(New DataTable)
        Dim DTZDGL As DataTable = dsLJY.Tables(3)
        DTZDGL.Columns.Add(New DataColumn("DM", GetType(String)))
        DTZDGL.Columns.Add(New DataColumn("MC", GetType(String)))
        strDMs = m_strZDGLDMs
        strMCs = m_strZDGLMCs
        For i As Integer = 0 To strMCs.Length - 1
            Dim drZDGL As DataRow = DTZDGL.NewRow
            With drZDGL
                .Item("DM") = strDMs(i)
                .Item("MC") = strMCs(i)
            End With
            DTZDGL.Rows.Add(drZDGL)
        Next
        DTZDGL.AcceptChanges()

        DTZDGL = Nothing

        dsLJY.AcceptChanges()

        Return dsLJY
    End Function

    ''' <summary>
    ''' Reverse lookup by exact, case-sensitive match on the stored template. An unknown code
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function GetXSYSF(ByVal strYSF As String) As String
        Dim index As Integer = Array.IndexOf(Of String)(m_strYSFDMs, strYSF)
        If (index >= 0) AndAlso (index < m_strYSFMCs.Length) Then
            Return m_strYSFMCs(index)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' The empty code maps to the empty name at index 0, so an empty input also returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetXSLJF(ByVal strLJF As String) As String
        Dim index As Integer = Array.IndexOf(Of String)(m_strLJDMs, strLJF)
        If (index >= 0) AndAlso (index < m_strLJMCs.Length) Then
            Return m_strLJMCs(index)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Works the same way as GetXSYSF, over the field-to-field operator codes.
    ''' </summary>
    Public Shared Function GetZDYSF(ByVal strZDYSF As String) As String
        Dim index As Integer = Array.IndexOf(Of String)(m_strZDYSFDMs, strZDYSF)
        If (index >= 0) AndAlso (index < m_strZDYSFMCs.Length) Then
            Return m_strZDYSFMCs(index)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Matches within an open band of ±0.001 around the value. For field X and 2.5 it gives "X
    ''' &gt;2.499 and X &lt; 2.501". The numbers are formatted with the current culture.
    ''' </summary>
    Public Shared Function GetDoubleFilter(ByVal strField As String, ByVal dbl As Double) As String
        Dim dbl1 As Double = dbl - 0.001
        Dim dbl2 As Double = dbl + 0.001
        Return String.Format("{0} >{1} and {0} < {2}", strField, dbl1, dbl2)
    End Function

    ''' <summary>
    ''' Applies the same quote-doubling pattern as the list builders, through clsString.Replace, for
    ''' values placed inside SQL string literals.
    ''' </summary>
    Public Shared Function ReplaceQuote(ByVal strValue As String) As String
        Return clsString.Replace(strValue, "'", "''")
    End Function
End Class
