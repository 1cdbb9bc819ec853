' Sets up the spreadsheet form and routes its menus to the cell-operation object m_clsCell. UILoad
' binds the grid control to m_clsCell and wires handlers recursively: main-menu leaves go to
' MenuItemClickEvent and context-menu leaves go to CMenuItemClickEvent. It then fills the font and
' line-style combos, sizes the grid and list to the client area, starts the undo timer, and opens
' a blank sheet. MenuItemClickEvent finds the clicked item by its native handle and calls the
' matching m_clsCell command. After a file command it refreshes the title on success or calls
' ShowError on failure.
Imports System.Drawing.Graphics
Imports GMWI.Common.UI
Imports System.Drawing.Printing


Partial Public Class SolvaBexI
    Inherits System.Windows.Forms.Form

#Region " Windows Form 设计器生成的代码 "

    ''' <summary>
    ''' Has no getter; the stored array is read only by the fill-data menu command, which hands
    ''' m_objParamValue to m_clsCell.RunView.
    ''' </summary>
    Public WriteOnly Property ParamValue() As Object()
        Set(ByVal Value As Object())
            m_objParamValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_sCellPath directly, with no validation of the path.
    ''' </summary>
    Public Property InputPath() As String
        Get
            Return m_sCellPath
        End Get
        Set(ByVal Value As String)
            m_sCellPath = Value
        End Set
    End Property


#Region " UI动态加载及事件  "
    ''' <summary>
    ''' Order matters: m_clsCell.MyCell is assigned first because the later FileNew and every menu
    ''' command work through m_clsCell on that grid control.
    ''' </summary>
    Private Sub UILoad()
        m_clsCell.MyCell = MyCell
        Dim item As MenuItem
        ' Only the main menu goes through AddMenuEvent; all seven context menus below go through
        ' AddContextMenuEvent, so their clicks reach a different dispatcher.
        For Each item In Menu.MenuItems
            Call AddMenuEvent(item)
        Next
        For Each item In ContextMenuUnit.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuRow.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuCol.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuSheet.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuDraw.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuErasure.MenuItems
            Call AddContextMenuEvent(item)
        Next
        For Each item In ContextMenuStats.MenuItems
            Call AddContextMenuEvent(item)
        Next

        Dim family As System.Drawing.FontFamily
        ' Every installed font family name is added, so the font combo lists exactly what the
        ' system offers.
        Dim fontfamilys() As FontFamily = System.Drawing.FontFamily.Families
        For Each family In fontfamilys
            ComBoxFont.Items.Add(family.Name)
        Next

        ' The grid sits right of a 240-pixel strip and below the format toolbar. With a 1000x700
        ' client, toolbar at Y 50 and 30 high, and a 20-high status bar, it lands at (240, 80)
        ' with size 760 x 605 (700-50-30-20+5).
        MyCell.Location = New System.Drawing.Point(240, Me.ToolBarFormat.Location.Y + Me.ToolBarFormat.Size.Height)
        MyCell.Size = New System.Drawing.Size(Me.ClientSize.Width - 240, Me.ClientSize.Height - Me.ToolBarFormat.Location.Y - Me.ToolBarFormat.Size.Height - Me.StandardBar.Size.Height + 5)
        ' Only the list's height changes: it stretches from its own top to the status bar, with
        ' the same +5 allowance as the grid.
        lst统计表.Size = New System.Drawing.Size(lst统计表.Size.Width, Me.ClientSize.Height - Me.lst统计表.Location.Y - Me.StandardBar.Size.Height + 5)
        intComboImage()       '图片of画线类型

        TimerUndo.Start()

        ' A blank sheet is created before ShowTitle and GetTJLB so the title and statistics fields
        ' describe the new document.
        m_clsCell.FileNew()      '新建表格
        ShowTitle()              '显示表格标题
        GetTJLB()                '统计字段信息

    End Sub
    ''' <summary>
    ''' Adds eleven text-less items whose image indexes 0 to 10 point into LineImg, so only the line
    ''' pictures show. DropDownList blocks typed entries, and index 0 is preselected so a line style
    ''' is always chosen.
    ''' </summary>
    Private Sub intComboImage()
        ComboImage.imagelist = LineImg
        ComboImage.DropDownStyle = ComboBoxStyle.DropDownList
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 0))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 1))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 2))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 3))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 4))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 5))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 6))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 7))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 8))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 9))
        ComboImage.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 10))
        ComboImage.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Recursive walk: a parent item gets no handler itself, and its children are visited instead,
    ''' so only leaf commands raise MenuItemClickEvent. Each call has its own Try, so a failure on
    ''' one item is reported and its siblings are still wired.
    ''' </summary>
    Private Sub AddMenuEvent(ByRef mbi As MenuItem)
        Try
            If Not mbi.IsParent Then
                AddHandler mbi.Click, AddressOf MenuItemClickEvent
            Else
                Dim item As MenuItem
                For Each item In mbi.MenuItems
                    Call AddMenuEvent(item)
                Next
            End If
        Catch objEx As Exception
            DalteTia.MessageShow.ShowExceptionMsg(objEx, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors AddMenuEvent for context menus, hooking leaves to CMenuItemClickEvent; submenus are
    ''' descended the same way.
    ''' </summary>
    Private Sub AddContextMenuEvent(ByRef Cmbi As MenuItem)
        Try
            If Not Cmbi.IsParent Then
                AddHandler Cmbi.Click, AddressOf CMenuItemClickEvent
            Else
                Dim item As MenuItem
                For Each item In Cmbi.MenuItems
                    Call AddContextMenuEvent(item)
                Next
            End If
        Catch objEx As Exception
            DalteTia.MessageShow.ShowExceptionMsg(objEx, 0)
        End Try
    End Sub


    ''' <summary>
    ''' Single dispatcher for every main-menu leaf. Items are told apart by comparing native handles
    ''' as Int64, and Select Case checks the listed items in order until one matches. A clicked item
    ''' with no case does nothing, and any exception from a command is caught and shown.
    ''' </summary>
    Private Sub MenuItemClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim mi As MenuItem = CType(sender, System.Windows.Forms.MenuItem)
            Dim x As Long = mi.Handle.ToInt64
            Select Case x
                Case mbiFileNew.Handle.ToInt64
                    m_clsCell.FileNew()
                    ShowTitle()
                Case mbiFileOpen.Handle.ToInt64
                    ' The title is refreshed only after a successful open, so a cancelled or
                    ' failed open leaves the old title and shows the error instead.
                    If m_clsCell.FileOpen() Then  '　打开任意单元审核表的文件
                        ShowTitle()
                    Else
                        ShowError()
                    End If

                Case mbiFileSave.Handle.ToInt64
                    ' Same success/failure pattern as open: a successful save refreshes the title,
                    ' and a failure goes to ShowError.
                    If m_clsCell.FileSave Then
                        ShowTitle()
                    Else
                        ShowError()
                    End If
                Case mbiFileSaveAs.Handle.ToInt64
                    If m_clsCell.FileSaveAs() Then
                        ShowTitle()
                    Else
                        ShowError()
                    End If
                Case mbiFileSheetSaveAS.Handle.ToInt64
                    '表页另存为审核表
                    If Not m_clsCell.FileSheetSaveAs() Then
                        ShowError()
                    End If
                Case mbiFilePageSetup.Handle.ToInt64
                    m_clsCell.FilePrintPageSet()
                Case mbiFilePrintPreview.Handle.ToInt64
                    m_clsCell.FilePrintPreview()
                Case mbiFilePrint.Handle.ToInt64
                    m_clsCell.FilePrintPage()
                ' Closing goes through the normal form close path, so the form's closing events
                ' still run.
                Case mbiFileQuit.Handle.ToInt64
                    Me.Close()
                Case mbiEditUnDo.Handle.ToInt64
                    m_clsCell.EditUnDo()
                Case mbiEditRedo.Handle.ToInt64
                    m_clsCell.EditRedo()
                Case mbiEditCut.Handle.ToInt64
                    m_clsCell.EditCut()
                Case mbiEditCopy.Handle.ToInt64
                    m_clsCell.EditCopy()
                Case mbiEditPaste.Handle.ToInt64
                    m_clsCell.EditPaste()
                Case mbiEditSelPaste.Handle.ToInt64
                    m_clsCell.EditSelPaste()
                Case mbiEditFind.Handle.ToInt64
                    m_clsCell.EditFind()
                Case mbiEditReplace.Handle.ToInt64
                    m_clsCell.EditReplace()
                Case mbiEditGoto.Handle.ToInt64
                    m_clsCell.EditGoto()
                Case mbiEditClearFormula.Handle.ToInt64
                    ' The four clear commands share EditClear and differ only in the
                    ' CellOperation.清除形式 value: formula, format, text or all.
                    m_clsCell.EditClear(CellOperation.清除形式.公式)
                Case mbiEditClearFormat.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.格式)
                Case mbiEditClearContext.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.文字)
                Case mbiEditClearAll.Handle.ToInt64
                    m_clsCell.EditClear(CellOperation.清除形式.全部)
                Case mbiEditSelAll.Handle.ToInt64
                    ' The menu's check mark mirrors the Boolean returned by EditSelAll rather than
                    ' simply toggling.
                    mbiEditSelAll.Checked = m_clsCell.EditSelAll()
                Case mbiFormatCell.Handle.ToInt64
                    m_clsCell.ForamtCellProperty()
                Case mbiFormatSheetSize.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.表页)
                Case mbiFormatInsRow.Handle.ToInt64
                    ' Row, column and sheet insert, delete, append, hide and unhide all go through
                    ' SheetOperator, paired by an 操作 action and an 对象 target.
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
                Case mbiFormatDelRow.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                Case mbiFormatAppRow.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                Case mbiFormatRowHeight.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.行)
                Case mbiFormatRowHidden.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                Case mbiFormatRowUnHidden.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)
                Case mbiFormatInsCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
                Case mbiFormatDelCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
                Case mbiFormatAppCol.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
                Case mbiFormatColWidth.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.列)
                Case mbiFormatColHidden.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.列)
                Case mbiFormatColUnHidden.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.列)
                Case mbiFormatDrawLine.Handle.ToInt64
                    m_clsCell.FormatDrawline()
                Case mbiFormatInsPic.Handle.ToInt64
                    m_clsCell.FormatPicture(CellOperation.操作.插入)
                Case mbiFormatDelPic.Handle.ToInt64
                    m_clsCell.FormatPicture(CellOperation.操作.删除)
                ' Merge and split share FormatMerge: True merges the selection, and False (the
                ' separator item) splits it.
                Case mbiFormatMerge.Handle.ToInt64
                    m_clsCell.FormatMerge(True)
                Case mbiFormatSeparator.Handle.ToInt64
                    m_clsCell.FormatMerge(False)
                Case mbiFormatBestHeight.Handle.ToInt64
                    m_clsCell.FormatBestSize(CellOperation.对象.行)
                Case mbiFormatBestWidth.Handle.ToInt64
                    m_clsCell.FormatBestSize(CellOperation.对象.列)
                Case mbiFormatCellData.Handle.ToInt64
                    If Not m_clsCell.FormatCellData() Then
                        ShowError()
                    End If
                Case mbiFormulaInput.Handle.ToInt64
                    m_clsCell.FormulaInput()
                Case mbiSheetRename.Handle.ToInt64
                    m_clsCell.SheetReName()
                Case mbiSheetProtected.Handle.ToInt64
                    m_clsCell.SheetProtected()
                Case mbiSheetIns.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.表页)
                Case mbiSheetDel.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.表页)
                Case mbiSheetAppend.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
                Case mbiSheetDataSource.Handle.ToInt64
                    If Not m_clsCell.SheetDataSource() Then
                        ShowError()
                    End If
                Case mbiSheetFillData.Handle.ToInt64
                    ' Fill passes the array stored by ParamValue, or Nothing if it was never set,
                    ' to RunView with False; the result triggers nothing here.
                    If Not m_clsCell.RunView(m_objParamValue, False) Then
                    End If
                Case mbiSheetClearData.Handle.ToInt64
                    ' Clearing data reuses SheetFillData with False rather than a separate clear
                    ' method.
                    If Not m_clsCell.SheetFillData(False) Then
                        ShowError()
                    End If
                Case mbiFileImpTXT.Handle.ToInt64
                    ' Imports and exports share FileImpFile and FileExpFile, chosen by the
                    ' CellOperation.文件类型 value; only the batch Excel import has its own method.
                    m_clsCell.FileImpFile(CellOperation.文件类型.文本文件)
                Case mbiFileImpXLS.Handle.ToInt64
                    m_clsCell.FileImpFile(CellOperation.文件类型.Excel文件)
                Case mbiFileImpMXLS.Handle.ToInt64
                    m_clsCell.BacthExcel() '批量导入*.xls 表格数据
                Case mbiFileImpCSV.Handle.ToInt64
                    m_clsCell.FileImpFile(CellOperation.文件类型.CSV文件)
                Case mbiFileExpTXT.Handle.ToInt64
                    m_clsCell.FileExpFile(CellOperation.文件类型.文本文件)
                Case mbiFileExpCSV.Handle.ToInt64
                    m_clsCell.FileExpFile(CellOperation.文件类型.CSV文件)
                Case mbiExpHTML.Handle.ToInt64
                    m_clsCell.FileExpFile(CellOperation.文件类型.Html文件)
                Case mbiFileExpPDF.Handle.ToInt64
                    m_clsCell.FileExpFile(CellOperation.文件类型.PDF文件)
                Case mbiFileExpXLS.Handle.ToInt64
                    m_clsCell.FileExpFile(CellOperation.文件类型.Excel文件)
            End Select
        Catch objEx As Exception
            ' Every command failure ends here with code 0, so one bad menu action does not stop
            ' the form.
            DalteTia.MessageShow.ShowExceptionMsg(objEx, 0)
        End Try
    End Sub

#End Region
#End Region

End Class
