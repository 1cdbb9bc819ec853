' Connects the format toolbar, the status bar and the cell grid control `mycell` to the cell
' helper `m_clsCell`. Toolbar clicks change the formatting of the current selection, and selection
' changes push the new cell's formatting back into the toolbar's pushed states. A timer polls
' undo, redo and clipboard state and refreshes the status bar panels. The shared flag `FontFlag`
' stops a selection change from overwriting the font combo boxes while the user is editing them,
' and `UnitFlag` chooses how sizes are summed for display.
Option Strict Off
Option Explicit On
Imports System.Data
Imports AxCELL50Lib

Partial Public Class SolvaBexEdit
	Inherits System.Windows.Forms.form

	''' <summary>
	''' Members have the values 1, 2, 3 and 5, and the last four members repeat those values, so
	''' each of them compares equal to the member it is assigned from.
	''' </summary>
	Enum 右键菜单
		单元格菜单 = &H1
		行头菜单 = &H2
		列头菜单 = &H3
		表页菜单 = &H5
		单元 = 单元格菜单
		行 = 行头菜单
		列 = 列头菜单
		表页 = 表页菜单
	End Enum

	''' <summary>
	''' Buttons are told apart only by `ToolTipText`, so changing a button's tooltip text stops its
	''' case below from running. For toggle buttons, `Pushed` already holds the new state when this
	''' handler runs.
	''' </summary>
	Private Sub ToolBarFormat_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarFormat.ButtonClick
		Dim Button As System.Windows.Forms.ToolBarButton = eventArgs.Button
		
		Select Case Button.ToolTipText
			Case "粗体"
				If (Button.Pushed) Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, True)
				Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.粗体, False)
				End If
			Case "斜体"
				If (Button.Pushed) Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, True)
				Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.斜体, False)
				End If
			Case "下划线"
				If (Button.Pushed) Then
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, True)
				Else
                    m_clsCell.SetFontSize(CellOperation.字体样式.下划线, False)
				End If
			Case "背景色"
                m_clsCell.SetBackColor()
			Case "字体色"
                m_clsCell.SetTxtColor()
			Case "折行显示"
				If (Button.Pushed) Then
                    m_clsCell.SetTextStyle(CellOperation.文本风格.多行显示)
				Else
                    m_clsCell.SetTextStyle(CellOperation.文本风格.普通)
				End If
			Case "居左"
				If (Button.Pushed) Then
					ToolBCenter.Pushed = False
                    ToolBRight.Pushed = False
                    ' Pushing one button of the horizontal group releases the other two. The new
                    ' horizontal value is added to the current `GetAlignH()` value so the vertical
                    ' part of the alignment is kept. This relies on the two parts not sharing enum
                    ' values.
                    m_clsCell.SetAlign(CellOperation.对齐方式.居左对齐 + m_clsCell.GetAlignH())
				Else
                    ' Releasing the pushed button resets only the horizontal part to the `默认`
                    ' value and keeps the current vertical part.
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
				End If
			Case "水平居中"
				If (Button.Pushed) Then
					ToolBLeft.Pushed = False
                    ToolBRight.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.水平居中 + m_clsCell.GetAlignH())
				Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
				End If
			Case "居右"
				If (Button.Pushed) Then
					ToolBLeft.Pushed = False
                    ToolBCenter.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居右对齐 + m_clsCell.GetAlignH())
				Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH())
				End If
			Case "居上"
				If (Button.Pushed) Then
					ToolBMid.Pushed = False
                    ToolBDown.Pushed = False
                    ' The vertical group works the same way in mirror: the other two vertical
                    ' buttons are released and the current `GetAlignW()` value is added so the
                    ' horizontal part survives.
                    m_clsCell.SetAlign(CellOperation.对齐方式.居上对齐 + m_clsCell.GetAlignW())
				Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
				End If
			Case "垂直居中"
				If (Button.Pushed) Then
					ToolBUp.Pushed = False
                    ToolBDown.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.垂直居中 + m_clsCell.GetAlignW())
				Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
				End If
			Case "居下"
				If (Button.Pushed) Then
					ToolBUp.Pushed = False
                    ToolBMid.Pushed = False
                    m_clsCell.SetAlign(CellOperation.对齐方式.居下对齐 + m_clsCell.GetAlignW())
				Else
                    m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW())
				End If
			Case "网格线"
                ' The line style passed is the combo index plus 2, so index 0 gives 2. With no
                ' item selected, `SelectedIndex` is -1 and 1 is passed.
                m_clsCell.DrawNet(CellOperation.绘画类型.网格线, ComboImage.SelectedIndex + 2)
			Case "抹网格线"
                m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)
		End Select
	End Sub

	Private Sub SolvaBex_SizeChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.SizeChanged
		' Places the grid directly under the format toolbar. Its height is the client height minus
		' the toolbar's bottom edge and the `StandardBar` height, plus 5. For example, a client
		' height of 600 with the toolbar at Y 28, height 28, and a bar of 22 gives 527.
		mycell.Location = New System.Drawing.Point(0, ToolBarFormat.Location.Y + ToolBarFormat.Size.Height)
		mycell.Size = New System.Drawing.Size(Me.ClientSize.Width, Me.ClientSize.Height - ToolBarFormat.Location.Y - ToolBarFormat.Size.Height - StandardBar.Size.Height + 5)


	End Sub

    ''' <summary>
    ''' Page-break toggles are reached by their fixed positions 23 and 24 in `StandardBar.Buttons`,
    ''' so reordering that toolbar moves these states onto other buttons.
    ''' </summary>
    Private Sub MyCell_SelChanged(ByVal eventSender As System.Object, ByVal eventArgs As AxCELL50Lib._DCell2000Events_SelChangedEvent) Handles mycell.SelChanged
        If mycell.IsColPageBreak(eventArgs.newcol) Then
            Me.StandardBar.Buttons(23).Pushed = True

        Else
            Me.StandardBar.Buttons(23).Pushed = False
        End If

        If mycell.IsRowPageBreak(eventArgs.newrow) Then
            Me.StandardBar.Buttons(24).Pushed = True
        Else
            Me.StandardBar.Buttons(24).Pushed = False
        End If

        Dim AlignW As CellOperation.对齐方式
        AlignW = m_clsCell.GetAlignW(eventArgs.newcol, eventArgs.newrow)

        ' Horizontal codes map as 1 to left, 2 to right and 4 to centre. Any code other than 0, 1,
        ' 2 or 4 leaves the three buttons as they were.
        Select Case AlignW
            Case 0
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False

            Case 1
                ToolBLeft.Pushed = True
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = False

            Case 2
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = False
                ToolBRight.Pushed = True

            Case 4
                ToolBLeft.Pushed = False
                ToolBCenter.Pushed = True
                ToolBRight.Pushed = False
        End Select

        Dim AlignH As CellOperation.对齐方式

        AlignH = m_clsCell.GetAlignH(eventArgs.newcol, eventArgs.newrow)
        ' An alignment value that matches none of these branches leaves the vertical buttons
        ' unchanged.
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

        ' `FontFlag` is False from a mouse-down on either font combo until that combo loses focus.
        ' This keeps a selection change from replacing text the user is typing or choosing.
        If FontFlag Then
            ComBoxSize.Text = m_clsCell.GetFontSize(eventArgs.newcol, eventArgs.newrow)
            ComBoxFont.Text = m_clsCell.GetFontName(eventArgs.newcol, eventArgs.newrow)
        End If

        ' All three style buttons are released for a plain cell, although each of them is then set
        ' again by its own check below.
        If m_clsCell.GetFontStyle(CellOperation.字体样式.普通, eventArgs.newcol, eventArgs.newrow) Then
            ToolBBig.Pushed = False
            ToolBInclined.Pushed = False
            ToolBLine.Pushed = False
        End If

        If m_clsCell.GetFontStyle(CellOperation.字体样式.粗体, eventArgs.newcol, eventArgs.newrow) Then
            ToolBBig.Pushed = True
        Else
            ToolBBig.Pushed = False
        End If

        If m_clsCell.GetFontStyle(CellOperation.字体样式.斜体, eventArgs.newcol, eventArgs.newrow) Then
            ToolBInclined.Pushed = True
        Else
            ToolBInclined.Pushed = False
        End If

        If m_clsCell.GetFontStyle(CellOperation.字体样式.下划线, eventArgs.newcol, eventArgs.newrow) Then
            ToolBLine.Pushed = True
        Else
            ToolBLine.Pushed = False
        End If


        If m_clsCell.GetTextStyle(eventArgs.newcol, eventArgs.newrow) = CellOperation.文本风格.多行显示 Then
            ToolBShow.Pushed = True
        Else
            ToolBShow.Pushed = False
        End If

    End Sub

    ''' <summary>
    ''' Polls on every tick. An undo or redo state of exactly 1 enables the menu item and the
    ''' toolbar button, and swaps the button to its enabled image index.
    ''' </summary>
    Private Sub TimerUndo_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerUndo.Tick

        If mycell.GetUndoState = 1 Then
            mbiEditUnDo.Enabled = True
            ToolBUndo.ImageIndex = 29
            ToolBUndo.Enabled = True
        Else
            mbiEditUnDo.Enabled = False
            ToolBUndo.ImageIndex = 27
            ToolBUndo.Enabled = False

        End If

        If mycell.GetRedoState = 1 Then
            mbiEditRedo.Enabled = True
            ToolBGoon.ImageIndex = 30
            ToolBGoon.Enabled = True
        Else
            mbiEditRedo.Enabled = False
            ToolBGoon.ImageIndex = 28
            ToolBGoon.Enabled = False
        End If


        ' If the clipboard returns no data object, the null-conditional yields Nothing, which the
        ' `If` treats as False, so the paste items are disabled. The main, column, row and other
        ' context menus all get the same paste state.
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

        ' Fills the shared fields `StartCol`, `StartRow`, `EndCol` and `EndRow` with the selection
        ' corners. Everything below describes the selection from these values.
        mycell.GetSelectRange(StartCol, StartRow, EndCol, EndRow)

        ' Only the top-left cell of the selection is shown. Data type 1 is read as a string, 2 is
        ' read as a double, and any other type is shown as an empty value.
        If mycell.GetCellDataType(StartCol, StartRow, mycell.GetCurSheet) = 1 Then
            SBarPalPlace.Text = mycell.CellToLabel(StartCol, StartRow) & " = " & mycell.GetCellString(StartCol, StartRow, mycell.GetCurSheet) & "(字符)"
        ElseIf mycell.GetCellDataType(StartCol, StartRow, mycell.GetCurSheet) = 2 Then
            SBarPalPlace.Text = mycell.CellToLabel(StartCol, StartRow) & " = " & mycell.GetCellDouble(StartCol, StartRow, mycell.GetCurSheet) & "(数值)"
        Else
            SBarPalPlace.Text = mycell.CellToLabel(StartCol, StartRow) & " = (空值)"
        End If

        SBarPal1.Text = mycell.CellToLabel(StartCol, StartRow) & ":" & mycell.CellToLabel(EndCol, EndRow)
        ' Counts are inclusive. For example, rows 3 to 5 and columns 2 to 2 give 3 rows by 1
        ' column.
        SBarPal2.Text = CStr(EndRow - StartRow + 1) & "行×" & CStr(EndCol - StartCol + 1) & "列"

        ' The totals are shared fields, so they must be reset on every tick or they would keep
        ' growing across ticks.
        dblWidths = 0
        dblHeights = 0
        For i = StartCol To EndCol
            If UnitFlag Then
                ' When `UnitFlag` is True, widths are read with mode 1 and summed as they are.
                ' Otherwise mode 0 is read and each value is divided by 10, so 254 adds 25.4.
                dblWidths = dblWidths + mycell.GetColWidth(1, i, mycell.GetCurSheet)
            Else
                dblWidths = dblWidths + mycell.GetColWidth(0, i, mycell.GetCurSheet) / 10
            End If
        Next i


        For i = StartRow To EndRow
            If UnitFlag Then
                dblHeights = dblHeights + mycell.GetRowHeight(1, i, mycell.GetCurSheet)
            Else
                dblHeights = dblHeights + mycell.GetRowHeight(0, i, mycell.GetCurSheet) / 10
            End If
        Next i

        SBarPal3.Text = "宽:" & CStr(dblWidths) & " 高:" & CStr(dblHeights)

    End Sub


    Private Sub StatusBar_PanelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar.PanelClick
        Dim panel As System.Windows.Forms.StatusBarPanel = eventArgs.StatusBarPanel

        ' Only a right click on the size panel opens the menu. `And` evaluates both tests even
        ' when the panel does not match.
        If panel Is SBarPal3 And eventArgs.Button = Windows.Forms.MouseButtons.Right Then

            ' Ticks the menu item that matches the current `UnitFlag`, so the menu shows which way
            ' the size panel is being summed.
            If UnitFlag Then
                TmbiPels.Checked = True
                TmbiMm.Checked = False
            Else
                TmbiMm.Checked = True
                TmbiPels.Checked = False
            End If

            ' `Control.MousePosition` is in screen coordinates and is converted to form
            ' coordinates because `Show` places the menu relative to `Me`.
            ContextMenuStats.Show(Me, Me.PointToClient(Control.MousePosition))
        End If
    End Sub

    Private Sub ComBoxSize_MouseDown(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ComBoxSize.MouseDown
        ' Pauses the selection-driven refresh of the size and font combo boxes until focus leaves
        ' this combo.
        FontFlag = False
    End Sub

    Private Sub ComBoxSize_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBoxSize.LostFocus
        ' Resumes the refresh, but only from the next selection change, so the combo keeps its
        ' text until then.
        FontFlag = True

    End Sub

    Private Sub ComBoxFont_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComBoxFont.MouseDown
        FontFlag = False
    End Sub

    Private Sub ComBoxFont_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBoxFont.LostFocus
        FontFlag = True
    End Sub

    Public Sub SetUserDataSet(ByRef ds As DataSet)

        ' Passing Nothing leaves the helper's current `UserDataSet` in place rather than clearing
        ' it.
        If Not ds Is Nothing Then
            m_clsCell.UserDataSet = ds
        End If

    End Sub

End Class
