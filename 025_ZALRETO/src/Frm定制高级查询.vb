Imports System.Xml
Imports DalteTia
Imports UICommon

''' <summary>
''' Provides a dialog for building a query filter as a list of condition rows, each made of a logic
''' operator, brackets, an expression chosen from a tree of query items, an operator and a value. On
''' load, the tree is filled from CXXM and an empty condition table is bound to the grid, with the
''' operator set from TJFH (or clsSQL when TJFH is unset) supplying the grid's bind sources. Rows
''' are added from tree leaves, edited in the grid, and checked by ValidateSQLCond before any output
''' is built. On OK, GetSQLCondFromDS turns each row into a display fragment and an SQL fragment,
''' joins them in row order, and publishes the results through XSSQLCond and SQLCond. Conditions can
''' be exported to an XML file with its schema and imported back, and an import is accepted only
''' when the schema matches and every row refers to an existing query item and known operators.
''' </summary>
Public Class Frm定制高级查询
    Inherits System.Windows.Forms.Form

    '查询项目数据集
    Private m_dsCXXM As DataSet
    '逻辑运算符数据集
    Private m_dsTJFH As DataSet

    '输出的查询条件(需解释使用)
    Private m_strXSSQLCond As String
    '输出的查询条件(已解释)
    Private m_strSQLCond As String

    '定制条件数据集
    Private m_dsCXTJ As DataSet

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    '查询项目数据集
    Public Property CXXM() As DataSet
        Get
            Return m_dsCXXM
        End Get
        Set(ByVal Value As DataSet)
            ' Beload reads the first table of this set, using its second column for the tree node
            ' text and its first column as the grouping value, so it must be assigned before the
            ' form loads.
            m_dsCXXM = Value
        End Set
    End Property

    '逻辑运算符数据集
    Public Property TJFH() As DataSet
        Get
            Return m_dsTJFH
        End Get
        Set(ByVal Value As DataSet)
            ' When left unassigned, Beload fills this from clsSQL.GetLJYSFDS(); its first two
            ' tables go to the grid as bind sources, and IsInTJFH searches every cell of every
            ' table.
            m_dsTJFH = Value
        End Set
    End Property

    '输出的查询条件(需解释使用)
    Public ReadOnly Property XSSQLCond() As String
        Get
            ' Set only when OK is pressed with at least one valid row, so after a zero-row OK it
            ' keeps its previous value, which is Nothing the first time.
            Return m_strXSSQLCond
        End Get
    End Property

    '输出的查询条件(已解释)
    Public ReadOnly Property SQLCond() As String
        Get
            ' Holds the SQL form built from the BDS codes and operator templates, and is set at
            ' the same moment as XSSQLCond.
            Return m_strSQLCond
        End Get
    End Property

    '获取定制条件数据集
    Private Function GetCondDS() As DataSet
        ' The column names, types and order here define the XML schema that ImportCond compares,
        ' so any change to them makes previously exported files fail that check.
        Dim objDS As New DataSet()
        Dim objDT As DataTable

        objDS.Tables.Add(New DataTable())
        objDT = objDS.Tables(0)

        '构造查询条件数据集
        objDT.Columns.Add(New DataColumn("XH", GetType(Integer)))
        '逻辑关系
        objDT.Columns.Add(New DataColumn("LJGX", GetType(String)))
        '左括号
        objDT.Columns.Add(New DataColumn("ZKH", GetType(String)))
        '表达式
        objDT.Columns.Add(New DataColumn("BDSM", GetType(String)))
        ' BDS stores the expression code taken from the tree node's Tag, while BDSM stores the
        ' text shown to the user; BDS has no style row in GetDGStyle, so it is not displayed.
        objDT.Columns.Add(New DataColumn("BDS", GetType(String)))
        '运算符
        objDT.Columns.Add(New DataColumn("YSF", GetType(String)))
        '表达式值
        objDT.Columns.Add(New DataColumn("BDSZ", GetType(String)))
        '右括号
        objDT.Columns.Add(New DataColumn("YKH", GetType(String)))

        objDT = Nothing

        Return objDS
    End Function

    '获取Datagrid显示格式数据集
    Private Function GetDGStyle() As DataSet
        Dim objRow As DataRow
        Dim objDS As DataSet
        Dim intColKD() As Integer
        Dim intColXSYS() As Integer
        Dim strColName(), strColCode() As String
        Dim strColSFKX(), strColSFWK() As String
        Dim strColYSSX() As String
        Dim strColYZTS() As String
        Dim strColYZBDS() As String
        Dim i As Integer

        ' Every array below is read at the same index i, so each must keep seven entries in this
        ' column order; the ZKH and YKH patterns allow only runs of "(" or ")", the same rule
        ' IsExpValidate applies to imported rows.
        strColName = New String() {"序号", "逻辑关系", "左括号", "表达式", _
          "运算符", "表达式值", "右括号"}
        strColCode = New String() {"XH", "LJGX", "ZKH", "BDSM", _
          "YSF", "BDSZ", "YKH"}

        '列宽度
        intColKD = New Integer() {40, 75, 60, 80, _
          80, 100, 60}
        '显示优先级
        intColXSYS = New Integer() {0, 3, 0, 0, _
          3, 0, 0}

        '默认大小或顺序
        strColYSSX = New String() {0, 0, "", "", 1, "", ""}

        '是否为空
        strColSFWK = New String() {"0", "1", "1", "1", "0", "1", "1"}

        '是否可修改
        strColSFKX = New String() {"0", "1", "1", "0", "1", "1", "1"}
        '需要通过正则表达式验证
        strColYZBDS = New String() {"", "", "^\(*$", "", "", "", "^\)*$"}

        '验证提示
        strColYZTS = New String() {"", "", "空或多个左括号", "", "", "", "空或多个右括号"}

        ' All style rows are given DGID "0", which matches the "0" passed to SetDGStyle in
        ' BindDataGrid.
        objDS = dgCXTJ.GetDGStyleDS()
        With objDS.Tables(0)
            For i = 0 To strColName.Length - 1
                objRow = .NewRow()
                With objRow
                    '网格序号
                    .Item("DGID") = "0"
                    '表头名
                    .Item("BTZWM") = strColName(i)
                    '表头代码
                    .Item("BTZDM") = strColCode(i)
                    '列宽度
                    .Item("BTKD") = intColKD(i)
                    '显示优先顺序
                    .Item("XSYS") = intColXSYS(i)
                    '隐藏或顺序
                    .Item("YSSX") = strColYSSX(i)
                    .Item("SFXS") = "1"
                    .Item("DQFS") = 0
                    ' 是否可修改
                    .Item("SFKX") = strColSFKX(i)
                    ' 是否为空
                    .Item("SFWK") = strColSFWK(i)
                    '正确表达式
                    .Item("YZBDS") = strColYZBDS(i)
                    '验正提示
                    .Item("YZTS") = strColYZTS(i)
                End With
                .Rows.Add(objRow)
            Next
        End With

        '使DataSet内容生效
        objDS.AcceptChanges()

        Return objDS
    End Function

    '获取查询条件的SQL语句
    Private Function GetSQLCond(ByVal strLJF As String, ByVal strZKH As String, _
      ByVal strBDSM As String, ByVal strBDS As String, ByVal strYSF As String, _
      ByVal strBDSZ As String, ByVal strYKH As String) As String()
        ' Element 0 is the display text and element 1 is the SQL text; YSF is a format template in
        ' which {0} takes the BDS code and an optional {1} takes the value.
        Dim strResult(1) As String
        Dim strLJF2, strYSF2 As String

        strResult(0) = String.Empty
        strResult(1) = String.Empty

        strLJF2 = clsSQL.GetXSLJF(strLJF)
        strYSF2 = clsSQL.GetXSYSF(strYSF)
        ' Only the SQL template has CHR(13) replaced by a single quote; the display operator
        ' strYSF2 was taken from the unreplaced text.
        strYSF = clsString.Replace(strYSF, "CHR(13)", "'")

        ' If the template after replacement were {0} = '{1}', with LJGX AND, ZKH "(", BDS NAME,
        ' value O'Neil and YKH ")", the SQL fragment would be "AND (NAME = 'O''Neil') ", because
        ' single quotes in the value are doubled.
        If clsString.IsStrContains(strYSF, "{1}") Then
            strResult(0) = String.Format("{0} {1}{2} {3} {4}{5} ", _
              strLJF2, strZKH, strBDSM, strYSF2, strBDSZ, strYKH)
            '组织SQL过滤条件
            strResult(1) = String.Format("{0} {1}{2}{3} ", _
              strLJF, strZKH, _
              String.Format(strYSF, strBDS, strBDSZ.Replace("'", "''")), strYKH)
        Else
            ' The template has no {1}, so BDSZ is left out of both strings even when the user
            ' typed a value.
            strResult(0) = String.Format("{0} {1}{2} {3}{4} ", _
              strLJF2, strZKH, strBDSM, strYSF2, strYKH)
            strResult(1) = String.Format("{0} {1}{2}{3} ", _
              strLJF, strZKH, _
              String.Format(strYSF, strBDS), strYKH)
        End If

        Return strResult
    End Function

    '开始加载
    Private Sub Beload()
        ' The order matters: BindDataGrid needs both m_dsCXTJ and m_dsTJFH. Any exception, for
        ' example when CXXM is unset, is shown as a warning and the form stays open without a
        ' bound grid.
        Try
            With tvCXXM
                .DataSource = m_dsCXXM
                ' ImportCond and IsExpValidate look only at the children of tvCXXM.Nodes(0), so
                ' they rely on the query items sitting directly under this first root.
                .GroupIndex = New Integer() {-1, 0}
                .GroupDisplayFiled = New String() {"查询项目", m_dsCXXM.Tables(0).Columns(1).ColumnName}
                .GroupValueFiled = New String(1, 0) {{""}, {m_dsCXXM.Tables(0).Columns(0).ColumnName}}
                .Initial()
                .ExpandAll()
            End With

            '获取空定制条件数据集
            m_dsCXTJ = GetCondDS()

            If m_dsTJFH Is Nothing Then
                '获取逻辑/运算符数据集
                m_dsTJFH = clsSQL.GetLJYSFDS()
            End If

            BindDataGrid()

        Catch objException As Exception
            MessageShow.ShowMsg(objException.Message, MessageShow.MsgStyle.Warning)
        End Try
    End Sub

    '绑定数据表格
    Private Sub BindDataGrid()
        Dim objDV As DataView

        '设置增删改
        objDV = m_dsCXTJ.Tables(0).DefaultView
        ' New rows can only come from AddTJ, because the view itself refuses new rows while
        ' deletes and edits are allowed.
        objDV.AllowNew = False
        objDV.AllowDelete = True
        objDV.AllowEdit = True
        objDV = Nothing

        With dgCXTJ
            ' The first call configures the grid completely. Later calls, after an import has
            ' replaced m_dsCXTJ, only rebind, and clearing DataSource first makes the grid pick up
            ' the new table's view.
            If .DataSource Is Nothing Then
                '禁止排序
                .AllowDGSorting = False
                .ReadOnly = False
                .StyleSaveFile = False
                .DataSource = m_dsCXTJ.Tables(0).DefaultView
                ' The grid receives the first two tables of the operator set, so m_dsTJFH must
                ' contain at least two tables.
                .BindDataSource = New Object() {m_dsTJFH.Tables(0), m_dsTJFH.Tables(1)}
                .SetDGStyle(GetDGStyle(), "0")
            Else
                .DataSource = Nothing
                .DataSource = m_dsCXTJ.Tables(0).DefaultView
            End If
        End With
    End Sub

    '增加条件
    Private Sub AddTJ()
        Dim objTN As System.Windows.Forms.TreeNode
        Dim objDataRow As DataRow

        ' Only leaf nodes are accepted. XH becomes the grid row count plus one, and the node's Tag
        ' must be an Object array whose first element is the expression code. The other columns
        ' stay DBNull, which ToString turns into an empty string for validation.
        objTN = tvCXXM.SelectedNode
        '判断是否是叶子节点
        If tvCXXM.IsLeafNode(objTN) Then
            With m_dsCXTJ.Tables(0)
                objDataRow = .NewRow()
                With objDataRow
                    .Item("XH") = dgCXTJ.RowCount + 1
                    .Item("BDSM") = objTN.Text
                    .Item("BDS") = DirectCast(objTN.Tag, Object())(0).ToString()
                End With
                .Rows.Add(objDataRow)
            End With
        Else
            MessageShow.ShowMsg("请选择查询项目. ", MessageShow.MsgStyle.Warning)
        End If
    End Sub

    '删除条件
    Private Sub DelTJ()
        Dim intRow As Integer

        ' CurrentRowIndex is negative when no row is current. Removing by this index matches the
        ' table row because sorting is disabled in BindDataGrid, and XH is then renumbered in
        ' order.
        intRow = dgCXTJ.CurrentRowIndex
        If intRow >= 0 Then
            m_dsCXTJ.Tables(0).Rows.RemoveAt(intRow)
            clsDataSource.SetColValue(m_dsCXTJ.Tables(0), "XH", clsDataSource.编号设置方式.有序)
        End If
    End Sub

    '获取查询条件的SQL语句(从数据集读取)
    Private Function GetSQLCondFromDS() As String()
        Dim objRow As DataRow
        Dim strLJF As String()
        Dim strSQLCond() As String

        '验证更改的数据是否合法
        If Not ValidateSQLCond() Then
            Return Nothing
        End If

        '将未保存更新的数据保存
        m_dsCXTJ.AcceptChanges()

        ReDim strLJF(1)
        ReDim strSQLCond(1)
        strSQLCond(0) = String.Empty
        strSQLCond(1) = String.Empty

        With m_dsCXTJ.Tables(0)
            For Each objRow In .Rows
                With objRow
                    strLJF = GetSQLCond(.Item("LJGX").ToString(), .Item("ZKH").ToString(), _
                      .Item("BDSM").ToString(), .Item("BDS").ToString(), .Item("YSF").ToString(), _
                      .Item("BDSZ").ToString(), .Item("YKH").ToString())
                    strSQLCond(0) += strLJF(0)
                    strSQLCond(1) += strLJF(1)
                End With
            Next
        End With

        ' Trimming removes the leading space from the first row (its LJGX must be empty) and the
        ' trailing space left by each fragment.
        strSQLCond(0) = Trim(strSQLCond(0))
        strSQLCond(1) = Trim(strSQLCond(1))

        Return strSQLCond
    End Function

    '验证定制条件的合法性
    Private Function ValidateSQLCond() As Boolean
        Dim objRow As DataRow
        Dim strYSF As String
        Dim strYSFZ As String
        Dim strLJF As String
        Dim strXH As String
        Dim strZKH As String
        Dim strYKH As String
        Dim intZKH As Integer
        Dim intYKH As Integer
        Dim intIndex As Integer
        Dim strNumRela() As String

        ' Commits any cell still being edited; if that fails, validation stops before reading the
        ' rows.
        If Not dgCXTJ.EndEdit数据表格() Then
            Return False
        End If

        '使DataSet内容生效
        m_dsCXTJ.AcceptChanges()

        intZKH = 0
        intYKH = 0
        ' If YSF contains any of these comparison symbols, as tested by clsString.Instrs, BDSZ
        ' must be non-empty and IsNumeric. For example, ">" with "12.5" passes and ">" with "abc"
        ' fails.
        strNumRela = New String() {">", ">=", "<", "<="}
        With m_dsCXTJ.Tables(0)
            '对该数据集进行轮循
            For intIndex = 0 To .Rows.Count - 1
                objRow = .Rows(intIndex)
                strLJF = objRow.Item("LJGX").ToString()
                strXH = objRow.Item("XH").ToString()
                strYSF = objRow.Item("YSF").ToString()
                strYSFZ = objRow.Item("BDSZ").ToString()

                '如果某行数据为数字判定
                If clsString.Instrs(strYSF, strNumRela) Then
                    '验证表达式值若为空
                    If strYSFZ = String.Empty Then
                        MessageShow.ShowMsg("数字运算的运算符对应的表达式值为空. ", MessageShow.MsgStyle.Warning)
                        Return False
                    Else
                        '验证该表达式值若为非数字则报错
                        If Not IsNumeric(strYSFZ) Then
                            MessageShow.ShowMsg("数字运算的运算符对应的表达式值为非数字. ", MessageShow.MsgStyle.Warning)
                            Return False
                        End If
                    End If
                End If

                '验证该行数据是否含有逻辑关系
                If intIndex = 0 Then
                    If strLJF <> String.Empty Then
                        MessageShow.ShowMsg("第1个条件不需要逻辑运算符. ", MessageShow.MsgStyle.Warning)
                        Return False
                    End If
                Else
                    '验证该行数据是否含有逻辑关系
                    If strLJF = String.Empty Then
                        MessageShow.ShowMsg(String.Format("第{0}个条件的逻辑运算符为空. ", strXH), MessageShow.MsgStyle.Warning)
                        Return False
                    End If
                End If

                strZKH = objRow.Item("ZKH").ToString()
                strYKH = objRow.Item("YKH").ToString()
                ' Bracket counts are running totals, and the right count is checked after each
                ' row. With "(" in row 1 and "))" in row 2 the totals become 1 and 2, so row 2 is
                ' rejected. Totals that are still unequal after the loop are rejected below.
                If strZKH <> String.Empty Then
                    intZKH += clsString.CountChr(strZKH, "("c)
                End If

                If strYKH <> String.Empty Then
                    intYKH += clsString.CountChr(strYKH, ")"c)
                    '验证是否右括号是否大于左括号
                    If intZKH < intYKH Then
                        MessageShow.ShowMsg(String.Format("第{0}个条件右括号多余左括号. ", strXH), MessageShow.MsgStyle.Warning)
                        Return False
                    End If
                End If
            Next

            '验证左右括号是否相等
            If intZKH <> intYKH Then
                MessageShow.ShowMsg("左右括号不相等. ", MessageShow.MsgStyle.Warning)
                Return False
            End If

            Return True

        End With
    End Function

    '显示查询条件
    Private Sub ShowSQLCond()
        Dim strSQLCon As String()

        ' Only the display string is shown; on failure the validation message has already been
        ' shown, so nothing else appears.
        strSQLCon = GetSQLCondFromDS()

        If strSQLCon IsNot Nothing Then
            MessageShow.ShowMsg(String.Format("定制条件为: {0}. ", _
              strSQLCon(0)), MessageShow.MsgStyle.Information)
        End If
    End Sub

    '导出查询条件
    Private Sub ExportCond()
        Dim strFilePath As String

        ' An empty path means the user cancelled. Writing the schema with the data is what lets
        ' ImportCond compare schemas, and the export handler runs ValidateSQLCond first.
        strFilePath = LocalSel.SaveFile("查询定制条件", "*.filter")

        If strFilePath <> String.Empty Then
            m_dsCXTJ.WriteXml(strFilePath, XmlWriteMode.WriteSchema)
            MessageShow.ShowMsg(String.Format("导出成功! " & vbNewLine & _
              "文件路径为:{0}. ", strFilePath), MessageShow.MsgStyle.Information)
        End If
    End Sub

    '导入查询条件
    Private Sub ImportCond()
        Dim strFilePath As String
        Dim dsCXTJ As DataSet

        '验证是否设定查询项目
        If tvCXXM.Nodes(0).Nodes Is Nothing Then
            MessageShow.ShowMsg("请设定查询项目. ", MessageShow.MsgStyle.Warning)
            Return
        End If

        '导入
        strFilePath = LocalSel.SelectFile("查询定制条件", "*.filter", "")

        If strFilePath <> String.Empty Then
            dsCXTJ = New DataSet()
            ' The reader refuses DTDs and resolves no external references while the file is read.
            Dim objSettings As New XmlReaderSettings()
            objSettings.DtdProcessing = DtdProcessing.Prohibit
            objSettings.XmlResolver = Nothing
            Try
                Using objReader As XmlReader = XmlReader.Create(strFilePath, objSettings)
                    dsCXTJ.ReadXml(objReader, XmlReadMode.ReadSchema)
                End Using
            Catch objException As Exception
                MessageShow.ShowMsg(objException.Message, MessageShow.MsgStyle.Warning)
                Return
            End Try
            ' The schema strings must be exactly equal, so any difference in tables or columns
            ' rejects the file. On success the current conditions are replaced wholesale by a
            ' copy, and the imported XH values are kept as they are.
            If dsCXTJ.GetXmlSchema() = m_dsCXTJ.GetXmlSchema() Then
                '验证导入的表达式是否存在
                If Not IsExpValidate(dsCXTJ) Then
                    Return
                End If
                m_dsCXTJ = dsCXTJ.Copy()
                BindDataGrid()
                MessageShow.ShowMsg(String.Format("导入[{0}]成功. ", strFilePath), MessageShow.MsgStyle.Information)
            Else
                MessageShow.ShowMsg("导入文件与要求数据格式不一致! ", MessageShow.MsgStyle.Warning)
            End If
        End If

    End Sub

    '验证导入的查询条件
    Private Function IsExpValidate(ByVal ds As DataSet) As Boolean
        Dim objRow As DataRow
        Dim objTN As System.Windows.Forms.TreeNode
        Dim blnCon As Boolean
        Dim strBDS As String
        Dim strBDSM As String

        ' For each row, the BDSM/BDS pair must match a child node's text and first Tag element.
        ' Then LJGX and YSF must pass IsInTJFH and the brackets must match the grid's patterns,
        ' and the first failure reports and returns False. An empty table passes.
        blnCon = False
        For Each objRow In ds.Tables(0).Rows
            blnCon = False
            With objRow
                strBDSM = .Item("BDSM").ToString()
                strBDS = .Item("BDS").ToString()
                '遍历查询项目,查找对应的表达式
                For Each objTN In tvCXXM.Nodes(0).Nodes
                    If objTN.Text = strBDSM AndAlso _
                    DirectCast(objTN.Tag, Object())(0).ToString() = strBDS Then
                        blnCon = True
                    End If
                Next
                '没找到对应的查询项目
                If Not blnCon Then
                    MessageShow.ShowMsg(String.Format("表达式[{0}]不属于查询项目. ", strBDSM), MessageShow.MsgStyle.Warning)
                    Return False
                End If
                '验证逻辑关系、运算符和括号
                If Not IsInTJFH(.Item("LJGX").ToString()) OrElse Not IsInTJFH(.Item("YSF").ToString()) OrElse _
                  Not System.Text.RegularExpressions.Regex.IsMatch(.Item("ZKH").ToString(), "^\(*$") OrElse _
                  Not System.Text.RegularExpressions.Regex.IsMatch(.Item("YKH").ToString(), "^\)*$") Then
                    MessageShow.ShowMsg(String.Format("表达式[{0}]的条件格式不正确. ", strBDSM), MessageShow.MsgStyle.Warning)
                    Return False
                End If
            End With
        Next

        Return True
    End Function

    '判断值是否属于逻辑/运算符数据集
    Private Function IsInTJFH(ByVal strValue As String) As Boolean
        Dim objDT As DataTable
        Dim objRow As DataRow
        Dim objCol As DataColumn

        ' An empty value counts as valid, since the first row's LJGX is always empty. Any other
        ' value is accepted if it equals a cell in any column of any table of the operator set.
        If strValue = String.Empty Then
            Return True
        End If
        For Each objDT In m_dsTJFH.Tables
            For Each objRow In objDT.Rows
                For Each objCol In objDT.Columns
                    If objRow.Item(objCol).ToString() = strValue Then
                        Return True
                    End If
                Next
            Next
        Next
        Return False
    End Function

    Private Sub mbi删除条件_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi删除条件.Click
        DelTJ()
    End Sub

    Private Sub mbi增加条件_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi增加条件.Click
        ' Adds the same condition row as a left double-click on the tree.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        AddTJ()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub mbi验证_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi验证.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If ValidateSQLCond() Then
            MessageShow.ShowMsg("定制条件合法. ", MessageShow.MsgStyle.Information)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub Frm定制高级查询_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Beload()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn关闭_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn关闭.Click
        Close()
    End Sub

    Private Sub ButtonItem1_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi查看定制条件.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ShowSQLCond()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub mbi导出_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi导出.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Export runs only after the conditions pass validation, so exported files hold conditions
        ' that passed ValidateSQLCond when written.
        If ValidateSQLCond() Then
            ExportCond()
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub mbi导入_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbi导入.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ImportCond()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub btn确定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn确定.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim strSQLCond As String()

        ' With no rows the dialog closes as OK without touching XSSQLCond or SQLCond. Otherwise it
        ' closes only when GetSQLCondFromDS succeeds, and stays open after a validation message.
        If dgCXTJ.RowCount = 0 Then
            Me.DialogResult = DialogResult.OK
            Close()
        Else
            strSQLCond = GetSQLCondFromDS()
            If strSQLCond IsNot Nothing Then
                '输出查询条件
                m_strXSSQLCond = strSQLCond(0)
                m_strSQLCond = strSQLCond(1)
                Me.DialogResult = DialogResult.OK
                Close()
            End If
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub tvCXXM_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvCXXM.MouseDoubleClick
        ' Only the left button adds a condition, through the same AddTJ path as the menu item.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            AddTJ()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub
End Class
