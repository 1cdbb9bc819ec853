' Sets up the spreadsheet form's menus and sends every main-menu click to the cell-operation
' object m_clsCell. UILoad hands the grid control to m_clsCell, attaches one click handler to each
' leaf item of the main menu and of seven context menus, fills the font and line-style combo
' boxes, places the grid under the format toolbar, starts the undo timer and creates a blank
' document. Main-menu clicks then reach MenuItemClickEvent, which finds the clicked item by
' comparing menu handles and calls the matching m_clsCell method. Context-menu leaves are routed
' to CMenuItemClickEvent instead. Exceptions raised while wiring or dispatching go to
' ShowExceptionMsg and are not rethrown.
Imports System
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports ZALRETO
Imports ApplicationLog
Imports System.Runtime.InteropServices
Imports AxCELL50Lib
Imports DalteTia.MessageShow

Partial Public Class SolvaBex
    Inherits System.Windows.Forms.Form

#Region "菜单事件"

#Region "UILoad"

    Private Sub UILoad()
        ' Assigned before any other m_clsCell call in this method, including the FileNew at the
        ' end, so those calls run with the grid control already set.
        m_clsCell.MyCell = MyCell
        Dim mbi As MenuItem
        ' Only the top-level items are walked here; AddMenuEvent descends into each submenu
        ' itself.
        For Each mbi In Menu.MenuItems
            AddMenuEvent(mbi)
        Next
        Dim mbi1 As MenuItem
        ' Context menus use AddContextMenuEvent so their leaves are handled by
        ' CMenuItemClickEvent, not MenuItemClickEvent; the six loops below repeat this for the
        ' other context menus.
        For Each mbi1 In ContextMenuUnit.MenuItems
            AddContextMenuEvent(mbi1)
        Next
        Dim mbi2 As MenuItem
        For Each mbi2 In ContextMenuRow.MenuItems
            AddContextMenuEvent(mbi2)
        Next
        Dim mbi3 As MenuItem
        For Each mbi3 In ContextMenuCol.MenuItems
            AddContextMenuEvent(mbi3)
        Next
        Dim mbi4 As MenuItem
        For Each mbi4 In ContextMenuSheet.MenuItems
            AddContextMenuEvent(mbi4)
        Next
        Dim mbi5 As MenuItem
        For Each mbi5 In ContextMenuDraw.MenuItems
            AddContextMenuEvent(mbi5)
        Next
        Dim mbi6 As MenuItem
        For Each mbi6 In ContextMenuErasure.MenuItems
            AddContextMenuEvent(mbi6)
        Next
        Dim mbi7 As MenuItem
        For Each mbi7 In ContextMenuStats.MenuItems
            AddContextMenuEvent(mbi7)
        Next

        ' Fills the font box with the name of each font family installed on the machine, in the
        ' order FontFamily.Families returns them.
        For Each family As FontFamily In FontFamily.Families
            ComBoxFont.Items.Add(family.Name)
        Next
        ' Grid top equals the bottom edge of the format toolbar; a toolbar at Y = 50 with height
        ' 28 puts the grid at Y = 78.
        MyCell.Location = New Point(0, ToolBarFormat.Location.Y + ToolBarFormat.Size.Height)
        ' Width fills the client area. Height is client height minus the toolbar bottom minus the
        ' standard bar height, plus 5. With a client height of 600, a toolbar bottom of 78 and a
        ' standard bar of 25, the result is 600 - 78 - 25 + 5 = 502.
        MyCell.Size = New Size(ClientSize.Width, ClientSize.Height - ToolBarFormat.Location.Y - ToolBarFormat.Size.Height - StandardBar.Size.Height + 5)
        Call intComboImage()
        TimerUndo.Start()
        ' Unlike the New menu path, the result of FileNew is ignored here, so a failure shows no
        ' error and ShowTitle still runs.
        Call m_clsCell.FileNew()
        ShowTitle()
    End Sub

    ''' <summary>
    ''' Adds eleven entries with empty text and the numbers 0 to 10 in order, so each entry's
    ''' position in the list equals the number it was created with.
    ''' </summary>
    Private Sub intComboImage()
        ComboImage.imagelist = LineImg
        ' DropDownList lets the user only pick an existing entry; no free text can be typed.
        ComboImage.DropDownStyle = ComboBoxStyle.DropDownList
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 0))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 1))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 2))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 3))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 4))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 5))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 6))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 7))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 8))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 9))
        ComboImage.Items.Add(New comboEX.ComboBoxExItem("", 10))
        ' Selects the first entry so the box never starts with nothing selected.
        ComboImage.SelectedIndex = 0
    End Sub

