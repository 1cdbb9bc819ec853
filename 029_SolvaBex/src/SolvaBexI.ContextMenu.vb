' Routes user commands from the form's context menus, standard toolbar and find, zoom and font
' combo boxes to the shared m_clsCell object, which carries out every edit, format, sheet, print
' and file operation. When the cell control raises MenuStart, ShowPopMenu uses the section number
' it reports to pick one of four context menus through GetPopMenu and shows it under the mouse.
' The item chosen there is handled in CMenuItemClickEvent, which identifies it by window handle.
' Operations that report failure by returning False are followed by ShowError, which displays
' m_clsCell.LastError. Closing the form depends on m_clsCell.FileClose succeeding, and the field
' is cleared only after that.
Imports System.ComponentModel

Imports DalteTia
Imports DalteTia.ApplicationLog
Imports ZALRETO.comboEX

Imports AxCELL50Lib

Partial Public Class SolvaBexI
    Inherits System.Windows.Forms.Form

#Region "控件事件"
    ''' <summary>
    ''' 菜单事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CMenuItemClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any exception from a cell operation, or from the cast below, is caught at the end and
        ' shown in a message instead of escaping the menu click.
        Try
            ' If sender is not a MenuItem, CType throws InvalidCastException, and the Catch block
            ' reports it.
            Dim menuItem As MenuItem = CType(sender, MenuItem)

            '单元格数据右键菜单
            Select Case menuItem.Handle.ToInt64
                Case CmbiCut.Handle.ToInt64 '剪切
                    m_clsCell.EditCut()

                Case CmbiCopy.Handle.ToInt64 '复制
                    m_clsCell.EditCopy()

                Case CmbiPlaster.Handle.ToInt64 '粘贴
                    m_clsCell.EditPaste()

                Case CmbiSelectP.Handle.ToInt64 '选择性粘贴
                    m_clsCell.EditSelPaste()

                Case CmbiFormula.Handle.ToInt64 '公式
                    m_clsCell.FormulaInput()
                Case CmbiDelC.Handle.ToInt64 '清除文字
                    m_clsCell.EditClear(CellOperation.清除形式.文字)
                Case CmbiDelF.Handle.ToInt64 '清除公式
                    m_clsCell.EditClear(CellOperation.清除形式.公式)
                Case CmbiDelAll.Handle.ToInt64 '清除全部
                    m_clsCell.EditClear(CellOperation.清除形式.全部)
                Case CmbiFormatMerge.Handle.ToInt64 '合并单元格
                    m_clsCell.FormatMerge(True)
                Case CmbiFormatSeparator.Handle.ToInt64 '取消合并单元格
                    m_clsCell.FormatMerge(False)
                Case CmbiFormatCellData.Handle.ToInt64 '格式化单元格数据
                    If Not m_clsCell.FormatCellData Then ShowError()
                Case CmbiUnitF.Handle.ToInt64 '单元格属性
                    m_clsCell.ForamtCellProperty()
                Case CmbiSuperL.Handle.ToInt64 '超连接
                    m_clsCell.Hyperlink()
                    '----------------------------------------------
                    '处理单元子对象的右键菜单
                    '行标右键菜单处理
                Case RmbiCut.Handle.ToInt64 '剪切
                    m_clsCell.EditCut()

                Case RmbiCopy.Handle.ToInt64 '复制
                    m_clsCell.EditCopy()

                Case RmbiPaste.Handle.ToInt64 '粘贴
                    m_clsCell.EditPaste()

                Case RmbiSelPaste.Handle.ToInt64 '选择性粘贴
                    m_clsCell.EditSelPaste()

                Case RmbiInsertSheet.Handle.ToInt64 '插入行
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)

                Case RmbiDelSheet.Handle.ToInt64 '删除行
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                Case RmbiAppSheet.Handle.ToInt64 '追加行
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                ' The row header item named ColWidth calls FormatSheetSize with the row object, so
                ' it sizes rows and not columns.
                Case RmbiColWidth.Handle.ToInt64 '行高
                    m_clsCell.FormatSheetSize(CellOperation.对象.行)
                Case RmbiBestWidth.Handle.ToInt64 '行高最合适
                    m_clsCell.FormatBestSize(CellOperation.对象.行)
                Case RmbiHide.Handle.ToInt64 '隐藏
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                Case RmbiUndoHide.Handle.ToInt64 '取消隐藏
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)

                    '列标右键菜单处理
                Case OmbiCut.Handle.ToInt64 '剪切
                    m_clsCell.EditCut()

                Case OmbiCopy.Handle.ToInt64 '复制
                    m_clsCell.EditCopy()

                Case OmbiPaste.Handle.ToInt64 '粘贴
                    m_clsCell.EditPaste()

                Case OmbiSelPaste.Handle.ToInt64 '选择性粘贴
                    m_clsCell.EditSelPaste()

                Case OmbiInsetCol.Handle.ToInt64 '插入列
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
                Case OmbiDelCol.Handle.ToInt64 '删除列
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
                Case OmbiAppCol.Handle.ToInt64 '追加列
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
                Case OmbiColWidth.Handle.ToInt64 '列宽
                    m_clsCell.FormatSheetSize(CellOperation.对象.列)
                Case OmbiBestWidth.Handle.ToInt64 '最合适
                    m_clsCell.FormatBestSize(CellOperation.对象.列)
                Case OmbiHide.Handle.ToInt64 '隐藏
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.列)
                Case OmbiUndoHide.Handle.ToInt64 '取消隐藏
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.列)
                    '工作表菜单处理
                Case SmbiInsertSheet.Handle.ToInt64 '插入工作表
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.表页)
                Case SmbiDelSheet.Handle.ToInt64 '删除工作表
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.表页)
                Case SmbiAppSheet.Handle.ToInt64   '追加工作表
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
                Case SmbiRename.Handle.ToInt64  '工作表重命名
                    m_clsCell.SheetReName()
                Case SmbiTaxis.Handle.ToInt64  '工作表排序
                    m_clsCell.SortStyleSheet()
                Case SmbiSheetSize.Handle.ToInt64 '工作表属性
                    m_clsCell.FormatSheetSize(CellOperation.对象.表页)
                Case SmbiSaveAs.Handle.ToInt64  '工作表另存为
                    If Not m_clsCell.FileSheetSaveAs Then ShowError()
                Case SmbiDataSourse.Handle.ToInt64  '数据源设置
                    If Not m_clsCell.SheetDataSource Then ShowError()
                Case SmbiFillSheet.Handle.ToInt64  '填充数据

                    ' The fill item passes True to RunView, while toolbar button 27 passes False
                    ' for the same call.
                    m_clsCell.RunView(m_objParamValue, True)
                    '------------------------------------------------------
                    '绘画边框菜单处理
                    '绘画网格线
                Case DmbiNet.Handle.ToInt64
                    ' The line style sent to DrawNet is the ComboImage index plus 2, so the first
                    ' entry (index 0) gives 2. With nothing selected, the index is -1 and 1 is
                    ' sent. Every draw case below uses the same offset.
                    m_clsCell.DrawNet(CellOperation.绘画类型.网格线, ComboImage.SelectedIndex + 2)
                    '绘画边框线
                Case DmbiOut.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.边框线, ComboImage.SelectedIndex + 2)
                    '绘制左表格线
                Case DmbiLeft.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左表格线, ComboImage.SelectedIndex + 2)
                    '绘制右表格线
                Case DmbiRight.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右表格线, ComboImage.SelectedIndex + 2)
                    '绘制上表格线
                Case DmbiUP.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.上表格线, ComboImage.SelectedIndex + 2)
                    '绘制下表格线
                Case DmbiDown.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.下表格线, ComboImage.SelectedIndex + 2)
                    '绘制左斜线
                Case DmbiInclined.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左斜线, ComboImage.SelectedIndex + 2)
                    '绘制右斜线
                Case DmbiInclinedd.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右斜线, ComboImage.SelectedIndex + 2)

                ' Erase cases pass only the drawing type. They take no line style from ComboImage.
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
                Case TmbiPels.Handle.ToInt64
                    ' These two items only set UnitFlag, True for TmbiPels and False for TmbiMm.
                    ' No cell operation runs here.
                    UnitFlag = True
                Case TmbiMm.Handle.ToInt64
                    UnitFlag = False
            End Select
        Catch ex As Exception

            Call MessageShow.ShowExceptionMsg(ex)
        End Try
    End Sub
    ''' <summary>
    ''' 显示标题
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowTitle()
        Dim strTitle As String = m_clsCell.FileName
        ' The caption is rebuilt as "SolvaBex —[name]" only when IsStrContains finds no match
        ' between the file name and the current caption. A save under a new name therefore changes
        ' the title, and repeated saves leave it alone.
        If Not DalteTia.clsString.IsStrContains(strTitle, Me.Text) Then Me.Text = "SolvaBex —[" + strTitle + "]"
    End Sub
    ''' <summary>
    ''' 显示错误文本
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowError()
        Dim strError As String = m_clsCell.LastError
        ' If LastError is empty, nothing is shown, so a failed operation that sets no error text
        ' passes silently.
        If strError <> String.Empty Then MessageShow.ShowMsg(strError)
    End Sub
    ''' <summary>
    ''' 获取右击菜单
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPopMenu(ByVal menu As 右键菜单) As ContextMenu
        ' For a section value that matches none of the four cases, popmenu is never assigned and
        ' Nothing is returned.
        Dim popmenu As ContextMenu
        Select Case menu
            Case 右键菜单.单元格
                popmenu = ContextMenuUnit
            Case 右键菜单.行号
                popmenu = ContextMenuRow
            Case 右键菜单.列号
                popmenu = ContextMenuCol
            Case 右键菜单.表格工具
                popmenu = ContextMenuSheet
        End Select
        Return popmenu
    End Function
    ''' <summary>
    ''' 显示右击菜单
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowPopMenu(ByVal iSection As Integer)
        Dim rMenu As ContextMenu '右击菜单

        ' The Integer from the cell control is converted implicitly to the 右键菜单 enum. The
        ' control's section numbers must therefore match the enum's values.
        rMenu = GetPopMenu(iSection)
        ' MousePosition is in screen coordinates. PointToClient converts it to form coordinates,
        ' because Show places the menu relative to Me.
        rMenu.Show(Me, Me.PointToClient(MousePosition))
    End Sub

    Private Sub SolvaBex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A failure in UILoad is reported in a message rather than stopping the load event.
            Call UILoad()
        Catch ex As Exception
            Call MessageShow.ShowExceptionMsg(ex)
        End Try
    End Sub

    Private Sub MyCell_MouseRClick(ByVal sender As Object, ByVal e As _DCell2000Events_MouseRClickEvent) Handles MyCell.MouseRClick

    End Sub

    Private Sub MyCell_MenuStart(ByVal sender As Object, ByVal e As _DCell2000Events_MenuStartEvent) Handles MyCell.MenuStart
        ' e.section tells which area of the cell control was right-clicked, and that choice
        ' decides which menu appears.
        ShowPopMenu(e.section)
    End Sub

    Private Sub SolvaBex_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' If FileClose returns False, setting e.Cancel keeps the form open with m_clsCell still
        ' set. The reference is dropped only after a successful close.
        If m_clsCell.FileClose Then
            m_clsCell = Nothing
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub MyCell_MouseLClick(ByVal sender As Object, ByVal e As _DCell2000Events_MouseLClickEvent) Handles MyCell.MouseLClick

    End Sub

    Private Sub StandardBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles StandardBar.ButtonClick
        ' The action depends on the button's position in the Buttons collection. Positions not
        ' listed, such as 4, 10 or 22, do nothing. Inserting or reordering buttons shifts the
        ' indices and changes which action each button runs.
        Select Case CType(sender, ToolBar).Buttons.IndexOf(e.Button)

            Case 1 '保存按钮
                ' The title is refreshed only after a successful save, because the file name may
                ' have changed. A failed save shows LastError instead.
                If m_clsCell.FileSave Then
                    ShowTitle()
                Else
                    ShowError()
                End If
            Case 2 '打印按钮
                m_clsCell.FilePrintPage()
            Case 3 '打印预览按钮
                m_clsCell.FilePrintPreview()
            Case 5 '剪切
                m_clsCell.EditCut()
            Case 6 '复制
                m_clsCell.EditCopy()
            Case 7 '粘贴
                m_clsCell.EditPaste()
            Case 8 '撤消
                m_clsCell.EditUnDo()
            Case 9 '重做
                m_clsCell.EditRedo()
            Case 11 '查找
                ' The search uses the current text of ComBoxFind. Pressing Enter in that box runs
                ' the same search.
                m_clsCell.EditFind(ComBoxFind.Text)

            Case 21 '显示网格线
                m_clsCell.ShowGridLines()

            Case 23 '插入列分页符
                ' Pushed is the toggle state after the click: a pushed button inserts the column
                ' page break, and a released one deletes it. Buttons 24 and 26 follow the same
                ' pattern.
                If e.Button.Pushed Then

                    m_clsCell.ColPageBreak(CellOperation.分页线.插入)
                Else
                    '删除列分页符
                    m_clsCell.ColPageBreak(CellOperation.分页线.删除)
                End If
            Case 24 '插入行分页符
                If e.Button.Pushed Then
                    m_clsCell.RowPageBreak(CellOperation.分页线.插入)
                Else
                    '删除行分页符
                    m_clsCell.RowPageBreak(CellOperation.分页线.删除)
                End If
            Case 26 '显示分页线
                If e.Button.Pushed Then
                    m_clsCell.ShowPageBreak(CellOperation.显示分页线.显示)
                Else
                    m_clsCell.ShowPageBreak(CellOperation.显示分页线.不显示)
                End If
            Case 27 '业务功能按钮
                '执行业务功能函数
                If Not m_clsCell.RunView(m_objParamValue, False) Then

                End If
        End Select
    End Sub


    Private Sub ComBoxFind_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxFind.KeyDown
        If e.KeyCode = Keys.Enter Then
            m_clsCell.EditFind(CType(sender, ComboBox).Text)
        End If
    End Sub

    Private Sub ComBoxZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxZone.SelectedIndexChanged
        ' Val reads only the leading number, so an item such as "150%" gives 150, and text with no
        ' leading number gives 0.
        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text)))
    End Sub

    Private Sub ComBoxZone_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxZone.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' The text counts as a percentage only when its first "%" is the last character.
                ' For "75%", IndexOf gives 2, which equals Length-1, so "75" is applied. For
                ' "7%5", the test fails, and the else branch clears the text. Empty text makes
                ' both sides -1, so Remove(-1, 1) throws, and the empty Catch leaves the zoom
                ' unchanged.
                If CType(sender, ComboBox).Text.Trim().IndexOf("%") = CType(sender, ComboBox).Text.Trim().Length - 1 Then
                    If IsNumeric(CType(sender, ComboBox).Text.Trim().Remove(CType(sender, ComboBox).Text.Trim().Length - 1, 1)) Then
                        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text.Trim().Remove(CType(sender, ComboBox).Text.Trim().Length - 1, 1))))
                    Else
                        ComBoxZone.Text = ""
                    End If
                Else
                    ' A plain number such as "80" is applied as 80, and "%" is added to the shown
                    ' text. Any other text is cleared without a zoom change.
                    If IsNumeric(CType(sender, ComboBox).Text.Trim()) Then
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

    Private Sub ComBoxFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.SelectedIndexChanged
        ' The selected list text goes straight to CellFont, and FontFlag is then set to True.
        m_clsCell.CellFont(CType(sender, ComboBox).Text)
        FontFlag = True
    End Sub

    Private Sub ComBoxSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxSize.SelectedIndexChanged
        ' A size picked from the list is applied without the numeric check used for typed text
        ' below.
        m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
        FontFlag = True
    End Sub

    Private Sub ComBoxSize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComBoxSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Typed text is applied only if it is numeric; otherwise the box is cleared. FontFlag
            ' is set to True on every Enter, even when the text was rejected.
            If IsNumeric(CType(sender, ComboBox).Text) Then
                m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
            Else
                ComBoxSize.Text = ""
            End If
            FontFlag = True
        End If
    End Sub
#End Region

End Class
