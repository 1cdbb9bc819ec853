' Runs a report-editing form built around a grid control (mycell) and a helper object, m_clsCell,
' which carries out the file, edit, format and data commands. Callers set Filename, ParamValue,
' IsFillSheet and the pass-through properties first. UILoad then hands the parameter array and
' grid to m_clsCell, opens and fills the named file, and attaches a click handler to every menu
' leaf. MenuItemClickEvent maps each main-menu click to one m_clsCell call and runs ShowError when
' that call reports failure. PrintCell repeats the same hand-off before printing, so a ParamValue
' changed after loading is still used.
Option Strict Off
Option Explicit On

Imports ZALRETO.comboEX
Imports AxCELL50Lib.CellEnumerations
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports System.Data
Imports ZALRETO.Common

Partial Public Class SolvaBexEdit
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Pushes the current parameter array and grid into m_clsCell before printing, so values set
    ''' after UILoad are used; returns True once FilePrint has been called.
    ''' </summary>
    Public Function PrintCell() As Boolean
        '打印后沙漏一直没有消失
        m_clsCell.CellParamValue = ParamArr
        m_clsCell.MyCell = mycell
        Dim bRet As Boolean = True
        If bRet Then
            m_clsCell.FilePrint()
            Return True
        Else
            m_strLastError = m_clsCell.LastError()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Filled from m_clsCell.LastError on the failure paths of UILoad and PrintCell; nothing here
    ''' resets it, so read it right after a False or failed result.
    ''' </summary>
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' Chooses which fill routine UILoad runs after opening the file: False uses SheetFillData,
    ''' True uses FillSheetData, so it must be set before UILoad runs to have any effect.
    ''' </summary>
    Public Property IsFillSheet() As Boolean
        Set(ByVal Value As Boolean)
            m_bIsFillSheet = Value
        End Set
        Get
            Return m_bIsFillSheet
        End Get
    End Property
    ''' <summary>
    ''' Loads the named report and fills it, then wires the menus, fills the font list, lays out the
    ''' grid and starts the undo timer; any open or fill failure shows the error and exits before
    ''' the later setup steps.
    ''' </summary>
    Private Sub UILoad()

        ' Both assignments come first so that FileOpen and the fill calls below work with this
        ' form's current parameters and grid control.
        m_clsCell.CellParamValue = ParamArr
        m_clsCell.MyCell = mycell
        Dim bRet As Boolean

        ' When Filename equals this fixed name, no file is opened or filled, and only the title,
        ' menus, fonts and layout are set up.
        If Not m_fileName = "新报表" Then

            ' On an open failure ShowError runs, and the menu wiring, fonts, layout and timer
            ' below are all skipped.
            If Not m_clsCell.FileOpen(m_fileName) Then
                ShowError()
                Exit Sub
            End If

            If Not m_bIsFillSheet Then
                ' True asks for filling; the clear-data menu item calls the same method with
                ' False.
                bRet = m_clsCell.SheetFillData(True)
            Else
                bRet = m_clsCell.FillSheetData(True)
            End If

            If Not bRet Then
                ' Setting DialogResult to No tells a caller that showed this form with ShowDialog
                ' that loading failed, and in WinForms it also closes a modal form.
                DialogResult = Windows.Forms.DialogResult.No
                m_strLastError = m_clsCell.LastError()
                ShowError()
                Exit Sub
            End If
        End If
        ShowTitle()
        '根据ONLOAD事件不能实时下拉菜单控件，因此在load中进行重加载时间事件
        '主菜单
        For Each mbi As MenuItem In MainMenu.MenuItems
            ' Only top-level items are listed here; AddMenuEvent recurses, so every leaf
            ' underneath gets the main-menu handler.
            AddMenuEvent(mbi)
        Next
        '右键菜单
        For Each Cmbi As MenuItem In ContextMenuUnit.MenuItems
            ' Each context menu goes through AddContextMenuEvent, so their leaves share
            ' CMenuItemClickEvent instead of the main-menu dispatcher.
            AddContextMenuEvent(Cmbi)
        Next
        '右键菜单
        For Each Cmbi As MenuItem In ContextMenuRow.MenuItems
            AddContextMenuEvent(Cmbi)
        Next
        For Each Cmbi As MenuItem In ContextMenuCol.MenuItems
            AddContextMenuEvent(Cmbi)
        Next
        '右键菜单
        For Each Cmbi As MenuItem In ContextMenuSheet.MenuItems
            AddContextMenuEvent(Cmbi)
        Next

        For Each Cmbi As MenuItem In ContextMenuDraw.MenuItems
            AddContextMenuEvent(Cmbi)
        Next

        For Each Cmbi As MenuItem In ContextMenuErasure.MenuItems
            AddContextMenuEvent(Cmbi)
        Next
        '右键菜单,这是内容菜单
        For Each cmbi As MenuItem In ContextMenuStats.MenuItems
            AddContextMenuEvent(cmbi)
        Next
        '这是设置字体的相关的代码
        Dim i As Integer

        ' FontFamily.Families lists the installed font families, and each name is added to the
        ' font combo in that order.
        Dim fonts As FontFamily() = FontFamily.Families


        For i = 0 To fonts.Length - 1
            Dim font_temp As FontFamily = fonts(i)
            ComBoxFont.Items.Add(font_temp.Name)
        Next

        ' The grid sits directly under ToolBarFormat and fills the width. Its height is the client
        ' height minus the toolbar bottom minus StandardBar height, plus 5; for example, a client
        ' height of 600, toolbar Y of 50, toolbar height of 28 and StandardBar height of 22 give
        ' 600-50-28-22+5 = 505.
        mycell.Location = New Point(0, ToolBarFormat.Location.Y + ToolBarFormat.Size.Height)
        mycell.Size = New Size(ClientSize.Width, ClientSize.Height - ToolBarFormat.Location.Y - ToolBarFormat.Size.Height - StandardBar.Size.Height + 5)
        '图标
        Call intComboImage()

        ' Reached only when loading succeeded or no file was opened, because every failure exits
        ' earlier.
        TimerUndo.Start()

    End Sub
    ''' <summary>
    ''' Gives the combo LineImg as its image list and adds eleven items with empty text and the
    ''' numbers 0 through 10. DropDownList blocks typed input, and the first item is preselected.
    ''' </summary>
    Private Sub intComboImage()

        ComboImage.imagelist = LineImg
        ComboImage.DropDownStyle = ComboBoxStyle.DropDownList
        ComboImage.Items.Add(New ComboBoxExItem("", 0))
        ComboImage.Items.Add(New ComboBoxExItem("", 1))
        ComboImage.Items.Add(New ComboBoxExItem("", 2))
        ComboImage.Items.Add(New ComboBoxExItem("", 3))
        ComboImage.Items.Add(New ComboBoxExItem("", 4))
        ComboImage.Items.Add(New ComboBoxExItem("", 5))
        ComboImage.Items.Add(New ComboBoxExItem("", 6))
        ComboImage.Items.Add(New ComboBoxExItem("", 7))
        ComboImage.Items.Add(New ComboBoxExItem("", 8))
        ComboImage.Items.Add(New ComboBoxExItem("", 9))
        ComboImage.Items.Add(New ComboBoxExItem("", 10))
        ComboImage.SelectedIndex = 0
    End Sub

    '菜单
    Private Sub AddMenuEvent(ByRef mbi As MenuItem)
        ' Walks the menu tree depth first: a leaf gets MenuItemClickEvent, while a parent only
        ' recurses into its children and gets no handler itself. An exception is reported through
        ' ShowExceptionMsg and ends wiring for that branch only.
        Try
            If Not mbi.IsParent Then
                AddHandler mbi.Click, AddressOf MenuItemClickEvent
            Else
                Dim tmbi As MenuItem

                For Each tmbi In mbi.MenuItems
                    AddMenuEvent(tmbi)
                Next
            End If
        Catch ex As Exception
            DalteTia.MessageShow.ShowExceptionMsg(ex, 0)
        End Try

    End Sub

    '加载右键菜单
    Private Sub AddContextMenuEvent(ByRef Cmbi As MenuItem)
        ' Same depth-first walk as AddMenuEvent, but leaves get CMenuItemClickEvent.
        Try
            If Not Cmbi.IsParent Then
                AddHandler Cmbi.Click, AddressOf CMenuItemClickEvent
            Else
                Dim CtmbI As MenuItem

                For Each CtmbI In Cmbi.MenuItems
                    AddContextMenuEvent(CtmbI)
                Next
            End If
        Catch ex As Exception
            DalteTia.MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Identifies the clicked item by comparing its native handle, as a 64-bit number, with each
    ''' known item's handle. Select Case takes the first match in order, and a click from an item
    ''' not listed does nothing.
    ''' </summary>
    Private Sub MenuItemClickEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mbi As MenuItem
        Try
            mbi = CType(sender, MenuItem)

            Select Case mbi.Handle.ToInt64
                Case mbiFileNew.Handle.ToInt64 ''文件菜单
                    m_clsCell.FileNew()
                    ShowTitle()
                Case mbiFileOpen.Handle.ToInt64
                    If m_clsCell.FileOpen() Then
                        ShowTitle()
                    Else
                        ShowError()
                    End If
                Case mbiFileSave.Handle.ToInt64
                    ' Save and Save As both call FileSaveAsView, and each refreshes the title only
                    ' when that call succeeds.
                    If m_clsCell.FileSaveAsView() Then
                        ShowTitle()
                    Else
                        ShowError()
                    End If

                Case mbiFileSaveAs.Handle.ToInt64
                    If m_clsCell.FileSaveAsView() Then
                        ShowTitle()
                    Else
                        ShowError()
                    End If
                Case mbiFileSheetSaveAS.Handle.ToInt64
                    If Not m_clsCell.FileSheetSaveAs() Then
                        ShowError()
                    End If
                Case mbiFilePageSetup.Handle.ToInt64
                    m_clsCell.FilePrintPageSet()
                Case mbiFilePrintPreview.Handle.ToInt64
                    m_clsCell.FilePrintPreview()
                Case mbiFilePrint.Handle.ToInt64
                    m_clsCell.FilePrintPage()
                Case mbiFileQuit.Handle.ToInt64
                    Me.Close()
                    '常用菜单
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
                Case mbiEditClearFormula.Handle.ToInt64  '清除公式
                    m_clsCell.EditClear(CellOperation.清除形式.公式)
                Case mbiEditClearFormat.Handle.ToInt64    '清除格式
                    m_clsCell.EditClear(CellOperation.清除形式.格式)
                Case mbiEditClearContext.Handle.ToInt64   '清除内容
                    m_clsCell.EditClear(CellOperation.清除形式.文字)
                Case mbiEditClearAll.Handle.ToInt64   '清除全部
                    m_clsCell.EditClear(CellOperation.清除形式.全部)
                Case mbiEditSelAll.Handle.ToInt64
                    ' The menu check mark follows the Boolean returned by EditSelAll.
                    mbiEditSelAll.Checked = m_clsCell.EditSelAll()
                Case mbiFormatCell.Handle.ToInt64 '单元格
                    m_clsCell.ForamtCellProperty()

                Case mbiFormatSheetSize.Handle.ToInt64 '版面设置
                    m_clsCell.FormatSheetSize(CellOperation.对象.表页)

                Case mbiFormatInsRow.Handle.ToInt64  '插入行
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
                Case mbiFormatDelRow.Handle.ToInt64 '删除行
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
                Case mbiFormatAppRow.Handle.ToInt64 '追加行
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
                Case mbiFormatRowHeight.Handle.ToInt64
                    m_clsCell.FormatSheetSize(CellOperation.对象.行)
                Case mbiFormatRowHidden.Handle.ToInt64
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.行)
                Case mbiFormatRowUnHidden.Handle.ToInt64  '取消隐藏行
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.行)

                Case mbiFormatInsCol.Handle.ToInt64    '插入列
                    m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
                Case mbiFormatDelCol.Handle.ToInt64    '删除列
                    m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
                Case mbiFormatAppCol.Handle.ToInt64   '追加列
                    m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
                Case mbiFormatColWidth.Handle.ToInt64  '列宽
                    m_clsCell.FormatSheetSize(CellOperation.对象.列)
                Case mbiFormatColHidden.Handle.ToInt64   '隐藏列
                    m_clsCell.SheetOperator(CellOperation.操作.隐藏, CellOperation.对象.列)
                Case mbiFormatColUnHidden.Handle.ToInt64  '取消隐藏列
                    m_clsCell.SheetOperator(CellOperation.操作.取消隐藏, CellOperation.对象.列)
                Case mbiFormatDrawLine.Handle.ToInt64  '绘制表格线
                    m_clsCell.FormatDrawline()
                Case mbiFormatInsPic.Handle.ToInt64 '插入图片
                    m_clsCell.FormatPicture(CellOperation.操作.插入)

                Case mbiFormatDelPic.Handle.ToInt64 '删除图片
                    m_clsCell.FormatPicture(CellOperation.操作.删除)
                Case mbiFormatMerge.Handle.ToInt64
                    ' True merges the selection; the split item below calls the same method with
                    ' False.
                    m_clsCell.FormatMerge(True)
                Case mbiFormatSeparator.Handle.ToInt64    '拆分

                    m_clsCell.FormatMerge(False)
                Case mbiFormatBestHeight.Handle.ToInt64 '适合行高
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
                Case mbiSheetFillData.Handle.ToInt64 '填充报表
                    ' The fill and clear items share SheetFillData, where True fills and False
                    ' clears; either failure shows the error.
                    If Not m_clsCell.SheetFillData(True) Then
                        ShowError()
                    End If

                Case mbiSheetClearData.Handle.ToInt64 '清除数据
                    If Not m_clsCell.SheetFillData(False) Then
                        ShowError()
                    End If

                Case mbiFileImpTXT.Handle.ToInt64 '导入文本
                    m_clsCell.FileImpFile(CellOperation.文件类型.文本文件)
                Case mbiFileImpXLS.Handle.ToInt64 '导入EXCEL文件
                    m_clsCell.FileImpFile(CellOperation.文件类型.Excel文件)
                Case mbiFileImpMXLS.Handle.ToInt64
                    m_clsCell.BacthExcel()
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
        Catch ex As Exception
            ' Any exception from an m_clsCell call is caught and shown here rather than escaping
            ' the click event.
            DalteTia.MessageShow.ShowExceptionMsg(ex, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Stored only in ParamArr; the value reaches m_clsCell when UILoad or PrintCell assigns
    ''' CellParamValue, so a change takes effect at the next of those calls.
    ''' </summary>
    Public Property ParamValue() As Object()
        Get
            Return ParamArr
        End Get
        Set(ByVal Value As Object())
            ParamArr = Value
        End Set
    End Property
    ''' <summary>
    ''' In this code only UILoad reads it, to decide whether a file is opened and filled.
    ''' </summary>
    Public Property Filename() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property
    ''' <summary>
    ''' Passes straight through to m_clsCell, with no copy kept on the form.
    ''' </summary>
    Public Property ConfigData() As DataSet
        Get
            Return m_clsCell.ConfigData
        End Get
        Set(ByVal Value As DataSet)
            m_clsCell.ConfigData = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter keeps a local copy and forwards the value to m_clsCell; the getter returns the
    ''' local copy, not m_clsCell's value.
    ''' </summary>
    Public Property PrintMargin() As DalteTia.PrintMargin
        Get
            Return m_pPrintMargin
        End Get
        Set(ByVal Value As DalteTia.PrintMargin)
            m_pPrintMargin = Value
            m_clsCell.PrintMargin = Value
        End Set
    End Property
    ''' <summary>
    ''' Passes straight through to m_clsCell, so the form holds no state of its own for this
    ''' setting.
    ''' </summary>
    Public Property ReplaceWhenEmpty() As Boolean
        Get
            Return m_clsCell.ReplaceWhenEmpty
        End Get
        Set(ByVal Value As Boolean)
            m_clsCell.ReplaceWhenEmpty = Value
        End Set
    End Property
End Class
