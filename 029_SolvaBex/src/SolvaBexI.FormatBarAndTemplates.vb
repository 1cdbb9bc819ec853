' Drives the spreadsheet form's formatting toolbar and status bar, and the side panel that manages
' report categories and report files. Toolbar clicks push formatting into the current cell through
' m_clsCell, while MyCell_SelChanged and the TimerUndo tick read state back to set button, menu
' and status-bar states. Categories are subdirectories of m_sCellPath shown in comTJLB, and each
' report is a .cll file, with an .xml file beside it, listed by bare name in lst统计表. Selecting a
' list item opens the file through OpenSelCell, and m_iLastSelIndex records the open index so a
' repeated selection is skipped; the paths that change category, rename or delete reset it to -1
' so the next selection reopens. FontFlag is shared between the font combo boxes and the selection
' handler.
Imports CommonIntegrity
Imports DalteTia.FileLib
Imports DalteTia.MessageShow
Imports System.IO

Partial Public Class SolvaBexI
    Inherits System.Windows.Forms.Form

    '右键菜单
    Public Enum 右键菜单
        单元格菜单 = 1
        行头菜单
        列头菜单
        表页菜单 = 5
        单元格 = 单元格菜单
        行号 = 行头菜单
        列号 = 列头菜单
        表格工具 = 表页菜单
    End Enum

    ''' <summary>
    ''' Dispatches on the button's ToolTipText, so changing a tooltip breaks its action. For toggle
    ''' buttons, Pushed already holds the new state when the click arrives, so it decides whether a
    ''' style is switched on or off.
    ''' </summary>
    Private Sub ToolBarFormat_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarFormat.ButtonClick

        Select Case e.Button.ToolTipText
            Case "粗体"

                If e.Button.Pushed Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, False)
                End If

            Case "斜体"

                If e.Button.Pushed Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, False)
                End If


            Case "下划线"

                If e.Button.Pushed Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, False)
                End If

            Case "背景色"

                m_clsCell.SetBackColor()

            Case "字体色"

                m_clsCell.SetTxtColor()

            Case "折行显示"

                If e.Button.Pushed Then
                    m_clsCell.SetTextStyle(CellOperation.文本风格.多行显示)
                Else
                    m_clsCell.SetTextStyle(CellOperation.文本风格.普通)
                End If

            ' Horizontal alignment is added to the cell's current vertical part from GetAlignH
            ' (the getter MyCell_SelChanged compares with the top, middle and bottom values), so
            ' only the horizontal part changes. The other two horizontal buttons are released
            ' first so at most one stays pushed; releasing this one sends 默认 plus the vertical
            ' part.
            Case "居左"

                If e.Button.Pushed Then

                    ToolBCenter.Pushed = False
                    ToolBRight.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居左对齐 + m_clsCell.GetAlignH)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
                End If

            Case "水平居中"

                If e.Button.Pushed Then

                    ToolBLeft.Pushed = False
                    ToolBRight.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.水平居中 + m_clsCell.GetAlignH)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
                End If

            Case "居右"

                If e.Button.Pushed Then

                    ToolBLeft.Pushed = False
                    ToolBCenter.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居右对齐 + m_clsCell.GetAlignH)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
                End If

            ' Mirror of the horizontal cases: the vertical value is added to the current
            ' horizontal part from GetAlignW, and the other two vertical buttons are released so
            ' only one stays pushed.
            Case "居上"

                If e.Button.Pushed Then

                    ToolBMid.Pushed = False
                    ToolBDown.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居上对齐 + m_clsCell.GetAlignW)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
                End If

            Case "垂直居中"

                If e.Button.Pushed Then

                    ToolBUp.Pushed = False
                    ToolBDown.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.垂直居中 + m_clsCell.GetAlignW)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
                End If


            Case "居下"

                If e.Button.Pushed Then

                    ToolBUp.Pushed = False
                    ToolBMid.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居下对齐 + m_clsCell.GetAlignW)
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
                End If

            Case "网格线"
                ' The combo index is shifted by two before being passed on: index 0 sends 2, index
                ' 3 sends 5, and no selection (-1) sends 1.
                m_clsCell.DrawNet(CellOperation.绘画类型.网格线, ComboImage.SelectedIndex + 2)

            Case "抹网格线"
                m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)

        End Select

    End Sub

    ''' <summary>
    ''' Lays the grid out to the right of a fixed 240-pixel strip, from the bottom of ToolBarFormat
    ''' down to StandardBar, overlapping it by 5 pixels. With a client height of 600, the toolbar at
    ''' Y 30 and 28 high, and StandardBar 22 high, the grid is 600 - 30 - 28 - 22 + 5 = 525 high.
    ''' lst統計表 keeps its width and top and is stretched to the same bottom edge.
    ''' </summary>
    Private Sub SolvaBex_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        MyCell.Location = New System.Drawing.Point(240, ToolBarFormat.Location.Y + ToolBarFormat.Size.Height)
        MyCell.Size = New System.Drawing.Size(ClientSize.Width - 240, ClientSize.Height - ToolBarFormat.Location.Y - ToolBarFormat.Size.Height - StandardBar.Size.Height + 5)
        lst统计表.Size = New System.Drawing.Size(lst统计表.Size.Width, ClientSize.Height - lst统计表.Location.Y - StandardBar.Size.Height + 5)
    End Sub

    ''' <summary>
    ''' Brings the toolbar in line with the newly selected cell (e.newcol, e.newrow): page-break
    ''' toggles, alignment, font name and size, font styles and wrap mode. Setting Pushed in code
    ''' does not raise ButtonClick, so nothing is written back to the cell here.
    ''' </summary>
    Private Sub MyCell_SelChanged(ByVal sender As Object, ByVal e As AxCELL50Lib._DCell2000Events_SelChangedEvent) Handles MyCell.SelChanged
        Dim AlignH As CellOperation.对齐方式
        '设置工具超分页状态
        If MyCell.IsColPageBreak(e.newcol) Then
            ToolBApeak.Pushed = True
        Else
            ToolBApeak.Pushed = False
        End If

        If MyCell.IsRowPageBreak(e.newrow) Then
            ToolBLevel.Pushed = True
        Else
            ToolBLevel.Pushed = False
        End If
        '设置工具条居正状态
        Select Case m_clsCell.GetAlignW(e.newcol, e.newrow)
            ' Any alignment value other than these four leaves the three horizontal buttons as
            ' they were.
            Case CellOperation.对齐方式.默认
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False
            Case CellOperation.对齐方式.居左对齐
                ToolBLeft.Pushed = True
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False
            Case CellOperation.对齐方式.居右对齐
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = True
            Case CellOperation.对齐方式.水平居中
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = True
                ToolBRight.Pushed = False
        End Select

        '设置工具条居正状态
        AlignH = m_clsCell.GetAlignH(e.newcol, e.newrow)
        ' Same treatment for the vertical part; a value matching none of the four branches leaves
        ' the three vertical buttons unchanged.
        If AlignH = CellOperation.对齐方式.默认 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = False
            ToolBDown.Pushed = False
        ElseIf AlignH = CellOperation.对齐方式.居上对齐 Then
            ToolBUp.Pushed = True
            ToolBMid.Pushed = False
            ToolBDown.Pushed = False
        ElseIf AlignH = CellOperation.对齐方式.居下对齐 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = False
            ToolBDown.Pushed = True
        ElseIf AlignH = CellOperation.对齐方式.垂直居中 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = True
            ToolBDown.Pushed = False
        End If

        '设置字体,FontFlag用于防止用键盘录入字号时，在未完成时就设字体.
        If FontFlag Then
            ' Skipped while FontFlag is False, that is between a mouse press on a font combo box
            ' and its losing focus, so text being typed there is not overwritten by the cell's
            ' current values.
            ComBoxSize.Text = m_clsCell.GetFontSize(e.newcol, e.newrow)
            ComBoxFont.Text = m_clsCell.GetFontName(e.newcol, e.newrow)
        End If

        If m_clsCell.GetFontStyle(CellOperation.字体样式.普通, e.newcol, e.newrow) Then
            ToolBBig.Pushed = False
            ToolBInclined.Pushed = False
            ToolBLine.Pushed = False
        End If


        ' Each style is read separately, so bold, italic and underline can all show pushed at
        ' once.
        If m_clsCell.GetFontStyle(CellOperation.字体样式.粗体, e.newcol, e.newrow) Then
            ToolBBig.Pushed = True
        Else
            ToolBBig.Pushed = False
        End If


        If m_clsCell.GetFontStyle(CellOperation.字体样式.斜体, e.newcol, e.newrow) Then
            ToolBInclined.Pushed = True
        Else
            ToolBInclined.Pushed = False
        End If


        If m_clsCell.GetFontStyle(CellOperation.字体样式.下划线, e.newcol, e.newrow) Then
            ToolBLine.Pushed = True
        Else
            ToolBLine.Pushed = False
        End If

        ' Only 多行显示 presses the wrap button; any other text style releases it.
        If m_clsCell.GetTextStyle(e.newcol, e.newrow) = CellOperation.文本风格.多行显示 Then
            ToolBShow.Pushed = True
        Else
            ToolBShow.Pushed = False
        End If

    End Sub

    ''' <summary>
    ''' Polls on each tick instead of reacting to events: undo and redo availability, clipboard
    ''' contents and the selection summary in the status bar are all recomputed from MyCell every
    ''' time.
    ''' </summary>
    Private Sub TimerUndo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerUndo.Tick


        ' A state of 1 enables the item and any other value disables it. Image indexes 29 and 27
        ' are the enabled and disabled pictures for undo, 30 and 28 for redo.
        If MyCell.GetUndoState = 1 Then

            mbiEditUnDo.Enabled = True
            ToolBUndo.ImageIndex = 29
            ToolBUndo.Enabled = True

        Else

            mbiEditUnDo.Enabled = False
            ToolBUndo.ImageIndex = 27
            ToolBUndo.Enabled = False

        End If

        If MyCell.GetRedoState = 1 Then

            mbiEditRedo.Enabled = True
            ToolBGoon.ImageIndex = 30
            ToolBGoon.Enabled = True

        Else

            mbiEditRedo.Enabled = False
            ToolBGoon.ImageIndex = 28
            ToolBGoon.Enabled = False

        End If

        '复制,粘贴按钮
        If Clipboard.GetDataObject()?.GetDataPresent(DataFormats.Text) Then
            ' Reached only when the clipboard holds text. The ?. operator makes the condition
            ' Nothing when GetDataObject returns Nothing, and If treats Nothing as False, so the
            ' disabling branch runs. The paste and selective-paste items of the main menu and the
            ' three context menus are switched together.
            mbiEditPaste.Enabled = True
            mbiEditSelPaste.Enabled = True
            CmbiPlaster.Enabled = True
            CmbiSelectP.Enabled = True
            RmbiPaste.Enabled = True
            RmbiSelPaste.Enabled = True
            OmbiPaste.Enabled = True
            OmbiSelPaste.Enabled = True
        Else
            mbiEditPaste.Enabled = False
            mbiEditSelPaste.Enabled = False
            CmbiPlaster.Enabled = False
            CmbiSelectP.Enabled = False
            RmbiPaste.Enabled = False
            RmbiSelPaste.Enabled = False
            OmbiPaste.Enabled = False
            OmbiSelPaste.Enabled = False
        End If

        ' Fills the form fields StartCol, StartRow, EndCol and EndRow with the current selection;
        ' the value shown next comes from the top-left cell alone.
        MyCell.GetSelectRange(StartCol, StartRow, EndCol, EndRow)

        ' The value is tagged by its data type; anything neither text nor number is shown as
        ' empty.
        If MyCell.GetCellDataType(StartCol, StartRow, MyCell.GetCurSheet()) = CellOperation.数据类型.字符型数据 Then
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & MyCell.GetCellString(StartCol, StartRow, MyCell.GetCurSheet) & "(字符)"
        ElseIf MyCell.GetCellDataType(StartCol, StartRow, MyCell.GetCurSheet()) = CellOperation.数据类型.数值型数据 Then
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & MyCell.GetCellDouble(StartCol, StartRow, MyCell.GetCurSheet) & "(数值)"
        Else
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & "(空值)"
        End If

        SBarPal1.Text = MyCell.CellToLabel(StartCol, StartRow) & ":" & MyCell.CellToLabel(EndCol, EndRow)

        ' Counts are inclusive: a selection from row 2 to row 4 in a single column reads 3行×1列.
        ' Subtraction and addition bind tighter than &, so each count is computed before being
        ' joined.
        SBarPal2.Text = EndRow - StartRow + 1 & "行×" & EndCol - StartCol + 1 & "列"

        dblWidths = 0
        dblHeights = 0

        ' Sums widths and heights across the selection in the unit picked by UnitFlag: when set,
        ' GetColWidth and GetRowHeight are called with mode 1 and added as they are; otherwise
        ' mode 0 is used and each value divided by 10. Two columns with mode-0 widths 250 and 300
        ' give 25 + 30 = 55.
        For i = StartCol To EndCol
            If UnitFlag Then
                dblWidths = dblWidths + MyCell.GetColWidth(1, i, MyCell.GetCurSheet)
            Else
                dblWidths = dblWidths + MyCell.GetColWidth(0, i, MyCell.GetCurSheet) / 10
            End If
        Next

        For i = StartRow To EndRow
            If UnitFlag Then
                dblHeights = dblHeights + MyCell.GetRowHeight(1, i, MyCell.GetCurSheet)
            Else
                dblHeights = dblHeights + MyCell.GetRowHeight(0, i, MyCell.GetCurSheet) / 10
            End If
        Next

        SBarPal3.Text = "宽:" & dblWidths & " 高:" & dblHeights

    End Sub


    ''' <summary>
    ''' Right-clicking the size panel opens ContextMenuStats with TmbiPels or TmbiMm checked to
    ''' match UnitFlag, the flag that picks the unit for the tick handler's width and height totals.
    ''' Other panels and left clicks do nothing.
    ''' </summary>
    Private Sub StatusBar_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar.PanelClick

        If e.StatusBarPanel Is SBarPal3 Then

            If e.Button = Windows.Forms.MouseButtons.Right Then

                If UnitFlag Then
                    TmbiPels.Checked = True
                    TmbiMm.Checked = False
                Else
                    TmbiMm.Checked = True
                    TmbiPels.Checked = False
                End If

                ' PointToClient turns the screen cursor position into form coordinates, so the
                ' menu opens at the cursor.
                ContextMenuStats.Show(Me, PointToClient(Control.MousePosition))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clearing FontFlag on mouse-down stops MyCell_SelChanged from rewriting the combo text while
    ''' a size is being typed; LostFocus sets it back.
    ''' </summary>
    Private Sub ComBoxSize_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComBoxSize.MouseDown
        FontFlag = False
    End Sub

    Private Sub ComBoxSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxSize.LostFocus
        FontFlag = True
    End Sub

    ''' <summary>
    ''' Same guard as for the size box, applied to the font name box.
    ''' </summary>
    Private Sub ComBoxFont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComBoxFont.MouseDown
        FontFlag = False
    End Sub

    Private Sub ComBoxFont_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.LostFocus
        FontFlag = True
    End Sub

    Private Sub btnADD_LB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnADD_LB.Click
        AddTJLB()
    End Sub

    Private Sub btn_DEL_LB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DEL_LB.Click
        DelTJLB()
    End Sub

    '报表
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Disabling btnAdd is what marks add mode: ModiTJCell checks which of btnAdd and btnModify
        ' is disabled to choose between adding and renaming. The text box is cleared for a new
        ' name.
        Me.btnAdd.Enabled = False
        Me.btnModify.Enabled = True
        Me.txtAdd.ReadOnly = False
        Me.txtAdd.Focus()
        Me.txtAdd.Text = ""
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        ' Disabling btnModify marks rename mode for ModiTJCell; the box is prefilled with the
        ' selected name when there is one.
        Me.btnModify.Enabled = False
        Me.btnAdd.Enabled = True
        Me.txtAdd.ReadOnly = False
        If Me.lst统计表.SelectedIndex >= 0 Then
            Me.txtAdd.Text = Me.lst统计表.SelectedItem
        End If
        Me.txtAdd.Focus()
    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        DelTJCell()
    End Sub

    Private Sub txtAdd_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAdd.KeyPress
        ' Enter commits only while the box is editable; the box turns read-only afterwards even
        ' when ModiTJCell rejected the name, so another Add or Modify click is needed to retry.
        If e.KeyChar = ChrW(Keys.Enter) AndAlso Not Me.txtAdd.ReadOnly Then
            ModiTJCell()
            Me.txtAdd.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user picks an item, not when code sets
    ''' SelectedIndex, so the code paths that select a category themselves call GetTJCell.
    ''' </summary>
    Private Sub comTJLB_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comTJLB.SelectionChangeCommitted
        m_iLastSelIndex = -1  '表单类别变化,m_iLastSelIndex如果不置为-1,有可能会影响相同表单的加载
        GetTJCell()
    End Sub

    '刷新查询结果树
    Private Sub Get统计表()

        '统计表单
        '-----------------------------------------------------------
        Me.lst统计表.Items.Clear()

        ' Lists files matching m_FilePat in the selected category folder, in reverse of the order
        ' Directory.GetFiles returns, keeping only the part between the last backslash and the
        ' last dot, so a path ending in \cat\a.cll becomes a. Selecting index 0 raises
        ' SelectedIndexChanged, which opens that file.
        If Me.comTJLB.Items.Count > 0 AndAlso Me.comTJLB.SelectedIndex > -1 Then

            m_sCurTJLB = Me.comTJLB.SelectedItem
            Dim str_Files() As String = Directory.GetFiles(m_sCellPath & m_sCurTJLB & "\", m_FilePat)

            If str_Files.Length > 0 Then
                For i As Integer = str_Files.Length - 1 To 0 Step -1
                    Dim idx1 As Integer = str_Files(i).LastIndexOf("\") + 1
                    Dim idx2 As Integer = str_Files(i).LastIndexOf(".")
                    Me.lst统计表.Items.Add(str_Files(i).Substring(idx1, idx2 - idx1))
                Next
                Me.lst统计表.SelectedIndex = 0
            Else
                Me.txtAdd.Text = ""
            End If

        Else
            m_sCurTJLB = ""
        End If

    End Sub

    '读取统计类别
    Private Sub Get统计类别()

        ' Creates the root folder on first use so GetDirectories does not fail on a missing path.
        ' Subfolder names are appended in reverse order without clearing comTJLB first, then the
        ' first is selected and its files listed through Get统计表.
        If Not System.IO.Directory.Exists(m_sCellPath) Then
            System.IO.Directory.CreateDirectory(m_sCellPath)
        End If

        Dim str_dir() As String
        str_dir = Directory.GetDirectories(m_sCellPath)
        Dim icount As Integer = str_dir.Length - 1
        If icount > -1 Then
            For i As Integer = icount To 0 Step -1
                Dim idx As Integer = str_dir(i).LastIndexOf("\") + 1
                Me.comTJLB.Items.Add(str_dir(i).Substring(idx))
            Next
            Me.comTJLB.SelectedIndex = 0
            Get统计表()
        End If

    End Sub

    Private Sub lst统计表_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst统计表.SelectedIndexChanged
        OpenSelCell()
    End Sub

    ''' <summary>
    ''' 读取统计类别
    ''' </summary>
    Private Sub GetTJLB()
        ' Rebuilds the category combo from the subfolders of m_sCellPath between BeginUpdate and
        ' EndUpdate so it repaints once; a Nothing result leaves it empty. GetTJCell is called
        ' directly because setting SelectedIndex in code raises no SelectionChangeCommitted.
        DalteTia.FileLib.CreateDirectory(m_sCellPath)
        Dim strs() As String = DalteTia.FileLib.GetDirectories(m_sCellPath, False)
        With Me.comTJLB
            .BeginUpdate()
            .Items.Clear()
            If Not strs Is Nothing Then
                .Items.AddRange(strs)
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                    GetTJCell()
                End If
            End If
            .EndUpdate()
        End With
    End Sub
    ''' <summary>
    ''' 读取统计表单
    ''' </summary>
    Private Sub GetTJCell()
        ' The list is cleared before any early exit, so no category or a Nothing file list leaves
        ' it empty. The other methods here append .cll and .xml to the items, so they are used as
        ' bare names. Setting SelectedIndex to 0 raises SelectedIndexChanged and opens the first
        ' file.
        Me.lst统计表.Items.Clear()
        If Me.comTJLB.SelectedIndex < 0 Then Exit Sub
        Dim tjlb As String = Me.comTJLB.SelectedItem.ToString
        Dim strs() As String = DalteTia.FileLib.GetFiles(m_sCellPath & tjlb, ".cll", False)
        If strs Is Nothing Then Exit Sub
        With Me.lst统计表
            .BeginUpdate()
            .Items.AddRange(strs)
            .EndUpdate()
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub

    Private Sub AddTJLB()
        ' A cancelled InputBox ends the method here. The duplicate check is an exact,
        ' case-sensitive match against the combo's items. Selecting the new item in code raises no
        ' SelectionChangeCommitted, so the form list is cleared and m_iLastSelIndex reset here
        ' instead.
        Dim newTJLB As String = InputBox("请输入新的表单类别", "增加表单类别")
        If newTJLB = String.Empty Then Exit Sub
        If Me.comTJLB.Items.Contains(newTJLB) Then
            ShowMsg("该表单类别已经存在!", DalteTia.MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        Me.comTJLB.Items.Add(newTJLB)
        DalteTia.FileLib.CreateDirectory(m_sCellPath & newTJLB)
        Me.comTJLB.SelectedItem = newTJLB
        Me.lst统计表.Items.Clear()
        m_iLastSelIndex = -1
    End Sub

    Private Sub DelTJLB()
        If Me.comTJLB.SelectedIndex < 0 Then
            ShowMsg("请选择要删除的表单类别!", DalteTia.MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        Dim tjlb As String = Me.comTJLB.SelectedItem.ToString
        If ShowMsg("确定要删除表单类别" & tjlb & "吗？", DalteTia.MessageShow.MsgStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' The open file is closed before its folder is deleted, and m_iLastSelIndex reset so the
        ' next selection reopens instead of being skipped as the same index. The first remaining
        ' category is then selected and its forms loaded.
        m_clsCell.FileClose()
        m_iLastSelIndex = -1
        Dim dirs As String = m_sCellPath & tjlb
        DalteTia.FileLib.DelDirectoryFiles(dirs)
        Me.comTJLB.Items.Remove(tjlb)
        If Me.comTJLB.Items.Count > 0 Then
            Me.comTJLB.SelectedIndex = 0
            GetTJCell()
        End If
    End Sub

    Private Sub ModiTJCell()
        ' Acts on the mode set by btnAdd_Click or btnModify_Click. In add mode the name is only
        ' added to the list and selected, which raises SelectedIndexChanged and calls OpenSelCell;
        ' no file is created in this method.
        Dim newTJD As String = Trim(Me.txtAdd.Text)
        If newTJD = String.Empty Then
            ShowMsg("请输入表单名!", DalteTia.MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        If Not btnAdd.Enabled Then
            If Me.lst统计表.Items.Contains(newTJD) Then
                ShowMsg("该表单已经存在!", DalteTia.MessageShow.MsgStyle.Warning)
                Exit Sub
            End If
            Me.lst统计表.Items.Add(newTJD)
            Me.lst统计表.SelectedIndex = Me.lst统计表.Items.Count - 1
        ElseIf Not btnModify.Enabled Then
            ' Rename mode: an unchanged name or one already in the list stops here. The file is
            ' closed first, then both the .cll and .xml files are renamed, the list item replaced,
            ' and m_iLastSelIndex reset so OpenSelCell opens the renamed file instead of skipping
            ' the same index.
            Dim idx As Integer = Me.lst统计表.SelectedIndex
            If idx < 0 Then Exit Sub
            Dim oldTJD As String = Me.lst统计表.Items(idx).ToString
            If oldTJD = newTJD Then Exit Sub
            If Me.lst统计表.Items.Contains(newTJD) Then
                ShowMsg("该表单已经存在!", DalteTia.MessageShow.MsgStyle.Warning)
                Exit Sub
            End If
            m_clsCell.FileClose()
            Dim dirs As String = m_sCellPath & Me.comTJLB.SelectedItem.ToString
            Dim fle_n As String = dirs & "\" & oldTJD
            Dim fle_m As String = dirs & "\" & newTJD
            DalteTia.FileLib.RenameFile(fle_n & ".cll", fle_m & ".cll")
            DalteTia.FileLib.RenameFile(fle_n & ".xml", fle_m & ".xml")
            Me.lst统计表.Items(idx) = newTJD
            m_iLastSelIndex = -1
            OpenSelCell()
        End If
    End Sub

    Private Sub DelTJCell()
        ' After confirmation both the .cll and .xml files of the selected form are deleted, with
        ' the open file closed first. Index 0 is then selected, and because m_iLastSelIndex is -1
        ' that selection is opened; an emptied list selects nothing.
        Dim idx As Integer = Me.lst统计表.SelectedIndex
        If idx < 0 Then
            ShowMsg("请选择要删除的表单!", DalteTia.MessageShow.MsgStyle.Warning)
            Exit Sub
        End If
        Dim tjd As String = Me.lst统计表.Items(idx).ToString
        If ShowMsg("确定要删除表单" & tjd & "吗？", DalteTia.MessageShow.MsgStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        m_clsCell.FileClose()
        m_iLastSelIndex = -1
        Dim fle As String = m_sCellPath & Me.comTJLB.SelectedItem.ToString & "\" & tjd
        DalteTia.FileLib.DeleteFile(fle & ".cll")
        DalteTia.FileLib.DeleteFile(fle & ".xml")
        Me.lst统计表.Items.RemoveAt(idx)
        If Me.lst统计表.Items.Count > 0 Then
            Me.lst统计表.SelectedIndex = 0
        End If
    End Sub

    Private Sub OpenSelCell()
        ' Opens the selected form's .cll file through m_clsCell. A selection equal to
        ' m_iLastSelIndex is skipped, so reselecting the open form does not reload it.
        Dim itjlb As Integer = Me.comTJLB.SelectedIndex
        Dim itjd As Integer = Me.lst统计表.SelectedIndex
        If itjlb < 0 OrElse itjd < 0 Then Exit Sub
        If m_iLastSelIndex <> -1 AndAlso m_iLastSelIndex = itjd Then Exit Sub
        Dim tjlb As String = Me.comTJLB.Items(itjlb).ToString
        Dim tjd As String = Me.lst统计表.Items(itjd).ToString
        Dim file_n As String = m_sCellPath & tjlb & "\" & tjd & ".cll"
        If m_clsCell.FileOpen(file_n) Then
            ShowTitle()
            Me.txtAdd.Text = tjd
            m_iLastSelIndex = itjd
        Else
            ShowError()
            ' On failure the selection goes back to the last opened index, which raises
            ' SelectedIndexChanged again; that nested call exits early on the matching index, or
            ' at once when the index is -1 and nothing is selected.
            Me.lst统计表.SelectedIndex = m_iLastSelIndex
        End If

        ' Whatever the outcome, the panel returns to browsing mode: both mode buttons enabled and
        ' the name box read-only.
        Me.btnAdd.Enabled = True
        Me.btnDel.Enabled = True
        Me.btnModify.Enabled = True
        Me.txtAdd.ReadOnly = True
    End Sub

#Region "控件声明"

#End Region
End Class