#End Region

#Region "配置菜单事件"

    ''' <summary>
    ''' Works recursively. A leaf item gets MenuItemClickEvent as its Click handler, and a parent
    ''' item gets none; only its children are visited. Each call adds one more handler, so if wiring
    ''' ran twice for an item, one click would be dispatched twice.
    ''' </summary>
    Private Sub AddMenuEvent(ByRef mbi As MenuItem)
        Try
            If Not mbi.IsParent Then
                AddHandler mbi.Click, AddressOf MenuItemClickEvent
            Else
                Dim mbiChild As MenuItem
                For Each mbiChild In mbi.MenuItems
                    AddMenuEvent(mbiChild)
                Next
            End If
        Catch ex As Exception
            ' Each recursive call has its own Try, so a failure on one item is reported and the
            ' caller's loop continues with that item's siblings.
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Same recursive wiring as AddMenuEvent, but leaves are attached to CMenuItemClickEvent.
    ''' </summary>
    Private Sub AddContextMenuEvent(ByRef Cmbi As MenuItem)
        Try
            If Not Cmbi.IsParent Then
                AddHandler Cmbi.Click, AddressOf CMenuItemClickEvent
            Else
                Dim mbiChild As MenuItem
                For Each mbiChild In Cmbi.MenuItems
                    AddContextMenuEvent(mbiChild)
                Next
            End If
        Catch ex As Exception
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

#End Region

