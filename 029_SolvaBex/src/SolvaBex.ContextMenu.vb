' Connects the form's menus, toolbar and combo boxes to the spreadsheet wrapper m_clsCell, turning
' each user action into one call on that object. Right-click menus are picked from the section
' number the cell control reports in MenuStart and shown at the cursor. Every context-menu item
' lands in one handler that identifies the item by its window handle. Calls that return a Boolean
' report failure through ShowError, which reads m_clsCell.LastError, and successful file actions
' refresh the caption through ShowTitle. Closing asks m_clsCell.FileClose first and cancels when
' it refuses; handlers here also set the shared FontFlag and UnitFlag.
Imports AxCELL50Lib
Imports DalteTia


Partial Public Class SolvaBex
    Inherits System.Windows.Forms.Form

    '标记字体是否进行了设置
    '判断单位

#Region "   右键菜单 "

    ''' <summary>
    ''' Shared Click handler for the context-menu items. It identifies the clicked item by comparing
    ''' its native handle, widened to Int64, with the handle of each known item. Prefixes group the
    ''' items: Cmbi cell menu, Rmbi row menu, Ombi column menu, Smbi sheet menu, Dmbi draw lines,
    ''' Embi erase lines, Tmbi unit choice. Any exception raised by a cell operation is caught and
    ''' shown, so a failing action never propagates out of the click.
    ''' </summary>
    Private Sub CMenuItemClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        '''<summary>右键菜单事件触发过程</summary>
        Try
            ' If sender is not a MenuItem, the cast throws and the Catch below reports it.
            Dim mi As MenuItem = CType(sender, MenuItem)
            ' Each menu item has its own handle, so at most one branch runs; a handle matching no
            ' case does nothing.
            Select Case mi.Handle.ToInt64
                Case CmbiCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case CmbiCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case CmbiPlaster.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case CmbiSelectP.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case CmbiFormula.Handle.ToInt64
                    m_clsCell.FormulaInput()
                Case CmbiDelC.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.文字)
                Case CmbiDelF.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.公式)
                Case CmbiDelAll.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.全部)
                Case CmbiFormatMerge.Handle.ToInt64
                    m_clsCell.FormatMerge(True)
                Case CmbiFormatSeparator.Handle.ToInt64
                    m_clsCell.FormatMerge(False)
                Case CmbiFormatCellData.Handle.ToInt64
                    ' FormatCellData returns False on failure, and only then is LastError shown.
                    If False = m_clsCell.FormatCellData() Then ShowError()
                Case CmbiUnitF.Handle.ToInt64
                    m_clsCell.ForamtCellProperty()
                Case CmbiSuperL.Handle.ToInt64
                    m_clsCell.Hyperlink()

                ' Row-header menu: every action passes 对象.行, including the width and best-size
                ' items, so sizing applies to rows here.
                Case RmbiCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case RmbiCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case RmbiPaste.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case RmbiSelPaste.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case RmbiInsertSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
                Case RmbiDelSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                Case RmbiAppSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                Case RmbiColWidth.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.行)
                Case RmbiBestWidth.Handle.ToInt64
                    m_clsCell.FormatBestSize(CellOperation.对象.行)
                Case RmbiHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                Case RmbiUndoHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)

                ' Column-header menu: the same set of actions as the row menu, each passing 对象.列.
                Case OmbiCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case OmbiCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case OmbiPaste.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case OmbiSelPaste.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case OmbiInsetCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
                Case OmbiDelCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
                Case OmbiAppCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
                Case OmbiColWidth.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.列)
                Case OmbiBestWidth.Handle.ToInt64
                    m_clsCell.FormatBestSize(CellOperation.对象.列)
                Case OmbiHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.列)
                Case OmbiUndoHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.列)

                ' Sheet-tab menu acts on 表页; save-as and data-source report a False result through
                ' ShowError.
                Case SmbiInsertSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.表页)
                Case SmbiDelSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.表页)
                Case SmbiAppSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
                Case SmbiRename.Handle.ToInt64
                    m_clsCell.SheetReName()
                Case SmbiTaxis.Handle.ToInt64
                    m_clsCell.SortStyleSheet()
                Case SmbiSheetSize.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.表页)
                Case SmbiSaveAs.Handle.ToInt64
                    If False = m_clsCell.FileSheetSaveAs() Then ShowError()
                Case SmbiDataSourse.Handle.ToInt64
                    If False = m_clsCell.SheetDataSource() Then ShowError()
                Case SmbiProtect.Handle.ToInt64
                    m_clsCell.SheetProtected()
                Case SmbiRelease.Handle.ToInt64
                    m_clsCell.SheetRelease()

                ' Line style comes from ComboImage.SelectedIndex + 2. For example, index 0 gives
                ' 线类型 value 2 and index 3 gives 5; with nothing selected, SelectedIndex is -1 and
                ' the value is 1.
                Case DmbiNet.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.网格线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiOut.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.边框线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiLeft.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左表格线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiRight.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右表格线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiUP.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.上表格线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiDown.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.下表格线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiInclined.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左斜线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))
                Case DmbiInclinedd.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右斜线, CType(ComboImage.SelectedIndex + 2, CellOperation.线类型))

                ' Erase counterparts of the draw items, with the same 绘画类型 targets and no line
                ' style.
                Case EmbiNet.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)
                Case EmbiOut.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.边框线)
                Case EmbiLeft.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.左表格线)
                Case EmbiRight.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.右表格线)
                Case EmbiUP.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.上表格线)
                Case EmbiDown.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.下表格线)
                Case EmbiInclined.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.左斜线)
                Case EmbiInclinedd.Handle.ToInt64
                    m_clsCell.ErasureNet(CellOperation.绘画类型.右斜线)

                ' The unit items make no cell call; they only set UnitFlag, True for the pels item
                ' and False for the millimetre item.
                Case TmbiPels.Handle.ToInt64
                    UnitFlag = True
                Case TmbiMm.Handle.ToInt64
                    UnitFlag = False
            End Select
        Catch ex As Exception
            ' Shows the caught exception through MessageShow.ShowExceptionMsg.
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try

    End Sub

    '用于显示标题
    Private Sub ShowTitle()
        ' For a file named report1, the title becomes "SolvaBex —[report1]".
        Dim str As String = m_clsCell.FileName
        '只有标题中不包含 文件名时 才修改标题
        If Not clsString.IsStrContains(str, Me.Text) Then Me.Text = "SolvaBex —[" + str + "]"
    End Sub

    ''' <summary>
    ''' Shows m_clsCell.LastError as a critical message. An empty error string shows nothing, so a
    ''' failed call that leaves no message stays silent.
    ''' </summary>
    Private Sub ShowError()
        Dim s As String = m_clsCell.LastError
        If s <> String.Empty Then MessageShow.ShowMsg(s, MessageShow.MsgStyle.Critical)
    End Sub

    ''' <summary>
    ''' Maps the control's section value to one of the four context menus; any other value falls
    ''' through and returns Nothing.
    ''' </summary>
    Private Function GetPopMenu(ByVal menu As 右键菜单) As ContextMenu
        Select Case menu
            Case 右键菜单.单元格
                Return ContextMenuUnit
            Case 右键菜单.行
                Return ContextMenuRow
            Case 右键菜单.列
                Return ContextMenuCol
            Case 右键菜单.表页行
                Return ContextMenuSheet
        End Select
    End Function

    ''' <summary>
    ''' The section integer from the control is cast to 右键菜单. The screen cursor position is
    ''' converted to form client coordinates because the menu is shown relative to this form.
    ''' </summary>
    Private Sub ShowPopMenu(ByVal iSection As Int32)
        Dim cm As ContextMenu = GetPopMenu(CType(iSection, 右键菜单))
        cm.Show(Me, PointToClient(Control.MousePosition))
    End Sub

