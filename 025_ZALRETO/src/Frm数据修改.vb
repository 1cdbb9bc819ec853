' Builds an edit form at run time for the current row of a bound DataGrid. Each visible grid
' column whose mapping name exists in the underlying DataView gets a bound text box, combo box,
' date text box or check box, and these are laid out as label/control pairs in a grid above OK and
' Cancel buttons. The caller sets BindCtl, and optionally RowCtlCount, before the form loads. The
' Load handler calls Beloaded, which runs ProDataGrid and then AddCtlToForm, or closes the form
' when there is nothing to edit. OK commits the pending row edit through the form's BindingContext
' with EndCurrentEdit, and Cancel reverts it with CancelCurrentEdit.
Imports DalteTia
Imports DalteTia.MessageShow
Imports UICommon

Public Class Frm数据修改
    Inherits FCBaseForm

    ''' <summary>
    ''' Sets how many label/control pairs go side by side on each line. It must be set before Load,
    ''' because ProDataGrid reads it then, and it must be at least 1, since ProDataGrid takes it as
    ''' the divisor of a Mod.
    ''' </summary>
    Public WriteOnly Property RowCtlCount() As Integer
        Set(ByVal value As Integer)
            m_iRowCtlCount = value
        End Set
    End Property

    ''' <summary>
    ''' Set by ProDataGrid whenever it returns False; Beloaded shows it as a warning before closing.
    ''' </summary>
    Private m_strLastError As String
    Private m_iRowCtlCount As Integer = 2

    ''' <summary>
    ''' Holds one entry per displayable column. ProDataGrid builds the entries in grid column order
    ''' and AddCtlToForm places them in that same order. ctlType is 0 for text and date columns, 1
    ''' for lookup combos and 3 for check boxes.
    ''' </summary>
    Private Structure ShowControl
        Dim ctl As Control
        Dim ColName As String
        Dim DisplayName As String
        Dim ctlType As Integer
        Dim Writeable As Boolean
    End Structure

    ''' <summary>
    ''' Grid being edited. OKClick and CancelClick read it again to reach the same DataView, and
    ''' AddCtlToForm uses its ReadOnly flag to enable OK.
    ''' </summary>
    Private m_ctlBind As Control
    Public WriteOnly Property BindCtl() As Control
        Set(ByVal value As Control)
            m_ctlBind = value
        End Set
    End Property

    Private Function GetCtlDataSource(ByVal ctl As Control) As Object
        ' The FCDataGrid case relies on that control being castable to DataGrid; any other control
        ' yields Nothing.
        If TypeOf ctl Is DataGrid OrElse TypeOf ctl Is FCDataGrid Then
            Return CType(ctl, DataGrid).DataSource
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Called from the Load handler. A bind control that is not a grid closes the form silently,
    ''' while a ProDataGrid failure first shows m_strLastError.
    ''' </summary>
    Public Sub Beloaded()
        If TypeOf m_ctlBind Is DataGrid OrElse TypeOf m_ctlBind Is FCDataGrid Then
            If Not ProDataGrid(CType(m_ctlBind, DataGrid), m_iRowCtlCount) Then
                ShowMsg(m_strLastError, MsgStyle.Warning)
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Function ProDataGrid(ByRef WinDataGrid As DataGrid, ByVal iRowCtlCount As Integer) As Boolean
        Dim DataGridColoumnStyle As DataGridColumnStyle
        Dim WinTextBox As TextBox
        Dim WinComboBox As ComboBox
        Dim CheckBox As CheckBox
        Dim structSource As DataSet
        Dim dvSource As DataView

        Dim n As Integer

        Dim DataGridComboBoxColoumn As DataGridComboBox
        Dim NBBoxColoumn As DataGridNBComboBox

        ' CurrentRowIndex is negative when the grid has no current row, which the first check
        ' rejects.
        Dim iCurDataRow As Integer = WinDataGrid.CurrentRowIndex
        Dim i As Integer

        Dim structShowControl() As ShowControl

        Dim iColMaxChrLength() As Integer

        Dim iColCtlCount(), k, j As Integer
        Dim iColCtlMaxCount As Integer

        Dim strColName As String
        Dim strColHeader As String
        Dim iTemp As Integer
        Dim bReadOnly As Boolean


        Dim defControlSize As Drawing.Size
        Dim defComboSize As Drawing.Size

        If iCurDataRow < 0 Then
            m_strLastError = "没有要编辑的行!"
            Return False
        End If

        If WinDataGrid.TableStyles Is Nothing OrElse WinDataGrid.TableStyles.Count = 0 Then
            m_strLastError = "表样式为空!"
            Return False
        End If

        ' Only the first table style is read; further styles are ignored.
        Dim styleDataGrid As DataGridTableStyle = WinDataGrid.TableStyles(0)
        Dim colstyleCol As GridColumnStylesCollection = styleDataGrid.GridColumnStyles

        If colstyleCol Is Nothing OrElse colstyleCol.Count = 0 Then
            m_strLastError = "表列样式为空!"
            Return False
        End If

        '定义控件的大小
        defControlSize = New Drawing.Size(130, 23)
        defComboSize = New Drawing.Size(130, 22)

        ' The grid's DataSource is reduced to a DataView by the clsDataSource helper, and every
        ' generated control binds to this view.
        dvSource = CType(clsDataSource.GetDesDataSrc(WinDataGrid.DataSource, clsDataSource.数据源.DataView), DataView)

        If dvSource Is Nothing Then
            m_strLastError = "表数据源为空!"
            Return False
        End If


        DataGridColoumnStyle = Nothing
        WinTextBox = Nothing
        WinComboBox = Nothing
        CheckBox = Nothing
        structSource = Nothing
        ' j is the index of the last filled entry, so starting at -1 makes the first ReDim
        ' Preserve create arrays of length 1.
        j = -1
        structShowControl = Nothing
        iColMaxChrLength = Nothing

        For i = 0 To colstyleCol.Count - 1
            DataGridColoumnStyle = colstyleCol(i)

            ' Columns missing from the view are skipped so that no binding is made to an unknown
            ' column, and zero-width columns are treated as hidden.
            If Not dvSource.Table.Columns.Contains(DataGridColoumnStyle.MappingName) Then Continue For

            If DataGridColoumnStyle.Width <= 0 Then Continue For

            j += 1
            ' Both arrays grow together, so iColMaxChrLength(j) is always the label width for
            ' structShowControl(j).
            ReDim Preserve structShowControl(j), iColMaxChrLength(j)

            With structShowControl(j)
                strColName = DataGridColoumnStyle.MappingName
                .ColName = strColName
                strColHeader = DataGridColoumnStyle.HeaderText

                ' Only the first line of a multi-line header becomes the label; a header that
                ' begins with CrLf gives 0 here and is kept whole.
                iTemp = strColHeader.IndexOf(vbCrLf)
                If iTemp > 0 Then
                    strColHeader = strColHeader.Substring(0, iTemp)
                End If

                .DisplayName = strColHeader

                ' Label width in pixels, as measured by CtrlFun.GetTextWidth for this form, which
                ' later sets the label column width.
                iColMaxChrLength(j) = CtrlFun.GetTextWidth(strColHeader, Me)

                .Writeable = Not DataGridColoumnStyle.ReadOnly

                'DataGridTextBoxColumn
                'DataGridComboBoxColumn  '.Combo 
                'DataGridNBComboBoxColumn  '.Combo 
                'DataGridBoolColumn

                bReadOnly = dvSource.Table.Columns.Item(strColName).ReadOnly OrElse _
                    WinDataGrid.ReadOnly OrElse Not dvSource.AllowEdit

                ' bReadOnly locks the field when the data column, the whole grid or the view
                ' forbids editing. Text boxes become ReadOnly and stay selectable, while combos
                ' and check boxes are disabled instead.
                If TypeOf DataGridColoumnStyle Is DataGridTextBoxColumn Then
                    .ctlType = 0

                    WinTextBox = New TextBox
                    With WinTextBox
                        .Text = String.Empty
                        .Size = defControlSize
                        .ReadOnly = DataGridColoumnStyle.ReadOnly Or bReadOnly
                        .DataBindings.Add("Text", dvSource, strColName)
                    End With

                    .ctl = WinTextBox

                ElseIf TypeOf DataGridColoumnStyle Is DataGridComboBoxColumn Then
                    .ctlType = 1
                    WinComboBox = New ComboBox

                    '设置combo
                    DataGridComboBoxColoumn = CType(DataGridColoumnStyle, DataGridComboBoxColumn).Combo

                    ' The list reuses the grid column's combo data source and members. Binding
                    ' SelectedValue stores the value member in the column, and DropDownList limits
                    ' input to listed items.
                    With WinComboBox
                        .DropDownStyle = ComboBoxStyle.DropDownList
                        .DataSource = DataGridComboBoxColoumn.DataSource
                        .DisplayMember = DataGridComboBoxColoumn.DisplayMember
                        .ValueMember = DataGridComboBoxColoumn.ValueMember

                        .DataBindings.Add("SelectedValue", dvSource, strColName)

                        .Size = defComboSize
                        .Enabled = Not (DataGridColoumnStyle.ReadOnly Or bReadOnly)
                    End With

                    .ctl = WinComboBox

                ElseIf TypeOf DataGridColoumnStyle Is DataGridNBComboBoxColumn Then

                    ' Free-text combo: items are copied from the grid column's combo and Text is
                    ' bound, so a typed value that is not in the list is written to the column as
                    ' typed.
                    WinComboBox = New ComboBox

                    '设置combo
                    NBBoxColoumn = CType(DataGridColoumnStyle, DataGridNBComboBoxColumn).Combo

                    With WinComboBox
                        .DropDownStyle = ComboBoxStyle.DropDown
                        ' BeginUpdate and EndUpdate hold back repainting while the items are added
                        ' one at a time.
                        .BeginUpdate()
                        For n = 0 To NBBoxColoumn.Items.Count - 1
                            .Items.Add(NBBoxColoumn.Items(n))
                        Next
                        .EndUpdate()
                        .DataBindings.Add("Text", dvSource, strColName)
                        .Size = defComboSize
                        .Enabled = Not (DataGridColoumnStyle.ReadOnly Or bReadOnly)
                    End With

                    .ctl = WinComboBox
                ElseIf TypeOf DataGridColoumnStyle Is DataGridTextDateColumn Then
                    .ctlType = 0
                    ' Declared as TextBox so it fits the same ctl field; binding goes through
                    ' SimpleDateTextBox.SetTextBindings instead of DataBindings.
                    WinTextBox = New SimpleDateTextBox
                    With CType(WinTextBox, SimpleDateTextBox)
                        .Text = String.Empty
                        .Size = defControlSize
                        .ReadOnly = DataGridColoumnStyle.ReadOnly = True _
                        Or bReadOnly = True
                        .SetTextBindings(dvSource, strColName)
                    End With
                    .ctl = WinTextBox

                ElseIf TypeOf DataGridColoumnStyle Is DataGridBoolColumn Then
                    .ctlType = 3
                    CheckBox = New CheckBox
                    With CheckBox
                        ' AutoSize lets the check box report its real width, which the layout then
                        ' uses to advance x.
                        .AutoSize = True
                        .Enabled = Not (DataGridColoumnStyle.ReadOnly Or bReadOnly)
                        .DataBindings.Add("Checked", dvSource, strColName)
                    End With
                    .ctl = CheckBox
                End If

            End With

        Next

        ' Still Nothing when no column passed the mapping and width filters.
        If structShowControl Is Nothing Then
            m_strLastError = "没有可显示的列!"
            Return False
        End If

        ' Despite its name, iColCtlCount holds one width per layout column, the widest label among
        ' the entries placed in that column. With 2 per line and label widths 40, 70, 55, 30,
        ' entries 0 and 2 give column 0 a width of 55, and entries 1 and 3 give column 1 a width
        ' of 70.
        ReDim iColCtlCount(iRowCtlCount - 1)

        For iColCtlMaxCount = 0 To structShowControl.Length - 1
            ' k is the layout column of this entry, matching the row-major placement that
            ' AddCtlToForm uses.
            k = iColCtlMaxCount Mod iRowCtlCount

            If iColMaxChrLength(iColCtlMaxCount) > iColCtlCount(k) Then _
                iColCtlCount(k) = iColMaxChrLength(iColCtlMaxCount)
        Next

        ' The widths array arrives as iColMaxChrLength, and its length sets the number of layout
        ' columns.
        AddCtlToForm(structShowControl, iColCtlCount, Me, dvSource, iCurDataRow)

        Dim clsTip As clsBigTipFun
        ' Runs after AddCtlToForm, so the generated controls are already on the form when
        ' SetControlsBigTip is called.
        clsTip = New clsBigTipFun(Me)

        Call clsTip.SetControlsBigTip(Me)

        Return True
    End Function

    ''' <summary>
    ''' Places pairs row by row starting at (4,4): a right-aligned label as wide as its column, then
    ''' the control, then a 15 px gap. The form is then sized to the widest row plus the button
    ''' line.
    ''' </summary>
    Private Function AddCtlToForm(ByVal structShowControl() As ShowControl, _
                                    ByVal iColMaxChrLength() As Integer, _
                                        ByRef frm As Form, _
                                            ByRef dv As DataView, _
                                                ByVal iCurDataIndex As Integer) As Boolean
        Dim ctl As Control
        '设置控件
        Dim iStartPosX As Integer = 4
        Dim iStartPosY As Integer = 4
        Dim iColDis As Integer = 0
        Dim iCtlDis As Integer = 15
        Dim iRowDis As Integer = 30
        Dim m_iMaxWidth As Integer
        Dim m_iMaxHeight As Integer

        Dim iTotalCtlCount As Integer

        Dim iColCount As Integer
        Dim iRowCount As Integer
        Dim iCurCtlIndex As Integer
        Dim iCurColIndex As Integer

        Dim m_iCtlMaxWidth As Integer

        '计算出单行控件总数
        iTotalCtlCount = structShowControl.Length

        '计算出行数
        iColCount = iColMaxChrLength.Length
        ' Double division rounded up, so 5 controls in 2 columns give 2.5, which becomes 3 rows,
        ' and the last row holds one pair.
        iRowCount = Math.Ceiling(iTotalCtlCount / iColCount)

        '添加控件并赋值
        iCurCtlIndex = 0

        For iCurRowIndex = 0 To iRowCount - 1

            ' Each row restarts at x = 4, so the rows do not accumulate width.
            iStartPosX = 4

            For iCurColIndex = 0 To iColCount - 1
                ' Row-major index: with 2 columns, row 1 column 1 is entry 3.
                iCurCtlIndex = (iCurRowIndex * iColCount) + iCurColIndex
                If iCurCtlIndex < iTotalCtlCount Then
                    '获取最大长度
                    m_iCtlMaxWidth = iColMaxChrLength(iCurColIndex)

                    Dim lbl As New Label
                    With lbl
                        .Size = New Drawing.Size(m_iCtlMaxWidth, 20)
                        .AutoSize = False
                        .Text = structShowControl(iCurCtlIndex).DisplayName
                        .TextAlign = Drawing.ContentAlignment.MiddleRight
                        .Location = New Drawing.Point(iStartPosX, iStartPosY)
                    End With

                    frm.Controls.Add(lbl)

                    ' iColDis is 0, so each control starts right at the label's edge.
                    iStartPosX += m_iCtlMaxWidth + iColDis

                    '添加控件
                    ctl = structShowControl(iCurCtlIndex).ctl

                    With ctl
                        .Location = New Drawing.Point(iStartPosX, iStartPosY)
                    End With

                    frm.Controls.Add(ctl)

                    iStartPosX += ctl.Width + iCtlDis
                Else
                    Exit For
                End If
            Next
            ' The right edge of the widest row becomes the form width.
            If iStartPosX > m_iMaxWidth Then m_iMaxWidth = iStartPosX

            ' Each row sits 34 px below the previous one, so after the loop iStartPosY is the top
            ' of the button line.
            iStartPosY += 4 + iRowDis
        Next

        m_iMaxWidth += 4

        '添加按钮
        Dim btnOKSize As Drawing.Size = Me.btnOK.Size

        ' Three equal gaps around two buttons: for a width of 400 and a 75 px button, (400 - 150)
        ' / 3 = 83, so OK sits at 83 and Cancel at 83 * 2 + 75 = 241.
        iStartPosX = (m_iMaxWidth - (btnOKSize.Width * 2)) / 3
        With Me.btnOK
            .Location = New Drawing.Point(iStartPosX, iStartPosY)
            .Visible = True
            ' OK is disabled when the grid is read-only or the view forbids editing; the cast
            ' holds because Beloaded has already checked the control type.
            .Enabled = Not CType(m_ctlBind, DataGrid).ReadOnly AndAlso dv.AllowEdit
        End With

        With Me.btnCancel
            .Location = New Drawing.Point((iStartPosX * 2) + btnOKSize.Width, iStartPosY)
            .Visible = True
        End With

        ' The handlers are attached here rather than by Handles, once for each build of the form.
        AddHandler Me.btnOK.Click, AddressOf OKClick
        AddHandler Me.btnCancel.Click, AddressOf CancelClick

        '设置窗体宽度
        m_iMaxHeight = iStartPosY + btnOKSize.Height + iRowDis + 10

        ' Setting the BindingContext position moves the form's own binding manager for dv to the
        ' grid's current row index, so every bound control shows that row.
        With frm
            .Size = New Drawing.Size(m_iMaxWidth, m_iMaxHeight)
            .BindingContext(dv).Position = iCurDataIndex
            .CancelButton = Me.btnCancel
            .MaximizeBox = False
            .MinimizeBox = False
            .StartPosition = FormStartPosition.CenterScreen
        End With
    End Function

    ''' <summary>
    ''' Looks up the same DataView through m_ctlBind and commits the pending edit in this form's
    ''' BindingContext; the button's TopLevelControl is this form.
    ''' </summary>
    Private Sub OKClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ctl As Control
        Dim dvSource As DataView
        Dim frmCur As Form

        dvSource = CType(clsDataSource.GetDesDataSrc(GetCtlDataSource(m_ctlBind), clsDataSource.数据源.DataView), DataView)

        ctl = CType(sender, Button).TopLevelControl

        frmCur = CType(ctl, Form)
        frmCur.BindingContext(dvSource).EndCurrentEdit()

        frmCur.Close()
    End Sub

    ''' <summary>
    ''' Same lookup as OKClick, but CancelCurrentEdit discards whatever the bound controls wrote
    ''' into the current row.
    ''' </summary>
    Private Sub CancelClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ctl As Control
        Dim dvSource As DataView
        Dim frmCur As Form

        dvSource = CType(clsDataSource.GetDesDataSrc(GetCtlDataSource(m_ctlBind), clsDataSource.数据源.DataView), DataView)

        ctl = CType(sender, Button).TopLevelControl

        frmCur = CType(ctl, Form)
        frmCur.BindingContext(dvSource).CancelCurrentEdit()

        frmCur.Close()
    End Sub

    Private Function IsColumnReadOnly( _
                                ByVal dv As DataView, _
                                ByVal strColName As String) As Boolean
        ' Reads the DataTable column's own ReadOnly flag, not the grid column style's.
        Return dv.Table.Columns(strColName).ReadOnly
    End Function

    Private Sub Frm数据修改_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' KeyPreview lets the form see keys before its controls. Any exception while building
            ' is reported, and the form is disposed instead of shown.
            Me.KeyPreview = True
            Me.Beloaded()
        Catch ex As Exception
            Call ShowExceptionMsg(ex, 0)
            Call Me.Dispose()
        End Try
    End Sub
End Class
