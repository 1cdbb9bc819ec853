' Edits, for one sheet, the parameters in Tables(0) and the SQL entries in Tables(1) of a DataSet
' that the caller supplies, shown in lvCS and lvSQL. DataSource and Sheet must be set before Load,
' because Load reads both tables and filters Tables(1) by BYXH equal to Sheet. Selecting a row
' copies its subitems into the edit fields. Add or Modify sets m_EditMode and unlocks the fields,
' and Update writes the fields back to m_lvCurSelItem or appends a new item. The DataSet is
' changed only when OK runs SaveToDS, which rebuilds both tables from the lists.
Imports DalteTia
Partial Public Class frm表页SQL

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

    Private m_iCurSheet As Integer
    Public Property Sheet() As Integer
        Get
            Return m_iCurSheet
        End Get
        Set(ByVal Value As Integer)
            m_iCurSheet = Value
        End Set
    End Property

    Private m_dsDataSrc As DataSet
    ''' <summary>
    ''' 数据源，调用者需设定
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DataSource() As DataSet
        Get
            Return m_dsDataSrc
        End Get
        Set(ByVal Value As DataSet)
            m_dsDataSrc = Value
        End Set
    End Property

    ''' <summary>
    ''' Column names for lvCS, in the order AddCS builds subitems: the parameter text, the type
    ''' label and the type index.
    ''' </summary>
    Private m_strCSCol() As String = New String() {"CS", "SJLXZWM", "SJLX"}
    ''' <summary>
    ''' 初始化ListView
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub IniLvSQL()
        ' Sets the filter on the shared DefaultView, so Tables(1) stays filtered to this sheet
        ' after Load.
        Dim strFilter As String = "BYXH=" & m_iCurSheet
        m_dsDataSrc.Tables(1).DefaultView.RowFilter = strFilter
        Me.lvSQL.AddItemToLv(m_dsDataSrc.Tables(1).DefaultView, m_strSQLCol)
    End Sub

    Private Sub IniLvCS()
        Me.lvCS.AddItemToLv(m_dsDataSrc.Tables(0), m_strCSCol)
    End Sub
    ''' <summary>
    ''' 添加一个参数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddCS()
        ' If the dialog is not confirmed, strCS stays empty and the method exits at the empty
        ' check below.
        Dim frm As New frm添加参数
        Dim strCS As String = String.Empty
        Dim iLX As Integer = 0
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            strCS = frm.txtCSM.Text.Trim
            iLX = frm.cboLX.SelectedIndex
        End If
        frm.Dispose()
        ' A combo with no selection gives -1, and this is treated like index 0, which falls to the
        ' Case Else label.
        If iLX = -1 Then iLX = 0
        Dim strLX As String = String.Empty
        Select Case iLX
            Case 1
                strLX = "日期型"
            Case 2
                strLX = "数字型"
            Case Else
                strLX = "字符型"
        End Select
        If strCS = String.Empty Then Exit Sub
        ' Removes every colon and adds a single leading one, so "a:b" and ":ab" both become ":ab"
        ' before the duplicate test on column 0.
        strCS = clsString.Replace(strCS, ":", String.Empty)
        strCS = ":" & Trim(strCS)
        If Me.lvCS.IsValContains(0, strCS) Then
            MessageShow.ShowMsg("参数已经存在!", MessageShow.MsgStyle.错误)
            Exit Sub
        End If
        Dim lvItem As ListViewItem = New ListViewItem
        lvItem.Text = strCS
        lvItem.SubItems.Add(strLX)
        ' The numeric index is stored as text beside its label, matching the SJLX column in
        ' m_strCSCol.
        lvItem.SubItems.Add(iLX)
        Me.lvCS.Items.Add(lvItem)
    End Sub

    Private Sub DelCS()
        If Me.lvCS.FocusedItem Is Nothing Then
            MessageShow.ShowMsg("没有要删除的项目!", MessageShow.MsgStyle.错误)
            Exit Sub
        End If
        If MessageShow.DelQuestion Then
            Me.lvCS.DeleteItems()
        End If
    End Sub

    Private Sub btnCSAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCSAdd.Click
        AddCS()
    End Sub

    Private Sub btnCSDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCSDel.Click
        DelCS()
    End Sub

    Private m_EditMode As DalteTia.修改模式

    Private Sub SetModiStau(ByVal str1 As String)
        ' Expects at least seven characters, one flag per position, each passed to
        ' CommonFun.GetBoolean. Position 0 sets whether the name, type, row-count, SQL and
        ' multi-page fields can be edited. Positions 1 to 6 enable Add, Modify, Update, Cancel,
        ' Delete and Clear in that order.
        Dim chrMode() As Char = str1.ToCharArray
        Me.txtBMC.ReadOnly = Not CommonFun.GetBoolean(chrMode(0))
        Me.comboBSJLX.Enabled = CommonFun.GetBoolean(chrMode(0))
        Me.chkMultiPage.Enabled = CommonFun.GetBoolean(chrMode(0))
        Me.txtZDHS.ReadOnly = Not (CommonFun.GetBoolean(chrMode(0)))
        Me.txtSQL.ReadOnly = Not (CommonFun.GetBoolean(chrMode(0)))

        Me.btnSQLAdd.Enabled = CommonFun.GetBoolean(chrMode(1))
        Me.btnSQLModi.Enabled = CommonFun.GetBoolean(chrMode(2))
        Me.btnSQLUpdate.Enabled = CommonFun.GetBoolean(chrMode(3))
        Me.btnSQLCancel.Enabled = CommonFun.GetBoolean(chrMode(4))
        Me.btnSQLDel.Enabled = CommonFun.GetBoolean(chrMode(5))
        Me.btnSQLClr.Enabled = CommonFun.GetBoolean(chrMode(6))

    End Sub
    Private Sub ClearTxt()
        Me.txtBMC.Text = String.Empty
        Me.comboBSJLX.Text = String.Empty
        Me.txtZDHS.Text = String.Empty
        Me.txtSQL.Text = String.Empty
    End Sub
    ''' <summary>
    ''' 显示数据
    ''' </summary>
    ''' <param name="lvItem"></param>
    ''' <remarks></remarks>
    Private Sub ShowData(ByRef lvItem As ListViewItem)
        If lvItem Is Nothing Then
            ClearTxt()
            Exit Sub
        End If
        ' Subitem indexes 0 to 4 follow the m_strSQLCol order BMC, BSQL, BLX, BZDHS, DYTC, which
        ' UpdateSQL and SaveToDS also use.
        With lvItem.SubItems
            Me.txtBMC.Text = .Item(0).Text
            Me.txtSQL.Text = .Item(1).Text
            ' BLX holds the combo index as text, as UpdateSQL writes it, and it is converted back
            ' to an integer here.
            Me.comboBSJLX.SelectedIndex = .Item(2).Text
            Me.txtZDHS.Text = .Item(3).Text
            Me.chkMultiPage.Checked = .Item(4).Text

        End With
    End Sub
    ''' <summary>
    ''' The row being shown or edited. ModiSQL, UpdateSQL and CancelSQL all read it.
    ''' </summary>
    Private m_lvCurSelItem As ListViewItem
    Private Sub ShowData()
        ' The focused item can be Nothing, and then the overload clears the fields.
        m_lvCurSelItem = Me.lvSQL.FocusedItem
        ShowData(m_lvCurSelItem)
        SetModiStau("0110010")
    End Sub
    ''' <summary>
    ''' 添加数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddSQL()
        ' Only the mode is recorded here; UpdateSQL creates the list item.
        m_EditMode = 修改模式.新建
        ClearTxt()
        SetModiStau("1001101")
    End Sub
    ''' <summary>
    ''' 修改数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ModiSQL()
        ' Edit works on the row last shown by ShowData, not on the current focus.
        If m_lvCurSelItem Is Nothing Then
            MessageShow.ShowMsg("没有要修改的项目!", MessageShow.MsgStyle.错误)
            Exit Sub
        End If
        m_EditMode = 修改模式.修改
        SetModiStau("1001101")
    End Sub
    ''' <summary>
    ''' 更新数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSQL()
        If CheckVal() = False Then Exit Sub
        Dim strRec() As String
        ' In edit mode the selected item's subitems are overwritten in place. In new mode a new
        ' item is built in the same column order and becomes the current row. No change reaches
        ' the DataSet yet.
        Select Case m_EditMode
            Case 修改模式.修改
                With m_lvCurSelItem.SubItems
                    .Item(0).Text = Me.txtBMC.Text
                    .Item(1).Text = Me.txtSQL.Text
                    .Item(2).Text = Me.comboBSJLX.SelectedIndex
                    .Item(3).Text = Me.txtZDHS.Text
                    .Item(4).Text = Me.chkMultiPage.Checked
                End With

            Case 修改模式.新建

                strRec = New String() {Me.txtBMC.Text, Me.txtSQL.Text, Me.comboBSJLX.SelectedIndex, Me.txtZDHS.Text, Me.chkMultiPage.Checked}
                m_lvCurSelItem = New ListViewItem(strRec)
                Me.lvSQL.Items.Add(m_lvCurSelItem)

        End Select
        SetModiStau("0110000")
    End Sub
    ''' <summary>
    ''' 取消更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CancelSQL()
        ' Restores the fields from the stored item. After a new entry that is the previous
        ' selection, or empty fields if none was shown.
        ShowData(m_lvCurSelItem)
        SetModiStau("0110010")
    End Sub
    ''' <summary>
    ''' 删除数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DelSQL()
        If Me.lvSQL.SelectedItems.Count = 0 Then
            MessageShow.ShowMsg("没有要删除的项目!", MessageShow.MsgStyle.错误)
            Exit Sub
        End If
        If MessageShow.DelQuestion Then
            Me.lvSQL.DeleteItems()
            ClearTxt()
            SetModiStau("0110010")
        End If
    End Sub
    ''' <summary>
    ''' 清空SQL
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearSQL()
        Me.txtSQL.Text = String.Empty
    End Sub
    ''' <summary>
    ''' 测试SQL
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TestSQL()
        Dim strSQL As String = Me.txtSQL.Text
        If String.IsNullOrEmpty(strSQL) Then
            MessageShow.ShowMsg("SQL语句为空!", MessageShow.MsgStyle.警告)
            Exit Sub
        End If
        ' The statement is sent as a one-element array. Any non-Nothing result counts as success,
        ' so a query that returns no rows still passes.
        If (DataAccess.MyDataAccess.GetDataFromDB(New String() {strSQL})) IsNot Nothing Then
            MessageShow.ShowMsg("测试成功!", MessageShow.MsgStyle.警告)
        Else
            Me.m_sLastError.Type = DalteTia.LogModule.消息类型.错误
            Me.m_sLastError.Message = "测试失败!"
            ' Detail text comes from DataAccess.MyDataAccess.LastError, so it describes the failed
            ' call just made.
            m_sLastError.DetailMsg = DataAccess.MyDataAccess.LastError.DetailMsg
            MessageShow.ShowMsg(m_sLastError)
        End If
    End Sub

    Private m_sLastError As DalteTia.LogModule.YWMessage
    ''' <summary>
    ''' 检查数据是否有效
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckVal() As Boolean
        ' An empty field becomes "0" before the numeric check, so the row limit defaults to zero.
        If Me.txtZDHS.Text = String.Empty Then Me.txtZDHS.Text = 0
        If Not CheckData.CheckData(Me.txtZDHS.Text, CheckData.chkDataType.数字, "") Then
            MessageShow.ShowMsg("最大行数请输入整数!", MessageShow.MsgStyle.错误)
            Return False
        End If
        Return True
    End Function

    Private Function SaveToDS() As Boolean
        Dim dtTable As DataTable
        Dim drRow As DataRow
        Try
            ' Tables(0) is emptied completely and rebuilt from lvCS.
            m_dsDataSrc.Tables(0).Clear()
            Me.lvCS.AddItemToDs(m_dsDataSrc.Tables(0), m_strCSCol)

            dtTable = m_dsDataSrc.Tables(1)
            ' Only this sheet's rows in Tables(1) are removed; rows for other BYXH values stay.
            clsDataSource.DeleteFilterRow(dtTable, "BYXH=" & m_iCurSheet, True)
            Dim iBXH As Integer = -1
            Dim lv As ListViewItem

            With Me.lvSQL
                For Each lv In .Items
                    drRow = m_dsDataSrc.Tables(1).NewRow
                    drRow.Item("BYXH") = m_iCurSheet
                    ' BXH numbers rows by list order from 0. For example, three SQL items give BXH
                    ' 0, 1 and 2, whatever BXH values they had when loaded.
                    iBXH = iBXH + 1
                    drRow.Item("BXH") = iBXH
                    For I As Integer = 0 To m_strSQLCol.Length - 1
                        drRow.Item(m_strSQLCol(I)) = lv.SubItems(I).Text
                    Next
                    m_dsDataSrc.Tables(1).Rows.Add(drRow)

                Next
            End With

            Return True
        Catch ex As Exception
            ' On any error the message is shown and False is returned, so btnOK_Click leaves the
            ' form open.
            MessageShow.ShowExceptionMsg(ex, 0)
            Return False
        End Try
    End Function


