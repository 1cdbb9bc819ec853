' Builds pieces of SQL text from style DataSets: a WHERE condition from filter and help-table
' rows, a select list with its from clause, and an empty table of string columns shaped like the
' style rows. The SQL builders return two-element arrays whose element 0 and element 1 are built
' side by side from the same rows using different columns, so callers must keep the indexes
' paired. GetSQLCond sends each row through one of two private helpers and merges their fragments.
' GetSQLSelect reports failure by returning Nothing and setting the shared LastError text.
Option Explicit On 
Option Strict On

Imports ZALRETO
Imports DalteTia

Public Class clsBBPro

    ''' <summary>
    ''' Shared by all callers and set only on the two failure paths of GetSQLSelect; nothing here
    ''' clears it, so it can still hold an older message after a later successful call.
    ''' </summary>
    Private Shared m_strLastError As String

    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' Compared against the BDSZ column of help rows; a match turns the row into a numbered
    ''' user-input parameter rather than a fixed value.
    ''' </summary>
    Public Const USERINPUTVALUE As String = "<用户输入值>"

    ''' <summary>
    ''' 1. 返回提取数据SQL子句中的Condition [Where ***]
    ''' 1:Cond为主表在Word中
    ''' 2:Cond为帮助表中Word中
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetSQLCond(ByVal dsZDStyle As DataSet) As String()

        Dim astrGLCond(1), astrCXCond(1), astrRet(1), strBDSZ As String
        Dim drStyle, drHelpTable As DataRow
        Dim dtZD As DataTable = dsZDStyle.Tables(0)
        Dim astrCond() As String

        ' Filter rows come from Tables(0) and help rows from Tables(1), so both tables must exist.
        astrGLCond(0) = String.Empty : astrGLCond(1) = String.Empty
        For Each drStyle In dtZD.Rows
            astrCond = GetGLTJSQLCond(drStyle)
            astrGLCond(0) &= astrCond(0)
            astrGLCond(1) &= astrCond(1)
        Next
        dtZD = Nothing

        astrCXCond = New String() {String.Empty, String.Empty}
        ' Starts at -1 so the first user-input row gets 0; for example, rows marker, fixed, marker
        ' get 0, -1, 1, and only the non-negative numbers become {n} placeholders in element 1.
        Dim iCSXH As Integer = -1     '参数序号
        For Each drHelpTable In dsZDStyle.Tables(1).Rows
            strBDSZ = drHelpTable("BDSZ").ToString
            If strBDSZ = USERINPUTVALUE Then
                iCSXH += 1
                astrCond = GetBBTJSQLCond(drHelpTable, iCSXH)
            Else
                astrCond = GetBBTJSQLCond(drHelpTable, -1)
            End If
            astrCXCond(0) &= astrCond(0)
            astrCXCond(1) &= astrCond(1)
        Next

        astrRet = New String() {String.Empty, String.Empty}
        ' Each fragment opens with its own connector. When one group is empty the other is used as
        ' is; otherwise each is wrapped in parentheses and joined with and. If both are empty, two
        ' empty strings are returned.
        If astrGLCond(0) = String.Empty Then
            astrRet(0) = astrCXCond(0) : astrRet(1) = astrCXCond(1)
        Else
            If astrCXCond(0) = String.Empty Then
                astrRet(0) = astrGLCond(0)
                astrRet(1) = astrGLCond(1)
            Else
                astrRet(0) = String.Format("({0}) and ({1})", astrGLCond(0), astrCXCond(0))
                astrRet(1) = String.Format("({0}) and ({1})", astrGLCond(1), astrCXCond(1))
            End If
        End If
        ' Removes the trailing space that every fragment pattern leaves.
        astrRet(0) = Trim(astrRet(0)) : astrRet(1) = Trim(astrRet(1))
        Return astrRet
    End Function


    ''' <summary>
    ''' 返回从过滤表中的过滤条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetGLTJSQLCond(ByRef dr As DataRow) As String()
        Dim drHT As DataRow = dr
        Dim strLJGX As String = drHT("LJGX").ToString
        Dim strZKH As String = drHT("ZKH").ToString
        Dim strZBDSBM As String = drHT("ZBDSBM").ToString
        Dim strZBDSM As String = drHT("ZBDSM").ToString
        Dim strZBDS As String = drHT("ZBDS").ToString
        Dim strZGL As String = drHT("ZGL").ToString
        Dim strYSF As String = drHT("YSF").ToString
        Dim strYBDSBM As String = drHT("YBDSBM").ToString
        Dim strYBDSM As String = drHT("YBDSM").ToString
        Dim strYBDS As String = drHT("YBDS").ToString
        Dim strYGL As String = drHT("YGL").ToString
        Dim strYKH As String = drHT("YKH").ToString
        Dim strZ, strY, strPatt As String
        drHT = Nothing

        ' Element 0 compares ZBDSBM.ZBDSM with YBDSBM.YBDSM using the operator from
        ' clsSQL.GetZDYSF. Element 1 compares ZBDS with YBDS using raw YSF. ZGL and YGL are
        ' appended directly after each side.
        Dim astrRet(1) As String

        '先用目的表定位，然后取源表的数据
        strZ = String.Format("{0} {1} {2}", String.Format("{0}.{1}{2}", strZBDSBM, strZBDSM, strZGL), clsSQL.GetZDYSF(strYSF), String.Format("{0}.{1}{2}", strYBDSBM, strYBDSM, strYGL))

        '源表定位，取目的表的数据
        strY = String.Format("{0} {1} {2}", String.Format("{0}{1}", strZBDS, strZGL), strYSF, String.Format("{0}{1}", strYBDS, strYGL))

        ' The slots are the connector, a space, ZKH text, the comparison, YKH text and a trailing
        ' space. Element 0 passes LJGX through clsSQL.GetXSLJF, while element 1 uses it unchanged.
        strPatt = "{0} {1}{2}{3} "

        '先用主表定位
        astrRet(0) = String.Format(strPatt, clsSQL.GetXSLJF(strLJGX), strZKH, strZ, strYKH)
        '从过滤表定位
        astrRet(1) = String.Format(strPatt, strLJGX, strZKH, strY, strYKH)

        Return astrRet
    End Function


    ''' <summary>
    ''' 从帮助表获取查询条件
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetBBTJSQLCond(ByRef dr As DataRow, ByVal iCSXH As Integer) As String()
        Dim drHT As DataRow = dr
        Dim strLJGX As String = drHT("LJGX").ToString
        Dim strZKH As String = drHT("ZKH").ToString
        Dim strBDSBM As String = drHT("BDSBM").ToString
        Dim strBDSM As String = drHT("BDSM").ToString
        Dim strBDS As String = drHT("BDS").ToString
        Dim strYSF As String = drHT("YSF").ToString
        Dim strBDSZ As String = drHT("BDSZ").ToString
        Dim strYKH As String = drHT("YKH").ToString
        drHT = Nothing
        Dim astrRet() As String = New String() {String.Empty, String.Empty}
        Dim strZ, strY, strPatt As String

        ' YSF serves as a format template, so it goes through clsString.Replace, with CHR(13) and
        ' a single quote as the other arguments, before any formatting.
        strYSF = clsString.Replace(strYSF, "CHR(13)", "'")

        '先用关键字定位, 1:帮助表对应的值 2:帮助表对应的替代值
        If clsString.IsStrContains(strYSF, "{1}") Then
            ' A template holding {1} takes two arguments, the column and the value. Element 0
            ' always receives the stored BDSZ value.
            strZ = String.Format(strYSF, String.Format("{0}.{1}", strBDSBM, strBDSM), strBDSZ)
            ' For a user-input row with iCSXH = 2, element 1 receives the literal text {2}, which
            ' is left to be filled in by a later String.Format.
            If iCSXH >= 0 Then
                strY = String.Format(strYSF, strBDS, "{" & iCSXH.ToString & "}")
            Else
                strY = String.Format(strYSF, strBDS, strBDSZ)
            End If
        Else
            ' A one-argument template receives only the column. Any other brace placeholder or
            ' unbalanced brace makes String.Format throw a FormatException.
            strZ = String.Format(strYSF, String.Format("{0}.{1}", strBDSBM, strBDSM))
            strY = String.Format(strYSF, strBDS)
        End If


        strPatt = "{0} {1}{2}{3} "
        astrRet(0) = String.Format(strPatt, clsSQL.GetXSLJF(strLJGX), strZKH, strZ, strYKH)
        astrRet(1) = String.Format(strPatt, strLJGX, strZKH, strY, strYKH)
        Return astrRet
    End Function

    ''' <summary>
    ''' 3. 返回提取数据SQL子句中的select
    ''' 1:select第一部分为主表在Word中
    ''' 2:select第二部分为帮助表在Word中
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetSQLSelect(ByVal dsDGStyle As DataSet) As String()

        ' A Nothing return means failure, and LastError holds the reason.
        If dsDGStyle Is Nothing OrElse dsDGStyle.Tables(0).Rows.Count = 0 Then
            m_strLastError = "样式表为空!" : Return Nothing
        End If

        Dim strRetFirst, strRetSecond As String
        Dim drStyle As DataRow = Nothing

        '返回第一部：主表
        strRetFirst = String.Empty
        '返回第二部：帮助
        strRetSecond = String.Empty

        ' Two rows A.x/B.p and A.y/B.q give "A.x, A.y" and "B.p as col0, B.q as col1"; the colK
        ' aliases follow row order.
        For k As Integer = 0 To dsDGStyle.Tables(0).Rows.Count - 1
            drStyle = dsDGStyle.Tables(0).Rows(k)
            '主表
            strRetFirst &= String.Format("{0}.{1}, ", drStyle.Item("BZWM").ToString, drStyle.Item("BZDZWM").ToString)
            '帮助
            strRetSecond &= String.Format("{0}.{1} as {2}, ", drStyle.Item("BYWM").ToString, drStyle.Item("BZDYWM").ToString, String.Format("col{0}", k.ToString))
            drStyle = Nothing
        Next

        strRetFirst = Trim(strRetFirst) : strRetSecond = Trim(strRetSecond)
        Dim intLastDH1, intLastDH2 As Integer

        ' After Trim, the last comma is the separator left after the final column, and removing it
        ' closes the list. The > 0 check skips removal when no comma is present.
        intLastDH1 = strRetFirst.LastIndexOf(",")
        intLastDH2 = strRetSecond.LastIndexOf(",")
        If intLastDH1 > 0 Then strRetFirst = Trim(strRetFirst.Remove(intLastDH1, 1))
        If intLastDH2 > 0 Then strRetSecond = Trim(strRetSecond.Remove(intLastDH2, 1))

        '取不重复的表名
        Dim astrFTMC() As Object = clsDataSource.GetDistinctColValue(dsDGStyle.Tables(0), "BZWM")
        ' The table lists for the from clause come from the distinct values of BZWM and BYWM.
        Dim astrBTMC() As Object = clsDataSource.GetDistinctColValue(dsDGStyle.Tables(0), "BYWM")

        If astrFTMC.Length = 0 Then
            m_strLastError = "表个数为0!" : Return Nothing
        End If

        Dim strFTable, strBTable As String
        ' The first distinct name seeds each list, and the loops below append the rest.
        strFTable = astrFTMC(0).ToString : strBTable = astrBTMC(0).ToString

        ' Each list is walked by its own count of distinct names.
        ' Tables are comma-joined, so any join must come from the condition.
        For k As Integer = 1 To astrFTMC.Length - 1
            strFTable &= String.Format(", {0}", astrFTMC(k).ToString)
        Next
        For k As Integer = 1 To astrBTMC.Length - 1
            strBTable &= String.Format(", {0}", astrBTMC(k).ToString)
        Next

        Dim astrRet(1), strPatt As String
        ' Element 0 selects from the BZWM tables and element 1 from the BYWM tables, each as a
        ' plain comma-separated list.
        strPatt = "select {0} from {1}"
        astrRet(0) = String.Format(strPatt, strRetFirst, strFTable)
        astrRet(1) = String.Format(strPatt, strRetSecond, strBTable)
        Return astrRet
    End Function


    ''' <summary>
    ''' 根据样式表生成数据表
    ''' </summary>
    Public Shared Function GetDataDSFromStyle(ByVal dsStyle As DataSet) As DataSet
        ' Produces a DataSet with one table of string columns, one per style row, named by BTZDM.
        ' Two rows with the same name make Columns.Add throw a DuplicateNameException.
        Dim dsZD As New DataSet()
        dsZD.Tables.Add(New DataTable())
        Dim dtZD As DataTable = dsZD.Tables(0)
        Dim drStyle As DataRow
        For Each drStyle In dsStyle.Tables(0).Rows
            dtZD.Columns.Add(New DataColumn(drStyle("BTZDM").ToString(), GetType(String)))
        Next
        dtZD = Nothing
        Return dsZD
    End Function


End Class
