' Routes the form's user input to the shared cell editor object m_clsCell: context menu items,
' toolbar buttons, the find, zoom and font combo boxes, form load and form closing. When the cell
' control raises MenuStart, one of four context menus is chosen by section and shown at the mouse,
' and a click on its item arrives at CMenuItemClickEvent. Calls that return a Boolean are followed
' by ShowError on failure, which reads m_clsCell.LastError. The font handlers set FontFlag and the
' unit items set UnitFlag, which this file only writes. A successful close sets m_clsCell to
' Nothing, and every handler here dereferences it.
Option Strict Off
Option Explicit On 
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DalteTia
Partial Public Class SolvaBexEdit
    Inherits System.Windows.Forms.Form

#Region " Windows 窗体设计器生成的代码 "

#End Region
    '当前单元编辑器对象
    ''' <summary>
    ''' One handler serves the unit, row, column and sheet context menus plus the draw, erase and
    ''' unit items. It tells the sender apart by comparing native menu handles, and the first
    ''' matching case wins. Any exception from a cell operation is shown here instead of reaching
    ''' the caller.
    ''' </summary>
    Private Sub CMenuItemClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' With Option Strict Off the Object sender is cast to MenuItem implicitly, so a sender
            ' of another type throws here and is handled by the Catch below.
            Dim mi As MenuItem = sender
            ' Native handles are turned into Int64 values so Select Case can compare them with
            ' plain equality.
            Dim MiHandle As Long = mi.Handle.ToInt64
            Select Case MiHandle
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
                    ' The three clear items differ only in the clear mode passed: 文字, 公式 or 全部.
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
                    ' Only some operations report success; on False, ShowError shows whatever
                    ' message m_clsCell left in LastError.
                    If Not m_clsCell.FormatCellData() Then ShowError()
                Case CmbiUnitF.Handle.ToInt64
                    m_clsCell.ForamtCellProperty()
                Case CmbiSuperL.Handle.ToInt64
                    m_clsCell.Hyperlink()
                ' The row menu repeats cut, copy, paste and paste-special, and these map to the
                ' same calls as in the unit menu.
                Case RmbiCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case RmbiCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case RmbiPaste.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case RmbiSelPaste.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case RmbiInsertSheet.Handle.ToInt64
                    ' Whatever the item names say, the Rmbi items act on rows, because each passes
                    ' 对象.行 as the object.
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
                Case RmbiDelSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                Case RmbiAppSheet.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                Case RmbiColWidth.Handle.ToInt64
                    ' RmbiColWidth and RmbiBestWidth size rows here, for the same reason: the
                    ' object is 对象.行.
                    m_clsCell.FormatSheetSize(CellOperation.对象.行)
                Case RmbiBestWidth.Handle.ToInt64
                    m_clsCell.FormatBestSize(CellOperation.对象.行)
                Case RmbiHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                Case RmbiUndoHide.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)
                Case OmbiCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case OmbiCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case OmbiPaste.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case OmbiSelPaste.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case OmbiInsetCol.Handle.ToInt64
                    ' Column items mirror the row items but pass 对象.列.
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
                    If Not m_clsCell.FileSheetSaveAs() Then ShowError()
                Case SmbiDataSourse.Handle.ToInt64
                    If Not m_clsCell.SheetDataSource() Then ShowError()
                Case SmbiProtect.Handle.ToInt64
                    m_clsCell.SheetProtected()
                Case SmbiRelease.Handle.ToInt64
                    m_clsCell.SheetRelease()
                Case DmbiNet.Handle.ToInt64
                    ' The line style passed is ComboImage.SelectedIndex + 2, so index 0 sends 2,
                    ' index 3 sends 5, and no selection (-1) sends 1.
                    m_clsCell.DrawNet(CellOperation.绘画类型.网格线, ComboImage.SelectedIndex + 2)
                Case DmbiOut.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.边框线, ComboImage.SelectedIndex + 2)
                Case DmbiLeft.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左表格线, ComboImage.SelectedIndex + 2)
                Case DmbiRight.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右表格线, ComboImage.SelectedIndex + 2)
                Case DmbiUP.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.上表格线, ComboImage.SelectedIndex + 2)
                Case DmbiDown.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.下表格线, ComboImage.SelectedIndex + 2)
                Case DmbiInclined.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.左斜线, ComboImage.SelectedIndex + 2)
                Case DmbiInclinedd.Handle.ToInt64
                    m_clsCell.DrawNet(CellOperation.绘画类型.右斜线, ComboImage.SelectedIndex + 2)
                Case EmbiNet.Handle.ToInt64
                    ' Erasing takes only the line type; it has no style argument, unlike DrawNet.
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
                    ' TmbiPels sets UnitFlag to True and TmbiMm sets it to False.
                    UnitFlag = True
                Case TmbiMm.Handle.ToInt64
                    UnitFlag = False
            End Select
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the caption with m_clsCell.FileName unless clsString.IsStrContains(FileName,
    ''' Me.Text) reports a match, so a title that already matches is left as it is. It is called
    ''' after a successful toolbar save.
    ''' </summary>
    Private Sub ShowTitle()
        Dim FileName As String = m_clsCell.FileName
        If clsString.IsStrContains(FileName, Me.Text) = False Then
            Me.Text = "填充数据 —[" & FileName & "]"
        End If
    End Sub
    ''' <summary>
    ''' A warning appears only when LastError is not empty, so a failed call that leaves no message
    ''' shows nothing.
    ''' </summary>
    Private Sub ShowError()
        Dim lastError As String = m_clsCell.LastError
        If lastError <> String.Empty Then MessageShow.ShowMsg(lastError, MessageShow.MsgStyle.Warning)
    End Sub
    ''' <summary>
    ''' Maps each 右键菜单 value to its ContextMenu; a value outside the four cases returns Nothing.
    ''' </summary>
    Private Function GetPopMenu(ByVal menu As 右键菜单) As System.Windows.Forms.ContextMenu
        Select Case menu
            Case 右键菜单.单元
                Return ContextMenuUnit
            Case 右键菜单.行
                Return ContextMenuRow
            Case 右键菜单.列
                Return ContextMenuCol
            Case 右键菜单.表页
                Return ContextMenuSheet
        End Select
        Return Nothing
    End Function
    Private Sub ShowPopMenu(ByVal iSection As Integer)
        ' The Integer section is converted to 右键菜单 implicitly under Option Strict Off, so the
        ' section must match one of the four menus for Show to get a menu.
        Dim MenuStyle As Windows.Forms.ContextMenu = GetPopMenu(iSection)
        ' Control.MousePosition is in screen coordinates, while Show places the menu relative to
        ' Me, hence the PointToClient conversion.
        MenuStyle.Show(Me, Me.PointToClient(Control.MousePosition))
    End Sub
    Private Sub SolvaBexEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            ' An exception from UILoad is shown in a message box instead of ending the load.
            Call UILoad()
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    Private Sub mycell_MenuStart(ByVal sender As System.Object, ByVal e As AxCELL50Lib._DCell2000Events_MenuStartEvent) Handles mycell.MenuStart
        ' The section reported by the cell control picks which context menu appears.
        Call Me.ShowPopMenu(e.section)
    End Sub
    Private Sub SolvaBexEdit_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Closing only closes the cell file when the current file name differs from the one held
        ' in m_fileName. If FileClose returns False, e.Cancel is set to True, so the form stays
        ' open and m_clsCell is kept.
        If m_fileName <> m_clsCell.FileName Then
            Dim bln As Boolean = m_clsCell.FileClose
            If bln Then
                m_clsCell = Nothing
            Else
                e.Cancel = True
            End If
        End If
    End Sub
#Region " ToolBar "
    Private Sub StandardBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles StandardBar.ButtonClick
        With CType(sender, ToolBar).Buttons
            ' The button index is shifted down by one, so the button at position 1 is case 0
            ' (save) and the button at position 11 is case 10 (find); the first button gives -1,
            ' and any index without a Case does nothing.
            Select Case .IndexOf(e.Button) - 1
                Case 0 '文件保存
                    ' The title is refreshed only when the save succeeds; otherwise the last error
                    ' is shown.
                    If m_clsCell.FileSaveAsView Then ShowTitle() Else ShowError()
                Case 1 '打印单页
                    m_clsCell.FilePrintPage()
                Case 2 '打印预览
                    m_clsCell.FilePrintPreview()
                Case 4 '剪切
                    m_clsCell.EditCut()
                Case 5 '复制
                    m_clsCell.EditCopy()
                Case 6 '粘贴
                    m_clsCell.EditPaste()
                Case 7 '取消
                    m_clsCell.EditUnDo()
                Case 8 '恢复
                    m_clsCell.EditRedo()
                Case 10
                    m_clsCell.EditFind(ComBoxFind.Text)   '查找
                Case 20
                    m_clsCell.ShowGridLines()   '网格线
                Case 22
                    ' The three page-break buttons act as toggles: the Pushed state after the
                    ' click chooses insert or delete, or show or hide.
                    If e.Button.Pushed Then
                        m_clsCell.ColPageBreak(CellOperation.分页线.插入)
                    Else
                        m_clsCell.ColPageBreak(CellOperation.分页线.删除)
                    End If
                Case 23
                    If e.Button.Pushed Then
                        m_clsCell.RowPageBreak(CellOperation.分页线.插入)
                    Else
                        m_clsCell.RowPageBreak(CellOperation.分页线.删除)
                    End If
                Case 24
                    If e.Button.Pushed Then
                        m_clsCell.ShowPageBreak(CellOperation.显示分页线.显示)
                    Else
                        m_clsCell.ShowPageBreak(CellOperation.显示分页线.不显示)
                    End If
            End Select
        End With
    End Sub
#Region "双下拉样式按钮"
    ''' <summary>
    ''' Pressing Enter runs the same find as toolbar case 10, using the combo box's current text.
    ''' </summary>
    Private Sub ComBoxFind_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComBoxFind.KeyDown
        If e.KeyCode = Keys.Enter Then
            m_clsCell.EditFind(CType(sender, ComboBox).Text)
        End If
    End Sub
#Region "窗体缩放,异步调用"
    Private Sub ComBoxZone_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxZone.SelectedIndexChanged
        ' Val reads the leading number, so "150%" gives 150, while text with no leading digits
        ' gives 0, which is still passed to SetScreen.
        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text)))
    End Sub
    Private Sub ComBoxZone_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComBoxZone.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' On Enter, the box accepts "N%" or a bare "N". The first check asks whether the
                ' first "%" is also the last character: " 120% " trims to "120%", IndexOf is 3 and
                ' Length-1 is 3, so "120" is applied. For empty text both sides are -1, Remove
                ' then throws, and the empty Catch swallows it, so nothing changes.
                If (CType(sender, ComboBox).Text.Trim.IndexOf("%") = CType(sender, ComboBox).Text.Trim.Length - 1) Then
                    If IsNumeric(CType(sender, ComboBox).Text.Trim.Remove(CType(sender, ComboBox).Text.Trim.Length - 1, 1)) Then
                        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text.Trim.Remove(CType(sender, ComboBox).Text.Trim.Length - 1, 1))))
                    Else
                        ' Text that ends in "%" but has no number before it is cleared.
                        ComBoxZone.Text = ""
                    End If
                Else
                    ' For a bare number the zoom is applied and a "%" is appended, so "80" becomes
                    ' "80%" in the box, the form the branch above expects.
                    If IsNumeric(CType(sender, ComboBox).Text.Trim) Then
                        m_clsCell.SetScreen(CLng(Val(CType(sender, ComboBox).Text)))
                        ComBoxZone.Text = CType(sender, ComboBox).Text & "%"
                    Else
                        ComBoxZone.Text = ""
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region
    ''' <summary>
    ''' The selected font name is applied to the cell selection, and FontFlag records that a font
    ''' change happened.
    ''' </summary>
    Private Sub ComBoxFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.SelectedIndexChanged
        '改变字型字体
        m_clsCell.CellFont(CType(sender, ComboBox).Text)
        FontFlag = True  '改变字体标志
    End Sub
    Private Sub ComBoxSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxSize.SelectedIndexChanged
        '改变字体大小
        m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
        FontFlag = True  '改变字体标志
    End Sub
    ''' <summary>
    ''' Numeric text on Enter is applied as the font size, and non-numeric text is cleared.
    ''' </summary>
    Private Sub ComBoxSize_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComBoxSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNumeric(CType(sender, ComboBox).Text) Then
                '改变字体大小
                m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
            Else
                ComBoxSize.Text = ""
            End If
            ' FontFlag is set even when the text was rejected and no size was applied.
            FontFlag = True  '改变字体标志
        End If
    End Sub
#End Region
#End Region
End Class
