' Drives the formatting toolbar, selection feedback and status bar of the grid form, with
' m_clsCell as the helper every formatting read and write goes through. Toolbar clicks push bold,
' italic, underline, colour, wrap, alignment and grid-line changes into the current selection.
' MyCell_SelChanged reads the same properties back from the newly selected cell, so the buttons'
' pressed states mirror that cell. TimerUndo_Tick polls MyCell on each tick to refresh
' undo/redo/paste availability and the status panels. FontFlag, set by the font combo handlers,
' stops a selection change from overwriting text the user is choosing, and UnitFlag picks which
' width/height unit the status panel sums.
Imports ZALRETO.MSComDlg
Imports System.IO.Path
Imports System.IO.File
Imports System.Data.OleDb
Imports AxCELL50Lib.CELL50
Imports ZALRETO.ApplicationLog.Bases
Imports ZALRETO.BasicCommon.BasicMethod
Imports ZALRETO.ClassCommon.ClassBasicMethod
Imports ZALRETO.UICommon.UilMethod
Imports GserpCore
Imports GserpCore.TableManager
Imports GserpCore.CellControl
Imports GserpCore.GserpCellControl
Imports ZALRETO.comboEX
Partial Public Class SolvaBex
    Inherits System.Windows.Forms.Form

#Region "工具栏按钮点击事件"
    ''' <summary>
    ''' The button is identified by its ToolTipText, so renaming a tooltip silently disconnects that
    ''' button. For toggle buttons, e.Button.Pushed already holds the state after the click, and
    ''' that state is passed straight through as the on/off value.
    ''' </summary>
    Private Sub ToolBarFormat_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarFormat.ButtonClick
        Select Case e.Button.ToolTipText
            Case "粗体"
                If e.Button.Pushed = True Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, False)
                End If
            Case "斜体"
                If e.Button.Pushed = True Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, False)
                End If
            Case "下划线"
                If e.Button.Pushed = True Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, True)
                Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, False)
                End If
            Case "背景色"
                m_clsCell.SetBackColor()
            Case "字体色"
                m_clsCell.SetTxtColor()
            Case "折行显示"
                If e.Button.Pushed = True Then
                    m_clsCell.SetTextStyle(CellOperation.文本风格.多行显示)
                Else
                    m_clsCell.SetTextStyle(CellOperation.文本风格.普通)
                End If
            ' Left, centre and right act as a radio group: pushing one releases the other two.
            ' Releasing the pushed one reverts the horizontal part to 默认. GetAlignH returns the
            ' vertical part (SelChanged compares it with 居上对齐 and similar values), so adding it
            ' keeps the cell's vertical alignment while the horizontal part changes.
            Case "居左"
                If e.Button.Pushed = True Then
                    ToolBCenter.Pushed = False
                    ToolBRight.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.水平居左 + m_clsCell.GetAlignH())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
                End If
            Case "水平居中"
                If e.Button.Pushed = True Then
                    ToolBLeft.Pushed = False
                    ToolBRight.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居中 + m_clsCell.GetAlignH())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
                End If
            Case "居右"
                If e.Button.Pushed = True Then
                    ToolBLeft.Pushed = False
                    ToolBCenter.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.水平居右 + m_clsCell.GetAlignH())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
                End If
            ' Same radio pattern for the vertical group. Here GetAlignW supplies the current
            ' horizontal part, so it survives the change.
            Case "居上"
                If e.Button.Pushed = True Then
                    ToolBMid.Pushed = False
                    ToolBDown.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居上对齐 + m_clsCell.GetAlignW())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
                End If
            Case "垂直居中"
                If e.Button.Pushed = True Then
                    ToolBUp.Pushed = False
                    ToolBDown.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.垂直居中 + m_clsCell.GetAlignW())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
                End If
            Case "居下"
                If e.Button.Pushed = True Then
                    ToolBUp.Pushed = False
                    ToolBMid.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居下对齐 + m_clsCell.GetAlignW())
                Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
                End If
            Case "网格线"
                ' The style argument is the ComboImage index shifted by two. The first entry
                ' (index 0) passes 2, and with nothing selected (index -1) it passes 1.
                m_clsCell.DrawNet(CellOperation.绘画类型.网格线, ComboImage.SelectedIndex() + 2)
            Case "抹网格线"
                m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)
        End Select
    End Sub
#End Region

#Region "窗体大小事件"
    Private Sub SolvaBex_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Keeps the grid flush below ToolBarFormat and filling the client width. For example, a
        ' client height of 600, toolbar Y of 50, toolbar height of 28 and StandardBar height of 30
        ' gives a grid height of 600-50-28-30+5 = 497.
        Me.MyCell.Location = New System.Drawing.Point(0, Me.ToolBarFormat.Location.Y + Me.ToolBarFormat.Size.Height)  '设置表格控件的大小位置
        Me.MyCell.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - Me.ToolBarFormat.Location.Y - Me.ToolBarFormat.Size.Height - Me.StandardBar.Size.Height + 5)
    End Sub
#End Region

#Region "表格控件事件"
    '选择区域改变事件
    Private Sub MyCell_SelChanged(ByVal sender As System.Object, ByVal e As AxCELL50Lib._DCell2000Events_SelChangedEvent) Handles MyCell.SelChanged
        ' StandardBar buttons 25 and 26 are addressed by position, so they show whether the newly
        ' selected column or row has a page break. Reordering StandardBar's buttons would move
        ' this feedback onto other buttons.
        If MyCell.IsColPageBreak(e.newcol) Then                  '判断是文件否有分页
            Me.StandardBar.Buttons(25).Pushed = True
        Else
            Me.StandardBar.Buttons(25).Pushed = False
        End If
        If MyCell.IsRowPageBreak(e.newrow) Then
            Me.StandardBar.Buttons(26).Pushed = True
        Else
            Me.StandardBar.Buttons(26).Pushed = False
        End If

        ' Horizontal alignment of the new cell sets the left/centre/right buttons. A value
        ' matching none of the four cases leaves those buttons as they were.
        Select Case m_clsCell.GetAlignW(e.newcol, e.newrow)     '点击单元格时判断按钮是否弹起
            Case CellOperation.对齐方式.默认
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False
            Case CellOperation.对齐方式.水平居左
                ToolBLeft.Pushed = True
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False
            Case CellOperation.对齐方式.水平居右
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = True
            Case CellOperation.对齐方式.居中
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = True
                ToolBRight.Pushed = False
        End Select

        Dim aliH As CellOperation.对齐方式 = m_clsCell.GetAlignH(e.newcol, e.newrow)
        If aliH = CellOperation.对齐方式.默认 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = False
            ToolBDown.Pushed = False
        ElseIf aliH = CellOperation.对齐方式.居上对齐 Then
            ToolBUp.Pushed = True
            ToolBMid.Pushed = False
            ToolBDown.Pushed = False
        ElseIf aliH = CellOperation.对齐方式.居下对齐 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = False
            ToolBDown.Pushed = True
        ElseIf aliH = CellOperation.对齐方式.垂直居中 Then
            ToolBUp.Pushed = False
            ToolBMid.Pushed = True
            ToolBDown.Pushed = False
        End If

        ' Skipped while FontFlag is False, that is between a mouse press on a font combo and its
        ' losing focus, so selection changes do not overwrite what the user is choosing.
        If FontFlag = True Then
            ComBoxSize.Text = m_clsCell.GetFontSize(e.newcol, e.newrow)
            ComBoxFont.Text = m_clsCell.GetFontName(e.newcol, e.newrow)
        End If

        ' Each of the three checks below sets its own button whatever this one finds, so the final
        ' state comes from the individual style checks.
        If m_clsCell.GetFontStyle(CellOperation.字体样式.普通, e.newcol, e.newrow) Then         '判断字体样式
            ToolBBig.Pushed = False
            ToolBInclined.Pushed = False
            ToolBLine.Pushed = False
        End If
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

        If m_clsCell.GetTextStyle(e.newcol, e.newrow) = CellOperation.文本风格.多行显示 Then    '判断文本风格
            ToolBShow.Pushed = True
        Else
            ToolBShow.Pushed = False
        End If
    End Sub

#End Region

#Region "状态栏信息"
    Private Sub TimerUndo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUndo.Tick
        ' Each button swaps its image index as well as its Enabled state: 29/27 for undo and 30/28
        ' for redo. Only a state value of exactly 1 counts as available.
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

        ' The null-conditional call yields Nothing when the clipboard returns no data object. VB's
        ' If treats that as False, so all eight paste entries across the menus are then disabled.
        If Clipboard.GetDataObject()?.GetDataPresent(DataFormats.Text) Then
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

        ' StartCol, StartRow, EndCol and EndRow are filled by reference here. Only the first cell
        ' of the selection is described, labelled as string, number or empty according to its data
        ' type.
        MyCell.GetSelectRange(StartCol, StartRow, EndCol, EndRow)                                '状态栏相关属性
        If MyCell.GetCellDataType(StartCol, StartRow, MyCell.GetCurSheet) = CellOperation.数据类型.字符串 Then
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & MyCell.GetCellString(StartCol, StartRow, MyCell.GetCurSheet) & "(字符)"
        ElseIf MyCell.GetCellDataType(StartCol, StartRow, MyCell.GetCurSheet) = CellOperation.数据类型.数字 Then
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & MyCell.GetCellDouble(StartCol, StartRow, MyCell.GetCurSheet) & "(数值)"
        Else
            SBarPalPlace.Text = MyCell.CellToLabel(StartCol, StartRow) & " = " & "(空值)"
        End If
        SBarPal1.Text = MyCell.CellToLabel(StartCol, StartRow) & ":" & MyCell.CellToLabel(EndCol, EndRow)
        ' Because & binds looser than arithmetic, EndCol - StartCol + 1 is computed before
        ' joining. For a selection of B2:D5 this reads 4行×3列.
        SBarPal2.Text = (EndRow - StartRow + 1) & "行×" & EndCol - StartCol + 1 & "列"

        ' Sums the selection's column widths and row heights afresh each tick. When UnitFlag is
        ' True, mode 1 values are added as returned; otherwise mode 0 values are divided by 10.
        ' For example, three columns of 250 in mode 0 total 75.
        dblWidths = 0                                                                           '状态栏宽度高度属性
        dblHeights = 0
        For i = StartCol To EndCol
            If UnitFlag = True Then
                dblWidths = dblWidths + MyCell.GetColWidth(1, i, MyCell.GetCurSheet)
            Else
                dblWidths = dblWidths + MyCell.GetColWidth(0, i, MyCell.GetCurSheet) / 10.0
            End If
        Next
        For i = StartRow To EndRow
            If UnitFlag = True Then
                dblHeights = dblHeights + MyCell.GetRowHeight(1, i, MyCell.GetCurSheet)
            Else
                dblHeights = dblHeights + MyCell.GetRowHeight(0, i, MyCell.GetCurSheet) / 10.0
            End If
        Next
        SBarPal3.Text = "宽:" & dblWidths & " 高:" & dblHeights
    End Sub

    ''' <summary>
    ''' Only a right-click on SBarPal3 opens the unit menu. Its check marks are set from UnitFlag
    ''' first (True checks TmbiPels, False checks TmbiMm), and the screen mouse position is
    ''' converted to form coordinates for Show.
    ''' </summary>
    Private Sub StatusBar_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar.PanelClick
        If e.StatusBarPanel Is SBarPal3 Then                                                                            '宽高单位右键菜单显示
            If e.Button = MouseButtons.Right Then
                If UnitFlag = True Then
                    TmbiPels.Checked = True
                    TmbiMm.Checked = False
                Else
                    TmbiMm.Checked = True
                    TmbiPels.Checked = False
                End If
                ContextMenuStats.Show(Me, Me.PointToClient(MousePosition))
            End If
        End If
    End Sub