#End Region

    ''' <summary>
    ''' UILoad runs inside Try, so a failure during setup is shown as a message and the form still
    ''' loads.
    ''' </summary>
    Private Sub SolvaBex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            UILoad()
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    Private Sub MyCell_MouseRClick(ByVal sender As System.Object, ByVal e As AxCELL50Lib._DCell2000Events_MouseRClickEvent) Handles MyCell.MouseRClick

    End Sub

    ''' <summary>
    ''' The control raises MenuStart with the clicked section, which picks the menu to show.
    ''' </summary>
    Private Sub MyCell_MenuStart(ByVal sender As Object, ByVal e As AxCELL50Lib._DCell2000Events_MenuStartEvent) Handles MyCell.MenuStart
        ShowPopMenu(e.section)
    End Sub

    ''' <summary>
    ''' FileClose decides whether the form may close. True releases m_clsCell by setting it to
    ''' Nothing; False sets e.Cancel and keeps the form open.
    ''' </summary>
    Private Sub SolvaBex_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If m_clsCell.FileClose() Then
            m_clsCell = Nothing
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub MyCell_MouseLClick(ByVal sender As Object, ByVal e As AxCELL50Lib._DCell2000Events_MouseLClickEvent) Handles MyCell.MouseLClick

    End Sub

    ''' <summary>
    ''' Dispatches on the clicked button's index in the toolbar's Buttons collection. Indices not
    ''' listed, such as 6 or 12, do nothing. For example, button index 2 opens a file, and the
    ''' caption changes only if FileOpen returns True.
    ''' </summary>
    Private Sub StandardBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles StandardBar.ButtonClick
        Select Case CType(sender, ToolBar).Buttons.IndexOf(e.Button)
            Case 1
                ' FileNew returns no status, so the caption is refreshed unconditionally.
                m_clsCell.FileNew()
                ShowTitle()
            Case 2
                If True = m_clsCell.FileOpen() Then ShowTitle() Else ShowError()
            Case 3
                If True = m_clsCell.FileSave() Then ShowTitle() Else ShowError()
            Case 4
                m_clsCell.FilePrintPage()
            Case 5
                m_clsCell.FilePrintPreview()
            Case 7
                m_clsCell.EditCut()
            Case 8
                m_clsCell.EditCopy()
            Case 9
                m_clsCell.EditPaste()
            Case 10
                m_clsCell.EditUnDo()
            Case 11
                m_clsCell.EditRedo()
            Case 13
                m_clsCell.EditFind(ComBoxFind.Text)
            Case 23
                m_clsCell.ShowGridLines()
            ' The Pushed state after the click chooses the action: a pressed button inserts the
            ' column page break and a released one deletes it.
            Case 25 '插入（删除）列分页线
                If e.Button.Pushed Then
                    m_clsCell.ColPageBreak(CellOperation.分页线.插入)
                Else
                    m_clsCell.ColPageBreak(CellOperation.分页线.删除)
                End If
            ' Row page break, toggled by Pushed in the same way as the column button.
            Case 26
                If e.Button.Pushed Then
                    m_clsCell.RowPageBreak(CellOperation.分页线.插入)
                Else
                    m_clsCell.RowPageBreak(CellOperation.分页线.删除)
                End If
            ' Pushed shows page breaks; released hides them.
            Case 27 '显示分页线
                If e.Button.Pushed Then
                    m_clsCell.ShowPageBreak(CellOperation.显示分页线.显示)
                Else
                    m_clsCell.ShowPageBreak(CellOperation.显示分页线.不显示)
                End If
            Case 29 '换页预览
                If False = m_clsCell.RunView(False) Then
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter in the find box searches for its text, the same call as toolbar button 13.
    ''' </summary>
    Private Sub ComBoxFind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxFind.KeyDown
        If e.KeyCode = Keys.Enter Then
            m_clsCell.EditFind(CType(sender, ComboBox).Text)
        End If
    End Sub

    ''' <summary>
    ''' Val reads the leading number and ignores the rest, so an item "150%" sets the zoom to 150.
    ''' </summary>
    Private Sub ComBoxZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxZone.SelectedIndexChanged
        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text)))
    End Sub

    ''' <summary>
    ''' Enter in the zoom box accepts either "75%" or "75", and clears anything else. Every
    ''' exception is swallowed by the empty Catch, leaving the box as typed.
    ''' </summary>
    Private Sub ComBoxZone_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxZone.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' IndexOf finds the first "%", so the test holds only when that is the last
                ' character. For "75%", IndexOf is 2 and Length-1 is 2. For "7%5%", 1 differs from
                ' 3, so the text goes to the else branch and is cleared. For empty text both sides
                ' are -1 and Remove throws.
                If CType(sender, ComboBox).Text.Trim.IndexOf("%") = CType(sender, ComboBox).Text.Trim.Length - 1 Then
                    If IsNumeric(CType(sender, ComboBox).Text.Trim.Remove(CType(sender, ComboBox).Text.Trim.Length - 1, 1)) Then
                        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text.Trim.Remove(CType(sender, ComboBox).Text.Trim.Length - 1, 1))))
                    Else
                        ComBoxZone.Text = ""
                    End If
                Else
                    ' Plain numbers set the zoom and get "%" appended, so "80" becomes "80%" after
                    ' zooming to 80.
                    If IsNumeric(CType(sender, ComboBox).Text.Trim) Then
                        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text)))
                        ComBoxZone.Text = CType(sender, ComboBox).Text + "%"
                    Else
                        ComBoxZone.Text = ""
                    End If
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Applies the chosen font name to the selection and sets FontFlag after every change.
    ''' </summary>
    Private Sub ComBoxFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.SelectedIndexChanged
        m_clsCell.CellFont(CType(sender, ComboBox).Text)
        FontFlag = True
    End Sub

    Private Sub ComBoxSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxSize.SelectedIndexChanged
        m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
        FontFlag = True
    End Sub

    ''' <summary>
    ''' Enter applies a numeric size or clears a non-numeric entry. FontFlag is set in both cases,
    ''' even when the box was cleared.
    ''' </summary>
    Private Sub ComBoxSize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNumeric(CType(sender, ComboBox).Text) Then
                m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
            Else
                ComBoxSize.Text = ""
            End If
            FontFlag = True
        End If
    End Sub

    '******************************************    控件声明   *********************************************

#Region "   Windows 控件"

#End Region
End Class
