' Hosts the MyCell spreadsheet control and routes every toolbar button, combo box and context-menu
' item to the CellOperation wrapper held in m_clsCell. On Load the wrapper is bound to MyCell, the
' font and grid-line combos are filled, and the file named by FileName is opened; if that fails,
' the format toolbar is disabled. Each selection change reads the new cell's font and alignment
' back through the wrapper to sync the toolbar, and each toggle handler pushes the button's new
' state the other way. Wrapper calls that return False report the wrapper's LastError through
' ShowError.
Imports DalteTia.LogModule
Imports DalteTia.MessageShow
Public Class SolvaBexInner

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reused by Save, Export2Excel and Load to report exceptions; its Message, Type and DetailMsg
    ''' are overwritten each time before it is shown.
    ''' </summary>
    Private m_sLastError As YWMessage '最后一条错误信息
    ''' <summary>
    ''' Created with the form, but it is bound to MyCell only in UILoad.
    ''' </summary>
    Private m_clsCell As New CellOperation
    ''' <summary>
    ''' Read once, when UILoad opens it during Load.
    ''' </summary>
    Private m_strFileName As String
    ''' <summary>
    ''' Read only by the fill-current-page menu item, which hands it to RunView as it stands, or as
    ''' Nothing if it was never set.
    ''' </summary>
    Private m_objParamValue() As Object

    ''' <summary>
    ''' The values match the section number that MyCell reports in MenuStart. There is no member for
    ''' 4, so a menu event with section 4 finds no menu and shows nothing.
    ''' </summary>
    Public Enum 右键菜单
        单元格菜单 = 1
        行头菜单 = 2
        列头菜单 = 3
        表页菜单 = 5
    End Enum
    ''' <summary>
    ''' UILoad is the only place that assigns MyCell to the wrapper. A wrapper assigned here after
    ''' Load is therefore never given this form's control by this class.
    ''' </summary>
    Public Property CellOperation() As CellOperation
        Get
            Return m_clsCell
        End Get
        Set(value As CellOperation)
            m_clsCell = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only: one flag shows or hides the tsbBYSJY and tsbSZGS buttons together.
    ''' </summary>
    Public WriteOnly Property ShowBYSJY() As Boolean
        Set(value As Boolean)
            tsbBYSJY.Visible = value
            tsbSZGS.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Set this before the control loads, because Load opens the path stored here. A later change
    ''' is stored but does not reopen anything.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return m_strFileName
        End Get
        Set(value As String)
            m_strFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only until the fill-current-page menu item passes it to RunView.
    ''' </summary>
    Public WriteOnly Property ParamValue() As Object()
        Set(value As Object())
            m_objParamValue = value
        End Set
    End Property

    ''' <summary>
    ''' There are two failure paths. A False result from FileSaveAs shows the wrapper's own
    ''' LastError, while an exception is wrapped in a severe-warning message that carries the
    ''' exception text as detail.
    ''' </summary>
    Public Sub Save()
        Try
            If m_clsCell.FileSaveAs = False Then
                ShowError()
            End If
        Catch ex As Exception
            ' Fills the shared message object, so any earlier content is replaced.
            m_sLastError.Message = "保存失败."
            m_sLastError.Type = 消息类型.严重告警
            m_sLastError.DetailMsg = ex.Message
            ShowMsg(m_sLastError)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Save: a False result shows LastError, and an exception becomes a severe-warning
    ''' message with the exception text.
    ''' </summary>
    Public Sub Export2Excel()
        Try
            If m_clsCell.FileExpFile(CellOperation.文件类型.Excel文件) = False Then
                ShowError()
            End If
        Catch ex As Exception
            m_sLastError.Message = "导出Excel文件失败."
            m_sLastError.Type = 消息类型.严重告警
            m_sLastError.DetailMsg = ex.Message
            ShowMsg(m_sLastError)
        End Try
    End Sub

    ''' <summary>
    ''' The print methods pass straight through to the wrapper; their results are not examined here.
    ''' </summary>
    Public Sub PrintPreview()
        m_clsCell.FilePrintPreview()
    End Sub

    Public Sub Print()
        m_clsCell.FilePrintPage()
    End Sub

    Public Sub PrintWithoutAsk()
        m_clsCell.FilePrintPageWithoutAsk()
    End Sub

    ''' <summary>
    ''' Passes True to FillSheetData, and a False result shows the wrapper's LastError.
    ''' </summary>
    Public Sub FillData()
        If m_clsCell.FillSheetData(True) = False Then
            ShowError()
        End If
    End Sub

    ''' <summary>
    ''' Opens the wrapper's page setup; nothing is read back.
    ''' </summary>
    Public Sub SetPage()
        m_clsCell.FilePrintPageSet()
    End Sub

    ''' <summary>
    ''' Called only from Load. It binds the wrapper to MyCell first, then fills the font combo and
    ''' the grid-line combo, and opens FileName last, so both combos are filled before the document
    ''' is opened.
    ''' </summary>
    Private Sub UILoad()
        m_clsCell.MyCell = MyCell
        Dim ff As FontFamily
        ' Lists every font family installed on the machine by its name. The same names are later
        ' written to cmbFont.Text when the selection changes.
        For Each ff In System.Drawing.FontFamily.Families
            Me.cmbFont.Items.Add(ff.Name)
        Next
        intcmbGridLine()
        m_clsCell.FileOpen(m_strFileName)
    End Sub

    ''' <summary>
    ''' Adds eleven image-only items, 0 to 10, whose pictures come from LineImg by index, and
    ''' selects the first. The draw handlers add 2 to the selected index to form the line type:
    ''' index 0 gives 2, index 10 gives 12.
    ''' </summary>
    Private Sub intcmbGridLine()
        Me.cmbGridLine.imagelist = Me.LineImg
        ' DropDownList keeps the user from typing, so SelectedIndex always points at one of the
        ' eleven items.
        cmbGridLine.DropDownStyle = ComboBoxStyle.DropDownList
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 0))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 1))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 2))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 3))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 4))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 5))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 6))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 7))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 8))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 9))
        cmbGridLine.Items.Add(New ZALRETO.comboEX.ComboBoxExItem("", 10))
        cmbGridLine.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Runs only when Load fails. It disables every item on toolFormat; other toolbars and the
    ''' context menus stay enabled.
    ''' </summary>
    Private Sub UnEnableButtons()
        Dim oButton As ToolStripItem
        For Each oButton In toolFormat.Items
            oButton.Enabled = False
        Next
    End Sub


    ''' <summary>
    ''' Syncs the bold, italic and underline buttons with the cell at the new column and row. A
    ''' plain style first clears all three; then each of the three styles is queried on its own and
    ''' sets its button outright.
    ''' </summary>
    Private Sub GetFontStyle(ByVal e As AxCELL50Lib._DCell2000Events_SelChangedEvent)
        Dim bStyle As Boolean
        bStyle = m_clsCell.GetFontStyle(CellOperation.字体样式.普通, e.newcol, e.newrow)
        If bStyle Then
            tbtnFontBold.Checked = False
            tbtnFontItalic.Checked = False
            tbtnFontUnderline.Checked = False
        End If

        bStyle = m_clsCell.GetFontStyle(CellOperation.字体样式.粗体, e.newcol, e.newrow)
        If bStyle Then
            tbtnFontBold.Checked = True
        Else
            tbtnFontBold.Checked = False
        End If

        bStyle = m_clsCell.GetFontStyle(CellOperation.字体样式.斜体, e.newcol, e.newrow)
        If bStyle Then
            tbtnFontItalic.Checked = True
        Else
            tbtnFontItalic.Checked = False
        End If

        bStyle = m_clsCell.GetFontStyle(CellOperation.字体样式.下划线, e.newcol, e.newrow)
        If bStyle Then
            tbtnFontUnderline.Checked = True
        Else
            tbtnFontUnderline.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Syncs the multi-line button and the two groups of alignment buttons with the newly selected
    ''' cell. For both the horizontal and vertical groups, a value outside the listed cases leaves
    ''' that group's buttons as they were.
    ''' </summary>
    Private Sub GetParagraphStyle(ByVal e As AxCELL50Lib._DCell2000Events_SelChangedEvent)
        Dim szStyle As CellOperation.对齐方式
        Dim bStyle As Boolean

        bStyle = (m_clsCell.GetTextStyle(e.newcol, e.newrow) = CellOperation.文本风格.多行显示)
        If bStyle Then
            tbtnMultiLine.Checked = True
        Else
            tbtnMultiLine.Checked = False
        End If

        ' Horizontal group: the default value unchecks all three, and each named alignment checks
        ' exactly one.
        Select Case m_clsCell.GetAlignW(e.newcol, e.newrow)
            Case CellOperation.对齐方式.默认
                tbtnLeft.Checked = False
                tbtnCenter.Checked = False
                tbtnRight.Checked = False
            Case CellOperation.对齐方式.居左对齐
                tbtnLeft.Checked = True
                tbtnCenter.Checked = False
                tbtnRight.Checked = False
            Case CellOperation.对齐方式.水平居中
                tbtnLeft.Checked = False
                tbtnCenter.Checked = True
                tbtnRight.Checked = False
            Case CellOperation.对齐方式.居右对齐
                tbtnLeft.Checked = False
                tbtnCenter.Checked = False
                tbtnRight.Checked = True
        End Select

        ' Vertical group: the same pattern as the horizontal group, using the top, middle and
        ' bottom alignment values.
        szStyle = m_clsCell.GetAlignH(e.newcol, e.newrow)
        If szStyle = CellOperation.对齐方式.默认 Then
            tbtnTop.Checked = False
            tbtnMiddle.Checked = False
            tbtnBottom.Checked = False
        ElseIf szStyle = CellOperation.对齐方式.居上对齐 Then
            tbtnTop.Checked = True
            tbtnMiddle.Checked = False
            tbtnBottom.Checked = False
        ElseIf szStyle = CellOperation.对齐方式.垂直居中 Then
            tbtnTop.Checked = False
            tbtnMiddle.Checked = True
            tbtnBottom.Checked = False
        ElseIf szStyle = CellOperation.对齐方式.居下对齐 Then
            tbtnTop.Checked = False
            tbtnMiddle.Checked = False
            tbtnBottom.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the size and font combos from the new cell, then the style toggles. Setting Text
    ''' here does not raise SelectionChangeCommitted, so syncing does not write back to the cell.
    ''' </summary>
    Private Sub GetCellStyle(ByVal sender As Object, ByVal e As AxCELL50Lib._DCell2000Events_SelChangedEvent)
        cmbFontSize.Text = m_clsCell.GetFontSize(e.newcol, e.newrow)
        cmbFont.Text = m_clsCell.GetFontName(e.newcol, e.newrow)
        GetFontStyle(e)
        GetParagraphStyle(e)
    End Sub

    ''' <summary>
    ''' Maps a menu section to its context menu and returns Nothing for any value the enum does not
    ''' name.
    ''' </summary>
    Private Function GetPopMenu(ByVal menu As 右键菜单) As ContextMenuStrip
        Select Case menu
            Case 右键菜单.单元格菜单
                Return ContextMenuUnit
            Case 右键菜单.行头菜单
                Return ContextMenuRow
            Case 右键菜单.列头菜单
                Return ContextMenuCol
            Case 右键菜单.表页菜单
                Return ContextMenuSheet
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The section arrives as an Integer and is converted to the enum on the call. The menu opens
    ''' at the current mouse position, converted to this control's client coordinates.
    ''' </summary>
    Private Sub ShowPopMenu(ByVal iSection As Integer)
        Dim oMenu As ContextMenuStrip = GetPopMenu(iSection)
        If oMenu IsNot Nothing Then
            oMenu.Show(Me, Me.PointToClient(MousePosition))
        End If
    End Sub

    ''' <summary>
    ''' Shows a critical message only when the wrapper's LastError holds text; otherwise the call
    ''' does nothing.
    ''' </summary>
    Private Sub ShowError()
        Dim strError As String = m_clsCell.LastError
        If strError <> String.Empty Then
            ShowMsg(strError, MsgStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Any exception from UILoad disables the format toolbar and shows a severe-warning message
    ''' carrying the exception text. The control stays on screen.
    ''' </summary>
    Private Sub SolvaBexInner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            UILoad()
        Catch ex As Exception
            UnEnableButtons()
            m_sLastError.Message = "保存失败."
            m_sLastError.Type = 消息类型.严重告警
            m_sLastError.DetailMsg = ex.Message
            ShowMsg(m_sLastError)
        End Try
    End Sub

    ''' <summary>
    ''' MyCell raises this in place of its own menu; e.section selects which of the four context
    ''' menus appears.
    ''' </summary>
    Private Sub MyCell_MenuStart(sender As Object, e As AxCELL50Lib._DCell2000Events_MenuStartEvent) Handles MyCell.MenuStart
        ShowPopMenu(e.section)
    End Sub

    ''' <summary>
    ''' Runs on each selection move, so the toolbar always reflects the cell at e.newcol and
    ''' e.newrow.
    ''' </summary>
    Private Sub MyCell_SelChanged(sender As Object, e As AxCELL50Lib._DCell2000Events_SelChangedEvent) Handles MyCell.SelChanged
        GetCellStyle(sender, e)
    End Sub

    ''' <summary>
    ''' Fires only when the user picks an entry, and applies that font name to the wrapper.
    ''' </summary>
    Private Sub cmbFont_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFont.SelectionChangeCommitted
        m_clsCell.CellFont(CType(sender, ComboBox).Text)
    End Sub

    Private Sub cmbFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontSize.SelectionChangeCommitted
        m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
    End Sub

    ''' <summary>
    ''' Lets a typed size take effect on Enter. For example, "12" is applied, while "abc" fails
    ''' IsNumeric and clears the box instead.
    ''' </summary>
    Private Sub cmbFontSize_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbFontSize.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNumeric(CType(sender, ComboBox).Text) Then
                m_clsCell.CellFontSize(CType(sender, ComboBox).Text)
            Else
                cmbFontSize.Text = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' The toggle handlers flip Checked before calling the wrapper, so the value passed is the
    ''' button's new state. Bold, italic and underline all go through SetFontSize with a style
    ''' selector.
    ''' </summary>
    Private Sub tbtnFontBold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnFontBold.Click
        tbtnFontBold.Checked = Not tbtnFontBold.Checked
        m_clsCell.SetFontSize(CellOperation.字体样式.粗体, tbtnFontBold.Checked)
    End Sub

    Private Sub tbtnFontItalic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnFontItalic.Click
        tbtnFontItalic.Checked = Not tbtnFontItalic.Checked
        m_clsCell.SetFontSize(CellOperation.字体样式.斜体, tbtnFontItalic.Checked)
    End Sub

    Private Sub tbtnFontUnderline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnFontUnderline.Click
        tbtnFontUnderline.Checked = Not tbtnFontUnderline.Checked
        m_clsCell.SetFontSize(CellOperation.字体样式.下划线, tbtnFontUnderline.Checked)
    End Sub

    ''' <summary>
    ''' No colour is chosen here; the call takes no argument.
    ''' </summary>
    Private Sub tbtnFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnFontColor.Click
        m_clsCell.SetTxtColor()
    End Sub

    ''' <summary>
    ''' Checked selects multi-line text style, and unchecked returns to the plain style.
    ''' </summary>
    Private Sub tbtnMultiLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnMultiLine.Click
        tbtnMultiLine.Checked = Not tbtnMultiLine.Checked
        If tbtnMultiLine.Checked Then
            m_clsCell.SetTextStyle(CellOperation.文本风格.多行显示)
        Else
            m_clsCell.SetTextStyle(CellOperation.文本风格.普通)
        End If
    End Sub

    ''' <summary>
    ''' Horizontal and vertical alignment are sent as one value: the chosen horizontal value plus
    ''' the current vertical value from GetAlignH, so the vertical setting is kept. Unchecking sends
    ''' the default value plus the same vertical value, and the other two horizontal buttons are
    ''' cleared only when this one becomes checked.
    ''' </summary>
    Private Sub tbtnLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnLeft.Click
        tbtnLeft.Checked = Not tbtnLeft.Checked
        If tbtnLeft.Checked Then
            tbtnCenter.Checked = False
            tbtnRight.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.居左对齐 + m_clsCell.GetAlignH)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the left button, using the horizontal-centre value.
    ''' </summary>
    Private Sub tbtnCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnCenter.Click
        tbtnCenter.Checked = Not tbtnCenter.Checked
        If tbtnCenter.Checked Then
            tbtnLeft.Checked = False
            tbtnRight.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.水平居中 + m_clsCell.GetAlignH)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the left button, using the right-alignment value.
    ''' </summary>
    Private Sub tbtnRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnRight.Click
        tbtnRight.Checked = Not tbtnRight.Checked
        If tbtnRight.Checked Then
            tbtnLeft.Checked = False
            tbtnCenter.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.居右对齐 + m_clsCell.GetAlignH)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignH)
        End If
    End Sub

    ''' <summary>
    ''' The vertical buttons mirror the horizontal ones: the chosen vertical value is added to the
    ''' current horizontal value from GetAlignW, so the horizontal setting survives.
    ''' </summary>
    Private Sub tbtnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnTop.Click
        tbtnTop.Checked = Not tbtnTop.Checked
        If tbtnTop.Checked Then
            tbtnMiddle.Checked = False
            tbtnBottom.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.居上对齐 + m_clsCell.GetAlignW)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the top button, using the vertical-centre value.
    ''' </summary>
    Private Sub tbtnMiddle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnMiddle.Click
        tbtnMiddle.Checked = Not tbtnMiddle.Checked
        If tbtnMiddle.Checked Then
            tbtnTop.Checked = False
            tbtnBottom.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.垂直居中 + m_clsCell.GetAlignW)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as the top button, using the bottom-alignment value.
    ''' </summary>
    Private Sub tbtnBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnBottom.Click
        tbtnBottom.Checked = Not tbtnBottom.Checked
        If tbtnBottom.Checked Then
            tbtnTop.Checked = False
            tbtnMiddle.Checked = False
            m_clsCell.SetAlign(CellOperation.对齐方式.居下对齐 + m_clsCell.GetAlignW)
        Else
            m_clsCell.SetAlign(CellOperation.对齐方式.默认 + m_clsCell.GetAlignW)
        End If
    End Sub

    ''' <summary>
    ''' Draws grid lines in the line type picked in cmbGridLine, which is the selected index plus 2.
    ''' </summary>
    Private Sub tbtnGridLine_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnGridLine.ButtonClick
        m_clsCell.DrawNet(CellOperation.绘画类型.网格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    ''' <summary>
    ''' Erasing takes only the kind of line; the style combo plays no part.
    ''' </summary>
    Private Sub tbtnEraseGridLine_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbtnEraseGridLine.ButtonClick
        m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)
    End Sub

    ''' <summary>
    ''' Each draw menu item passes its own kind of line (grid, border, each side or a diagonal) with
    ''' the same style taken from cmbGridLine.
    ''' </summary>
    Private Sub miDrawGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawGrid.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.网格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawBorder.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.边框线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawTop.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.上表格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawBottom.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.下表格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawRight.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.右表格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawLeft.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.左表格线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawBackSlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawBackSlash.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.右斜线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    Private Sub miDrawSlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miDrawSlash.Click
        m_clsCell.DrawNet(CellOperation.绘画类型.左斜线, CType((cmbGridLine.SelectedIndex + 2), CellOperation.线类型))
    End Sub

    ''' <summary>
    ''' Each erase menu item removes one kind of line, in the same set of kinds as the draw items.
    ''' </summary>
    Private Sub miEraseGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseGrid.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.网格线)
    End Sub

    Private Sub miEraseBorder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseBorder.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.边框线)
    End Sub

    Private Sub miEraseLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseLeft.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.左表格线)
    End Sub

    Private Sub miEraseRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseRight.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.右表格线)
    End Sub

    Private Sub miEraseTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseTop.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.上表格线)
    End Sub

    Private Sub miEraseBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseBottom.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.下表格线)
    End Sub

    Private Sub miEraseSlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseSlash.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.左斜线)
    End Sub

    Private Sub miEraseBackSlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miEraseBackSlash.Click
        m_clsCell.ErasureNet(CellOperation.绘画类型.右斜线)
    End Sub

    ''' <summary>
    ''' Cut, copy, paste and paste-special call the same wrapper methods from the cell, row and
    ''' column menus, so the menu used does not change what they act on.
    ''' </summary>
    Private Sub miUnitCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitCut.Click
        m_clsCell.EditCut()
    End Sub

    Private Sub miUnitCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitCopy.Click
        m_clsCell.EditCopy()
    End Sub

    Private Sub miUnitPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitPaste.Click
        m_clsCell.EditPaste()
    End Sub

    Private Sub miUnitSelPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitSelPaste.Click
        m_clsCell.EditSelPaste()
    End Sub

    ''' <summary>
    ''' Clears only the text, while the clear-all item passes the all value.
    ''' </summary>
    Private Sub miUnitClearContext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitClearContext.Click
        m_clsCell.EditClear(CellOperation.清除形式.文字)
    End Sub

    Private Sub miUnitClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitClearAll.Click
        m_clsCell.EditClear(CellOperation.清除形式.全部)
    End Sub

    ''' <summary>
    ''' The same FormatMerge call merges with True and splits with False.
    ''' </summary>
    Private Sub miUnitMerge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitMerge.Click
        m_clsCell.FormatMerge(True)
    End Sub

    Private Sub miUnitSeparate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitSeparate.Click
        m_clsCell.FormatMerge(False)
    End Sub

    ''' <summary>
    ''' Shows LastError when the data-format step returns False; the style item below reports no
    ''' result.
    ''' </summary>
    Private Sub miUnitData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitData.Click
        If m_clsCell.FormatCellData() = False Then ShowError()
    End Sub

    Private Sub miUnitStyle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miUnitStyle.Click
        m_clsCell.ForamtCellProperty()
    End Sub

    Private Sub miRowCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowCut.Click
        m_clsCell.EditCut()
    End Sub

    Private Sub miRowCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowCopy.Click
        m_clsCell.EditCopy()
    End Sub

    Private Sub miRowPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowPaste.Click
        m_clsCell.EditPaste()
    End Sub

    Private Sub miRowSelPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowSelPaste.Click
        m_clsCell.EditSelPaste()
    End Sub

    ''' <summary>
    ''' Row, column and page edits share SheetOperator: the first argument chooses insert, delete or
    ''' append, and the second chooses row, column or page.
    ''' </summary>
    Private Sub miRowInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowInsert.Click
        m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.行)
    End Sub

    Private Sub miRowDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowDelete.Click
        m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.行)
    End Sub

    Private Sub miRowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowAdd.Click
        m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.行)
    End Sub

    ''' <summary>
    ''' Asks for an explicit row height, while the best-height item lets the wrapper fit the size.
    ''' </summary>
    Private Sub miRowHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowHeight.Click
        m_clsCell.FormatSheetSize(CellOperation.对象.行)
    End Sub

    Private Sub miRowBestHeight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miRowBestHeight.Click
        m_clsCell.FormatBestSize(CellOperation.对象.行)
    End Sub

    Private Sub miColCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColCut.Click
        m_clsCell.EditCut()
    End Sub

    Private Sub miColCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColCopy.Click
        m_clsCell.EditCopy()
    End Sub

    Private Sub miColPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColPaste.Click
        m_clsCell.EditPaste()
    End Sub

    Private Sub miColSelPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColSelPaste.Click
        m_clsCell.EditSelPaste()
    End Sub

    Private Sub miColInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColInsert.Click
        m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.列)
    End Sub

    Private Sub miColDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColDelete.Click
        m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.列)
    End Sub

    Private Sub miColAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColAdd.Click
        m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.列)
    End Sub

    ''' <summary>
    ''' Column counterparts of the row size items, using the column target.
    ''' </summary>
    Private Sub miColWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColWidth.Click
        m_clsCell.FormatSheetSize(CellOperation.对象.列)
    End Sub

    Private Sub miColBestWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miColBestWidth.Click
        m_clsCell.FormatBestSize(CellOperation.对象.列)
    End Sub

    ''' <summary>
    ''' Page items reuse SheetOperator and FormatSheetSize with the page target.
    ''' </summary>
    Private Sub miPageInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageInsert.Click
        m_clsCell.SheetOperator(CellOperation.操作.插入, CellOperation.对象.表页)
    End Sub

    Private Sub miPageDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageDelete.Click
        m_clsCell.SheetOperator(CellOperation.操作.删除, CellOperation.对象.表页)
    End Sub

    Private Sub miPageAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageAdd.Click
        m_clsCell.SheetOperator(CellOperation.操作.追加, CellOperation.对象.表页)
    End Sub

    ''' <summary>
    ''' Rename and sort call the wrapper with no arguments and report no result.
    ''' </summary>
    Private Sub miPageRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageRename.Click
        m_clsCell.SheetReName()
    End Sub

    Private Sub miPageSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageSort.Click
        m_clsCell.SortStyleSheet()
    End Sub

    Private Sub miPageSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageSize.Click
        m_clsCell.FormatSheetSize(CellOperation.对象.表页)
    End Sub

    ''' <summary>
    ''' Saves the current page only; a False result shows LastError.
    ''' </summary>
    Private Sub miPageSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageSaveAs.Click
        If m_clsCell.FileSheetSaveAs = False Then
            ShowError()
        End If
    End Sub

    ''' <summary>
    ''' The same call as the tsbBYSJY toolbar button, so both paths behave the same way.
    ''' </summary>
    Private Sub miPageDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageDataSource.Click
        If m_clsCell.SheetDataSource = False Then
            ShowError()
        End If

    End Sub

    ''' <summary>
    ''' Passes the stored parameter values with True; the result is not checked here.
    ''' </summary>
    Private Sub miPageFillCur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPageFillCur.Click
        m_clsCell.RunView(m_objParamValue, True)
    End Sub

    ''' <summary>
    ''' Visible only while ShowBYSJY is True; it runs the same data-source step as the page menu
    ''' item.
    ''' </summary>
    Private Sub tsbBYSJY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbBYSJY.Click
        If m_clsCell.SheetDataSource = False Then
            ShowError()
        End If
    End Sub

    ''' <summary>
    ''' Hidden and shown together with tsbBYSJY through ShowBYSJY.
    ''' </summary>
    Private Sub tsbSZGS_Click(sender As System.Object, e As System.EventArgs) Handles tsbSZGS.Click
        m_clsCell.FormulaInput()
    End Sub
End Class