#End Region

#Region "右键菜单"
    ''' <summary>
    ''' Implicit numbering makes 行头菜单 2 and 列头菜单 3, 表页菜单 is explicitly 5, and 4 is unused. The short
    ''' names are aliases of the same values, so 行 equals 2 and 表页行 equals 5.
    ''' </summary>
    Public Enum 右键菜单
        单元格菜单 = 1
        行头菜单
        列头菜单
        表页菜单 = 5
        单元格 = 单元格菜单
        行 = 行头菜单
        列 = 列头菜单
        表页行 = 表页菜单
    End Enum

    ''' <summary>
    ''' Clearing FontFlag on mouse press, rather than on focus, stops MyCell_SelChanged from writing
    ''' into the combos while the user picks a size. The matching LostFocus handler turns syncing
    ''' back on.
    ''' </summary>
    Private Sub ComBoxSize_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComBoxSize.MouseDown
        FontFlag = False
    End Sub

    Private Sub ComBoxSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxSize.LostFocus
        FontFlag = True
    End Sub

    ''' <summary>
    ''' Same suspend-and-restore pairing for the font-name combo. Both combos share the one
    ''' FontFlag, so focus leaving either one re-enables syncing for both.
    ''' </summary>
    Private Sub ComBoxFont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComBoxFont.MouseDown
        FontFlag = False
    End Sub

    Private Sub ComBoxFont_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.LostFocus
        FontFlag = True
    End Sub
#End Region

    Private Sub ContextMenuDraw_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuDraw.Popup
    End Sub
#Region "菜单资源"
#End Region
End Class