#Region " 事件 "


    Private Sub btnSQLAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLAdd.Click
        AddSQL()
    End Sub

    Private Sub btnSQLCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLCancel.Click
        CancelSQL()
    End Sub

    Private Sub btnSQLClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLClr.Click
        ClearSQL()
    End Sub

    Private Sub btnSQLDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLDel.Click
        DelSQL()
    End Sub

    Private Sub btnSQLModi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLModi.Click
        ModiSQL()
    End Sub

    Private Sub btnSQLUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLUpdate.Click
        UpdateSQL()
    End Sub

    ''' <summary>
    ''' Tables(1) column names matched by position to lvSQL subitems. BYXH and BXH are not listed
    ''' because SaveToDS sets them.
    ''' </summary>
    Private m_strSQLCol() As String = New String() {"BMC", "BSQL", "BLX", "BZDHS", "DYTC"}
    Private Sub frm表页SQL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IniLvCS()
        IniLvSQL()
        ' At start only Add is enabled. Modify, Update, Cancel, Delete and Clear wait for a
        ' selection or an edit.
        SetModiStau("0100000")
    End Sub

    Private Sub frm表页SQL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs on every close, whether the form closes after a successful save or through Cancel.
        CommonFun.ClearObj(m_dsDataSrc)
    End Sub

    Private Sub lvSQL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSQL.SelectedIndexChanged
        ShowData()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The form closes only when saving into the DataSet succeeds.
        If SaveToDS() Then
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-click uses m_lvCurSelItem, which the preceding selection change has already set
    ''' through ShowData.
    ''' </summary>
    Private Sub lvSQL_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSQL.DoubleClick
        ModiSQL()
    End Sub

    Private Sub btnTestSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestSQL.Click
        ' The wait cursor is shown while the test query runs and reset to the default afterwards.
        Cursor.Current = Cursors.WaitCursor

        TestSQL()
        Cursor.Current = Cursors.Default
    End Sub

#End Region

End Class
