' Adds right-click menus and overflow tooltips to the editable controls of a form. It also keeps
' per-control phrase lists and initial text in a DataSet backed by an XML file. The constructor
' loads that DataSet. SetFrmTxtMenu walks the control tree and attaches mouse handlers, and on
' each mouse-up SetTxtMenu builds a new ContextMenu from rows keyed by the root control's Name and
' the control's Name. The menu handlers then act on the menu's SourceControl. m_strCtlName is set
' when a menu is built and is later read by MenuItemSet and SetIniLanguage. Most handlers catch
' exceptions and store the text in m_strLastError.
Imports System.IO
Imports DalteTia
Imports UICommon

Public Class clsControlFun

    ''' <summary>
    ''' Shared by every instance, so a folder picked in one form's import dialog becomes the start
    ''' folder for all later imports; empty means start in My Documents.
    ''' </summary>
    Private Shared m_InitFilePath As String = String.Empty '导入导出目录互不影响
    ''' <summary>
    ''' Holds the text of the last exception caught by a handler; nothing here rethrows.
    ''' </summary>
    Private m_strLastError As String
    ''' <summary>
    ''' Path of the XML settings file, read in the constructor, rewritten by SetIniLanguage and
    ''' handed to frm设置常用语.
    ''' </summary>
    Private m_strSetFile As String
    ''' <summary>
    ''' Root control whose Name is the BDM value in every lookup and row written.
    ''' </summary>
    Private m_frm As Control
    ''' <summary>
    ''' Table 0 holds phrase rows and table 1 holds initial-text rows, both keyed by BDM and WBKM.
    ''' </summary>
    Private m_dsSet As DataSet
    ''' <summary>
    ''' Name of the control whose menu was built most recently; it stays empty until one menu has
    ''' been assigned.
    ''' </summary>
    Private m_strCtlName As String
    Private m_pToolTips As ToolTip
    ''' <summary>
    ''' Each control set up by SetCtlTxtMenu is added once, because of the Contains check.
    ''' </summary>
    Private m_lstControls As List(Of Control)

    Public Sub New(ByVal strFileName As String, ByRef frm As Control) '框架中是IWin32Window
        m_strSetFile = strFileName
        m_dsSet = GetDataSource(strFileName)
        m_frm = frm
        m_pToolTips = New ToolTip
        m_lstControls = New List(Of Control)
    End Sub

    ''' <summary>
    ''' Builds the empty two-table schema. In table 0, XSSX gives the menu order and SFXS=1 marks a
    ''' phrase as shown. Table 1 has one WBZ value per BDM and WBKM pair.
    ''' </summary>
    Private Function GetSetDS() As DataSet
        Dim pds As New DataSet
        '设置文本表
        pds.Tables.Add(New DataTable)
        With pds.Tables(0)
            .Columns.Add(New DataColumn("BDM", GetType(String)))
            .Columns.Add(New DataColumn("WBKM", GetType(String)))
            .Columns.Add(New DataColumn("XSSX", GetType(Int32)))
            .Columns.Add(New DataColumn("WBZ", GetType(String)))
            .Columns.Add(New DataColumn("BM", GetType(String)))
            .Columns.Add(New DataColumn("SFXS", GetType(Int32)))
        End With
        '设置初始语表
        pds.Tables.Add(New DataTable)
        With pds.Tables(1)
            .Columns.Add(New DataColumn("BDM", GetType(String)))
            .Columns.Add(New DataColumn("WBKM", GetType(String)))
            .Columns.Add(New DataColumn("WBZ", GetType(String)))
        End With
        Return pds
    End Function

    ''' <summary>
    ''' When the file exists, its DataSet is passed to clsDataSource.UpdateDataSet together with the
    ''' default schema before it is returned; otherwise the empty schema is used.
    ''' </summary>
    Private Function GetDataSource(ByVal strFileName As String) As DataSet
        Dim pdsDefault As DataSet = GetSetDS()
        If FileLib.IsFileExists(strFileName) Then
            Dim pds As New DataSet
            pds.ReadXml(strFileName)
            clsDataSource.UpdateDataSet(pds, pdsDefault)
            Return pds
        Else
            Return pdsDefault
        End If

    End Function

    ''' <summary>
    ''' Public entry point. Passing True also fills empty editable text controls with their stored
    ''' initial text. Big tips are set up after all menus.
    ''' </summary>
    Public Sub SetFrmTxtMenu(ByVal bIniLanguage As Boolean)
        SetFrmTxtMenu(m_frm, bIniLanguage)

        Dim pTips As New clsBigTipFun(m_frm)
        pTips.SetControlsBigTip(m_frm)

    End Sub

    ''' <summary>
    ''' Recurses through containers. DataGrid editors, DataGridView, TabControl pages and leaf
    ''' controls each get their own handling. For example, column 2 of grid "dgMain" gets an editor
    ''' named "dgMain_2", which is the WBKM key its phrases use.
    ''' </summary>
    Private Sub SetFrmTxtMenu(ByRef frm As Control, ByVal bIniLanguage As Boolean)
        For Each ctl As Control In frm.Controls
            ' The recursive branch takes only controls that have children and are not grids or tab
            ' controls; childless controls go to the later branches.
            If Not (TypeOf ctl Is DataGridView OrElse TypeOf ctl Is DataGrid OrElse TypeOf ctl Is TabControl OrElse ctl.Controls.Count <= 0) Then
                '--这种情况套下递归
                SetFrmTxtMenu(ctl, bIniLanguage)
            ElseIf TypeOf ctl Is DataGrid Then
                Dim pGrid As DataGrid = ctl
                ' Only the first table style's columns are used; a grid with no table styles is
                ' left alone.
                If pGrid.TableStyles.Count > 0 Then
                    Dim pColumn As DataGridColumnStyle = Nothing
                    Dim pEdit As Control
                    For i = 0 To pGrid.TableStyles(0).GridColumnStyles.Count - 1
                        pColumn = pGrid.TableStyles(0).GridColumnStyles(i)
                        pEdit = Nothing
                        If TypeOf pColumn Is DataGridTextBoxColumn Then
                            pEdit = CType(pColumn, DataGridTextBoxColumn).TextBox
                        ElseIf TypeOf pColumn Is DataGridComboBoxColumn Then
                            pEdit = CType(pColumn, DataGridComboBoxColumn).Combo
                        ElseIf TypeOf pColumn Is DataGridNBComboBoxColumn Then
                            pEdit = CType(pColumn, DataGridNBComboBoxColumn).Combo
                        End If
                        If pEdit IsNot Nothing Then
                            pEdit.Name = String.Format("{0}_{1}", pGrid.Name, i.ToString)
                            ' False here, so grid cell editors never receive initial text.
                            SetCtlTxtMenu(pEdit, False)
                        End If
                    Next
                End If
            ElseIf TypeOf ctl Is DataGridView Then
                '必须局部绑定，否则所有打开的该窗体的CTL都会取消事件绑定
                RemoveHandler ctl.MouseUp, AddressOf CtrlMouseUp
                ' Removing before adding keeps repeated walks from attaching the handler twice to
                ' the same grid.
                AddHandler ctl.MouseUp, AddressOf CtrlMouseUp
            ElseIf TypeOf ctl Is TabControl Then
                Dim pTab As TabControl = ctl
                ' Pages are walked last to first. With initial text on, each page is selected
                ' first, so with 3 pages it selects pages 2, 1, 0 and ends on the first page.
                For i = pTab.TabCount - 1 To 0 Step -1
                    If bIniLanguage Then
                        CType(ctl, TabControl).SelectedTab = pTab.TabPages(i)
                        SetFrmTxtMenu(pTab.TabPages(i), True)
                    Else
                        SetFrmTxtMenu(pTab.TabPages(i), False)
                    End If
                Next
                pTab = Nothing
            Else
                SetCtlTxtMenu(ctl, bIniLanguage)
            End If
        Next
    End Sub

    Private Sub SetCtlTxtMenu(ByRef ctl As Control, ByVal bIniLanguage As Boolean)
        If Not m_lstControls.Contains(ctl) Then m_lstControls.Add(ctl)

        '绑定大控件文本
        AddHandler ctl.MouseUp, AddressOf CtrlMouseUp
        AddHandler ctl.MouseMove, AddressOf CtrlMouseMove

        If TypeOf ctl Is TextBox Then
            SetCtlDefValue(ctl, bIniLanguage)
        ElseIf TypeOf ctl Is ComboBox OrElse TypeOf ctl Is DataGridNBComboBox Then
            ' DropDownList combos get no initial text. DropDown combos do. Simple combos match
            ' neither case.
            Select Case CType(ctl, ComboBox).DropDownStyle
                Case ComboBoxStyle.DropDownList
                    Return
                Case ComboBoxStyle.DropDown
                    SetCtlDefValue(ctl, bIniLanguage)
            End Select
        End If

    End Sub

    '右键
    Private Sub CtrlMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Runs on every mouse-up, so the menu is rebuilt from the current DataSet each time.
        Dim pctl As Control = sender
        ' Clearing first means a disabled combo or a read-only TextBox ends with no menu at all.
        pctl.ContextMenu = Nothing '删掉表格上该控件的System.Windows.Forms.ContextMenu
        If TypeOf pctl Is ComboBox Then
            Dim pcbo As ComboBox = CType(pctl, ComboBox)
            If pctl.Enabled Then
                ' DropDownList and DropDown make the same call, and SetTxtMenu picks their items.
                ' Simple combos get no menu.
                If pcbo.DropDownStyle = ComboBoxStyle.DropDownList Then
                    SetTxtMenu(m_frm.Name, pctl, m_dsSet, False)
                ElseIf pcbo.DropDownStyle = ComboBoxStyle.DropDown Then
                    SetTxtMenu(m_frm.Name, pctl, m_dsSet, False)
                End If
            End If
        ElseIf TypeOf pctl Is TextBox Then
            If Not CType(pctl, TextBox).ReadOnly Then
                SetTxtMenu(m_frm.Name, pctl, m_dsSet, False)
            End If
        ElseIf TypeOf pctl Is DataGridView Then
            Dim pDGV As DataGridView = CType(pctl, DataGridView)
            Dim pCell As DataGridViewCell = pDGV.CurrentCell
            ' A menu is attached only to the editing control of an editable current cell that is
            ' in edit mode. It is renamed like grid editors, for example "dgv1_3" for column 3.
            If pCell IsNot Nothing Then
                If Not pCell.ReadOnly Then
                    Dim pControl As Control = pDGV.EditingControl
                    If pControl IsNot Nothing Then
                        pControl.Name = String.Format("{0}_{1}", pDGV.Name, pCell.ColumnIndex.ToString)
                        SetTxtMenu(m_frm.Name, pControl, m_dsSet, False)
                    End If

                End If
            End If
        End If
    End Sub

    '鼠标移动显示完整内容
    Private Sub CtrlMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pctl As Control = sender
        Dim strText As String = String.Empty
        If TypeOf pctl Is TextBox Then
            Dim ptxt As TextBox = CType(pctl, TextBox)
            Dim bShow As Boolean = False '单行、有滚动条有可能看不到
            ' On a screen 800 pixels wide every TextBox qualifies. Otherwise a multiline box
            ' qualifies only with both scroll bars, and a single-line box always does.
            Select Case My.Computer.Screen.Bounds.Width
                Case 800
                    bShow = True
                Case Else
                    If ptxt.Multiline Then
                        If ptxt.ScrollBars = ScrollBars.Both Then
                            bShow = True
                        End If
                    Else
                        bShow = True
                    End If
            End Select
            If bShow Then
                strText = pctl.Text
            End If
        ElseIf TypeOf pctl Is ComboBox OrElse TypeOf pctl Is DataGridNBComboBox Then
            Dim pcbo As ComboBox = CType(pctl, ComboBox)
            Select Case pcbo.DropDownStyle
                Case ComboBoxStyle.DropDownList
                    ' A DropDownList shows the display text of its selected item, not Text.
                    strText = pcbo.GetItemText(pcbo.SelectedItem)
                Case ComboBoxStyle.DropDown
                    strText = pctl.Text
            End Select
        End If

        If Not String.IsNullOrEmpty(strText) Then
            ' The tooltip is set only when the measured text is wider than the control.
            If CtrlFun.GetTextWidth(strText, pctl) > pctl.Width Then
                m_pToolTips.SetToolTip(pctl, strText)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Menu order: edit commands for a TextBox, then phrases, then setup items for a TextBox or
    ''' DropDown combo, then the filter item for any combo. Phrase rows must match the form and
    ''' control name and have SFXS=1. They are sorted by XSSX, so XSSX 1 comes before XSSX 2.
    ''' </summary>
    Private Sub SetTxtMenu(ByVal strFrmName As String, ByRef ctl As Control, ByRef dsSet As DataSet, ByVal bIniLanguage As Boolean)
        Dim pRows() As DataRow                '表名_WBKM_SFXS
        Try
            Dim pContextMenu As New ContextMenu
            '加上不能编辑的控件
            If TypeOf ctl Is TextBox Then
                pContextMenu.MenuItems.Add("剪切(&X)", New EventHandler(AddressOf Cut))
                pContextMenu.MenuItems.Add("复制(&C)", New EventHandler(AddressOf Copy))
                pContextMenu.MenuItems.Add("粘贴(&V)", New EventHandler(AddressOf Paste))
                pContextMenu.MenuItems.Add("-")
                pContextMenu.MenuItems.Add("全选(&A)", New EventHandler(AddressOf SelectAll))
                pContextMenu.MenuItems.Add("-")
            End If
            '加上自定义常用语
            Dim strCondit As String = String.Format("BDM='{0}' and WBKM='{1}' and SFXS=1", strFrmName, ctl.Name)
            pRows = dsSet.Tables(0).Select(strCondit, "XSSX asc")
            Dim pMenu As MenuItem
            For Each pRow As DataRow In pRows
                pMenu = New MenuItem(pRow.Item("WBZ").ToString, New EventHandler(AddressOf MenuItemClick))
                pContextMenu.MenuItems.Add(pMenu)
            Next
            Dim bTrans As Boolean = False
            ' A separator follows the phrases only when there is at least one.
            If pRows.Length > 0 Then pContextMenu.MenuItems.Add("-")

            If TypeOf ctl Is TextBox OrElse (TypeOf ctl Is ComboBox AndAlso CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown) Then
                pContextMenu.MenuItems.Add("常用语设置", New EventHandler(AddressOf MenuItemSet))
                pContextMenu.MenuItems.Add("-")
                pContextMenu.MenuItems.Add("初始语设置", New EventHandler(AddressOf SetIniLanguage))
                pContextMenu.MenuItems.Add("-")
                pContextMenu.MenuItems.Add("从文本中导入", New EventHandler(AddressOf ImpFromTxtFile))
                bTrans = True
            End If

            '加入可编辑控件显示的菜单
            If TypeOf ctl Is ComboBox Then
                ' The extra separator goes in only when setup items came before the filter item.
                If bTrans Then
                    pContextMenu.MenuItems.Add("-")
                End If
                pContextMenu.MenuItems.Add("下拉值筛选", New EventHandler(AddressOf DataFilter))
            End If

            ' If anything above throws, this is skipped, and the control keeps the empty menu
            ' CtrlMouseUp left.
            ctl.ContextMenu = pContextMenu

            '设置过才赋值
            m_strCtlName = ctl.Name

        Catch ex As Exception
            m_strLastError = ex.ToString
        Finally

        End Try
    End Sub

    '设置默认值
    Private Sub SetCtlDefValue(ByRef ctl As Control, ByVal bIniLanguage As Boolean)
        Try
            ' Only enabled, editable controls with empty Text are filled, so text already present
            ' is never overwritten. An empty lookup changes nothing.
            If bIniLanguage Then
                Dim pstrValue As String = String.Empty
                If TypeOf ctl Is ComboBox Then
                    Dim pCbo As ComboBox = CType(ctl, ComboBox)
                    If ctl.Enabled AndAlso pCbo.DropDownStyle <> ComboBoxStyle.DropDownList AndAlso ctl.Text = String.Empty Then
                        pstrValue = GetIniLanugae(m_dsSet, ctl.Name)
                        If Not String.IsNullOrEmpty(pstrValue) Then
                            ctl.Text = pstrValue
                            ' The edit is committed after assignment, the same as when a phrase is
                            ' picked from the menu.
                            CtrlFun.EndCurrentEdit(ctl)
                        End If

                    End If

                ElseIf TypeOf ctl Is TextBox Then
                    Dim ptxt As TextBox = ctl
                    If ctl.Enabled AndAlso Not ptxt.ReadOnly AndAlso ctl.Text = String.Empty Then
                        pstrValue = GetIniLanugae(m_dsSet, ctl.Name)
                        If Not String.IsNullOrEmpty(pstrValue) Then
                            ctl.Text = pstrValue
                            CtrlFun.EndCurrentEdit(ctl)
                        End If

                    End If
                Else
                    '不被支持的控件

                End If

            End If

        Catch ex As Exception
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' The source control is checked again at click time, so a control that became disabled or
    ''' read-only after the menu was built is left unchanged.
    ''' </summary>
    Private Sub MenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pMenuItem As MenuItem = sender
        Dim ptxt As Control
        Try
            ptxt = pMenuItem.GetContextMenu.SourceControl
            If TypeOf ptxt Is ComboBox Then
                Dim pcbo As ComboBox = ptxt
                If Not (ptxt.Enabled AndAlso pcbo.DropDownStyle <> ComboBoxStyle.DropDownList) Then
                    Exit Sub
                End If
            ElseIf TypeOf ptxt Is TextBox Then
                Dim ptxtbox As TextBox = ptxt
                If Not (ptxt.Enabled AndAlso Not ptxtbox.ReadOnly) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            ' A DataGridTextBox also passes the TextBox check above. Its column index is the part
            ' after "_" in the name given by SetFrmTxtMenu, for example "dgMain_2" gives 2. The
            ' text is written to that column of the grid's current row.
            If TypeOf ptxt Is DataGridTextBox Then
                Dim pdatatxt As DataGridTextBox = ptxt
                pdatatxt.Text = pMenuItem.Text
                Dim strColIdx As String = pdatatxt.Name.Split("_")(1)
                Dim pDataGrid As DataGrid = pdatatxt.Parent
                pDataGrid.Item(pDataGrid.CurrentRowIndex, CInt(strColIdx)) = pMenuItem.Text
            Else
                ptxt.Text = pMenuItem.Text
                CtrlFun.EndCurrentEdit(ptxt)
            End If


        Catch ex As Exception
            m_strLastError = ex.ToString
        Finally


        End Try

    End Sub

    ''' <summary>
    ''' Loads a text file into the source control by joining its lines with CRLF and no trailing
    ''' break, so the lines "a" and "b" become "a", CRLF, "b".
    ''' </summary>
    Private Sub ImpFromTxtFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pmnu As MenuItem = sender
        Dim ptxt As Control
        Try
            ptxt = pmnu.GetContextMenu.SourceControl
            If ptxt Is Nothing Then Exit Sub
        Catch ex As Exception
            m_strLastError = ex.ToString
            Exit Sub
        End Try

        Dim pOpenFileDlg As New OpenFileDialog
        With pOpenFileDlg
            .Multiselect = False
            If String.IsNullOrEmpty(m_InitFilePath) Then
                .InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Else
                .InitialDirectory = m_InitFilePath
            End If
            .RestoreDirectory = True
            .Filter = "文本文档(*.txt)|*.txt"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim strFileName As String = .FileName
                '读取到文本控件中
                Dim pstrs() As String = FileLib.ReadFromFile(strFileName)
                ' An empty file leaves the control's text as it was, but its folder is still
                ' remembered below.
                If pstrs.Length > 0 Then
                    '换行连接
                    Dim pStr As New System.Text.StringBuilder
                    For i As Int32 = 0 To pstrs.Length - 1
                        pStr.Append(pstrs(i))
                        If i <> pstrs.Length - 1 Then pStr.Append(vbCrLf)
                    Next
                    ptxt.Text = pStr.ToString

                End If
                '保持到初始目录中
                m_InitFilePath = Path.GetDirectoryName(strFileName)
            End If
            .Dispose()
        End With

    End Sub

    '常用语设置
    Private Sub MenuItemSet(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pMenuItem As MenuItem = sender
        Dim ptxt As Control
        Try
            ptxt = pMenuItem.GetContextMenu.SourceControl
            If ptxt Is Nothing Then Exit Sub

        Catch ex As Exception
            m_strLastError = ex.ToString
            Exit Sub
        End Try

        Dim pSet As New frm设置常用语
        With pSet
            .FrmName = m_frm.Name
            .TxtName = m_strCtlName
            .SetFile = m_strSetFile
            .dsSet = m_dsSet
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                SetTxtMenu(m_frm.Name, ptxt, m_dsSet, False)
            End If
            .Dispose()
        End With
    End Sub

    Private Sub DataFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pMenu As MenuItem = sender
        Dim pCbo As ComboBox = pMenu.GetContextMenu.SourceControl
        '提供一个筛选窗体，用户输入关键字符，检索符合条件的记录，选择一个后返回

        Dim pDataFilter As New Frm下拉值筛选

        With pDataFilter
            .BindComboBox = pCbo
            ' If the filter form reports it did not load, it is disposed and nothing changes.
            If Not .Beloaded Then .Dispose() : Exit Sub

            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' DropDownList combos take the chosen value and DropDown combos take the chosen
                ' text; Simple combos are left unchanged.
                Select Case pCbo.DropDownStyle
                    Case ComboBoxStyle.DropDownList
                        pCbo.SelectedValue = .GetSelectedValue
                    Case ComboBoxStyle.DropDown
                        pCbo.Text = .GetSelectedText
                End Select
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Asks for the initial text of the last menu control, starting from the current value. Cancel
    ''' or an empty entry returns without changes. Otherwise the first matching table 1 row is
    ''' updated or a new one added, and the whole DataSet is written to the settings file with its
    ''' schema.
    ''' </summary>
    Private Sub SetIniLanguage(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strLanguage As String = String.Empty
        Try
            strLanguage = GetIniLanugae(m_dsSet, m_strCtlName)
            Dim pstr As String = InputBox("请输入初始语", "设置初始语", strLanguage)
            If pstr <> String.Empty Then
                strLanguage = pstr
            Else
                Exit Sub
            End If
            Dim strCondit As String = String.Format("BDM='{0}' and WBKM='{1}'", m_frm.Name, m_strCtlName)
            '如果有则更新
            Dim pRows() As DataRow = m_dsSet.Tables(1).Select(strCondit)
            If Not pRows Is Nothing AndAlso pRows.Length > 0 Then
                pRows(0).Item("WBZ") = strLanguage
            Else '无则增加
                With m_dsSet.Tables(1)
                    Dim pRow As DataRow = .NewRow
                    With pRow
                        .Item("BDM") = m_frm.Name
                        .Item("WBKM") = m_strCtlName
                        .Item("WBZ") = strLanguage
                    End With
                    .Rows.Add(pRow)
                End With
            End If
            '保存
            m_dsSet.AcceptChanges()
            FileLib.CreateDirectory(m_strSetFile)
            m_dsSet.WriteXml(m_strSetFile, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            m_strLastError = ex.ToString
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns WBZ of the first row for this form and control name, or an empty string when none
    ''' matches.
    ''' </summary>
    Private Function GetIniLanugae(ByRef dsSet As DataSet, ByVal strCtlName As String) As String
        Dim strLanguage As String = String.Empty
        Dim strCondit As String = String.Format("BDM='{0}' and WBKM='{1}'", m_frm.Name, strCtlName)
        Dim prows() As DataRow = dsSet.Tables(1).Select(strCondit)
        If prows Is Nothing OrElse prows.Length = 0 Then Return strLanguage
        strLanguage = prows(0).Item("WBZ").ToString
        Return strLanguage
    End Function

    ''' <summary>
    ''' When nothing is selected, everything is selected first, so Cut, Copy and Select All act on
    ''' the whole text.
    ''' </summary>
    Private Function GetSourceTextBox(ByVal sender As Object) As TextBox
        Dim pMnu As MenuItem = sender
        Dim ptxt As Control = pMnu.GetContextMenu.SourceControl
        If TypeOf ptxt Is TextBox Then
            Dim pTxtBox As TextBox = ptxt
            If pTxtBox.SelectionLength = 0 Then pTxtBox.SelectAll()
            Return pTxtBox
        Else
            Return Nothing
        End If
    End Function

    Private Sub Cut(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pTxtBox As TextBox = GetSourceTextBox(sender)
        If pTxtBox IsNot Nothing Then pTxtBox.Cut()
    End Sub

    Private Sub Copy(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pTxtBox As TextBox = GetSourceTextBox(sender)
        If pTxtBox IsNot Nothing Then pTxtBox.Copy()
    End Sub

    ''' <summary>
    ''' Does not use GetSourceTextBox, so an empty selection is not widened and pasting inserts at
    ''' the caret instead of replacing all text.
    ''' </summary>
    Private Sub Paste(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim pMnu As MenuItem = sender
        Dim ptxt As Control = pMnu.GetContextMenu.SourceControl
        If TypeOf ptxt Is TextBox Then
            Dim pTxtBox As TextBox = ptxt
            If pTxtBox IsNot Nothing Then pTxtBox.Paste()
        End If
    End Sub

    Private Sub SelectAll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pTxtBox As TextBox = GetSourceTextBox(sender)
        If pTxtBox IsNot Nothing Then pTxtBox.SelectAll()
    End Sub

End Class