#Region "菜单点击事件或工具栏点击事件都走这里"

    ''' <summary>
    ''' Select Case tests the cases from the top and runs only the first whose handle matches. A
    ''' clicked item that matches no case falls through without any action.
    ''' </summary>
    Private Sub MenuItemClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim mbi As MenuItem
            ' Implicit conversion from Object; if sender is not a MenuItem, the cast throws and
            ' the Catch below reports it.
            mbi = sender
            Select Case mbi.Handle.ToInt64
                Case mbiFileNew.Handle.ToInt64
                    ' FileNew, FileOpen, FileSave and FileSaveAs return a Boolean. True refreshes
                    ' the title to match the current file, and False calls ShowError.
                    If m_clsCell.FileNew Then
                        Call ShowTitle()
                    Else
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiFileOpen.Handle.ToInt64
                    If m_clsCell.FileOpen Then
                        Call ShowTitle()
                    Else
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiFileSave.Handle.ToInt64
                    If m_clsCell.FileSave Then
                        Call ShowTitle()
                    Else
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiFileSaveAs.Handle.ToInt64
                    If m_clsCell.FileSaveAs Then
                        Call ShowTitle()
                    Else
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiFileSheetSaveAS.Handle.ToInt64
                    ' Saving a sheet separately does not change the current document, so only a
                    ' failure is reported and the title is left alone.
                    If Not m_clsCell.FileSheetSaveAs Then

                        Call ShowError()
                    End If
                    Exit Sub
                ' Page setup, preview and print calls return nothing that is checked here.
                Case mbiFilePageSetup.Handle.ToInt64
                    Call m_clsCell.FilePrintPageSet()
                    Exit Sub
                Case mbiFilePrintPreview.Handle.ToInt64
                    Call m_clsCell.FilePrintPreview()
                    Exit Sub
                Case mbiFilePrint.Handle.ToInt64
                    Call m_clsCell.FilePrintPage()
                    Exit Sub
                Case mbiPrintSelect.Handle.ToInt64
                    Call m_clsCell.FilePrintSelect()
                    Exit Sub
                Case mbiFileQuit.Handle.ToInt64
                    ' Closes through the form's normal close sequence rather than ending the
                    ' process directly.
                    Me.Close()
                    Exit Sub
                Case mbiEditUnDo.Handle.ToInt64
                    Call m_clsCell.EditUnDo()
                    Exit Sub
                Case mbiEditRedo.Handle.ToInt64
                    Call m_clsCell.EditRedo()
                    Exit Sub
                Case mbiEditCut.Handle.ToInt64
                    Call m_clsCell.EditCut()
                    Exit Sub
                Case mbiEditCopy.Handle.ToInt64
                    Call m_clsCell.EditCopy()
                    Exit Sub
                Case mbiEditPaste.Handle.ToInt64
                    Call m_clsCell.EditPaste()
                    Exit Sub
                Case mbiEditSelPaste.Handle.ToInt64
                    Call m_clsCell.EditSelPaste()
                    Exit Sub
                Case mbiEditFind.Handle.ToInt64
                    Call m_clsCell.EditFind()
                    Exit Sub
                Case mbiEditReplace.Handle.ToInt64
                    Call m_clsCell.EditReplace()
                    Exit Sub
                Case mbiEditGoto.Handle.ToInt64
                    Call m_clsCell.EditGoto()
                    Exit Sub
                Case mbiEditClearFormula.Handle.ToInt64
                    ' The four clear commands share EditClear and differ only in the 清除形式 value
                    ' passed: 公式, 格式, 文字 or 全部.
                    Call m_clsCell.EditClear(CellOperation.清除形式.公式)
                    Exit Sub
                Case mbiEditClearFormat.Handle.ToInt64
                    Call m_clsCell.EditClear(CellOperation.清除形式.格式)
                    Exit Sub
                Case mbiEditClearContext.Handle.ToInt64
                    Call m_clsCell.EditClear(CellOperation.清除形式.文字)
                    Exit Sub
                Case mbiEditClearAll.Handle.ToInt64
                    Call m_clsCell.EditClear(CellOperation.清除形式.全部)
                    Exit Sub
                Case mbiEditSelAll.Handle.ToInt64
                    ' The check mark is set from EditSelAll's return value, not flipped here, so
                    ' it always shows what m_clsCell reports.
                    mbiEditSelAll.Checked = m_clsCell.EditSelAll()
                    Exit Sub
                Case mbiFormatCell.Handle.ToInt64
                    Call m_clsCell.ForamtCellProperty()
                    Exit Sub
                Case mbiFormatSheetSize.Handle.ToInt64
                    ' FormatSheetSize handles sheet size, row height and column width, selected by
                    ' the 对象 value 表页, 行 or 列.
                    Call m_clsCell.FormatSheetSize(CellOperation.对象.表页)
                    Exit Sub
                Case mbiFormatInsRow.Handle.ToInt64
                    ' Row, column and sheet commands all go through SheetOperator as an 操作 (插入,
                    ' 删除, 追加, 隐藏, 取消隐藏) paired with an 对象.
                    Call m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatDelRow.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatAppRow.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatRowHeight.Handle.ToInt64
                    Call m_clsCell.FormatSheetSize(CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatRowHidden.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatRowUnHidden.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatInsCol.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatDelCol.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatAppCol.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatColWidth.Handle.ToInt64
                    Call m_clsCell.FormatSheetSize(CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatColHidden.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatColUnHidden.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatDrawLine.Handle.ToInt64
                    Call m_clsCell.FormatDrawline()
                    Exit Sub
                Case mbiFormatInsPic.Handle.ToInt64
                    Call m_clsCell.FormatPicture(CellOperation.操作.插入)
                    Exit Sub
                Case mbiFormatDelPic.Handle.ToInt64
                    Call m_clsCell.FormatPicture(CellOperation.操作.删除)
                    Exit Sub
                Case mbiFormatMerge.Handle.ToInt64
                    ' One method covers both merge and split: True for the merge item and False
                    ' for the separator item.
                    Call m_clsCell.FormatMerge(True)
                    Exit Sub
                Case mbiFormatSeparator.Handle.ToInt64
                    Call m_clsCell.FormatMerge(False)
                    Exit Sub
                Case mbiFormatBestHeight.Handle.ToInt64
                    Call m_clsCell.FormatBestSize(CellOperation.对象.行)
                    Exit Sub
                Case mbiFormatBestWidth.Handle.ToInt64
                    Call m_clsCell.FormatBestSize(CellOperation.对象.列)
                    Exit Sub
                Case mbiFormatCellData.Handle.ToInt64
                    ' Like SheetDataSource below, the Boolean result is checked and a failure
                    ' calls ShowError.
                    If Not m_clsCell.FormatCellData Then
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiFormulaInput.Handle.ToInt64
                    Call m_clsCell.FormulaInput()
                    Exit Sub
                Case mbiSheetRename.Handle.ToInt64
                    Call m_clsCell.SheetReName()
                    Exit Sub
                Case mbiSheetProtected.Handle.ToInt64
                    Call m_clsCell.SheetProtected()
                    Exit Sub
                Case mbiSheetIns.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.表页)
                    Exit Sub
                Case mbiSheetDel.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.表页)
                    Exit Sub
                Case mbiSheetAppend.Handle.ToInt64
                    Call m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
                    Exit Sub
                Case mbiSheetDataSource.Handle.ToInt64
                    If Not m_clsCell.SheetDataSource Then
                        Call ShowError()
                    End If
                    Exit Sub
                Case mbiSheetFillData.Handle.ToInt64
                    If Not m_clsCell.RunView(False) Then
                    End If
                    Exit Sub
                Case mbiSheetClearData.Handle.ToInt64
                    ' Clearing data calls SheetFillData with False, while filling goes through
                    ' RunView instead.
                    Call m_clsCell.SheetFillData(False)
                    Exit Sub
                Case mbiFileImpTXT.Handle.ToInt64
                    ' Import and export pick the format through a 文件类型 value; the batch Excel
                    ' import uses its own method, BacthExcel.
                    Call m_clsCell.FileImpFile(CellOperation.文件类型.文本文件)
                    Exit Sub
                Case mbiFileImpXLS.Handle.ToInt64
                    Call m_clsCell.FileImpFile(CellOperation.文件类型.Excel文件)
                    Exit Sub
                Case mbiFileImpMXLS.Handle.ToInt64
                    Call m_clsCell.BacthExcel()
                    Exit Sub
                Case mbiFileImpCSV.Handle.ToInt64
                    Call m_clsCell.FileImpFile(CellOperation.文件类型.CSV文件)
                    Exit Sub
                Case mbiFileExpTXT.Handle.ToInt64
                    Call m_clsCell.FileExpFile(CellOperation.文件类型.文本文件)
                    Exit Sub
                Case mbiFileExpCSV.Handle.ToInt64
                    Call m_clsCell.FileExpFile(CellOperation.文件类型.CSV文件)
                    Exit Sub
                Case mbiExpHTML.Handle.ToInt64
                    Call m_clsCell.FileExpFile(CellOperation.文件类型.Html文件)
                    Exit Sub
                Case mbiFileExpPDF.Handle.ToInt64
                    Call m_clsCell.FileExpFile(CellOperation.文件类型.PDF文件)
                    Exit Sub
                Case mbiFileExpXLS.Handle.ToInt64
                    Call m_clsCell.FileExpFile(CellOperation.文件类型.Excel文件)
                    Exit Sub
            End Select
        Catch ex As Exception
            ' Any exception from a command is shown with code 0. The handler then returns, and the
            ' form stays open.
            ShowExceptionMsg(ex, 0)
        End Try
    End Sub

#End Region

#End Region
End Class
