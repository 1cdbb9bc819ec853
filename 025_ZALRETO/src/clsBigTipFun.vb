' Shows a large-font label next to the text box, combo box or grid cell that gets focus,
' displaying its current text followed by the text's length in parentheses. The constructor adds
' one hidden label to the host control. SetControlsBigTip walks the host's controls and attaches
' Enter or CellEnter handlers through SetOneControlBigTip. Those handlers all end in CtrlEnter,
' which reads the text, sizes the label and places it above or below the control. Value changes
' re-run CtrlEnter, while a click on the label or a wheel or scroll on a Form host hides it. The
' shared ShowBigTip flag switches display on or off for every instance.
Imports System.Windows.Forms
Imports UICommon
Imports UICommon.CtrlFun
Public Class clsBigTipFun
    '控制是否使用放大提示信息
    Public Shared ShowBigTip As Boolean = False


    ''' <summary>
    ''' Read only by the constructor, so a change affects only labels created afterwards.
    ''' </summary>
    Public Shared BigTipFont As Font = New Font("宋体", 24, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
    ''' <summary>
    ''' Shown in place of empty text. CtrlEnter counts it as length 0 rather than by its own
    ''' character count.
    ''' </summary>
    Public Shared NullValue As String = "<空值>"

    ''' <summary>
    ''' Like BigTipFont, this is applied only when an instance is constructed.
    ''' </summary>
    Public Shared FontColor As Color = Color.Black

    '要处理的窗体
    Private m_ctlHost As Windows.Forms.Control


    ''' <summary>
    ''' Set only when the host is a Form, so the MouseWheel and Scroll handlers below never run for
    ''' other hosts.
    ''' </summary>
    Private WithEvents m_frmHost As Form
    Private WithEvents m_labBigTip As Label

    '构造方法,初始化放大提示标签
    Public Sub New(ByRef frm As Control)
        m_ctlHost = frm
        If TypeOf frm Is Form Then
            m_frmHost = frm
        End If

        m_labBigTip = New Label
        With m_labBigTip
            .Font = BigTipFont

            .TextAlign = ContentAlignment.MiddleLeft
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .ForeColor = FontColor
            .Visible = False
            ' The label stays off-screen until CtrlEnter first positions it.
            .Location = New Point(-100, -100)
        End With

        ' The label is a child of the host, so its Location is in host client coordinates. Every
        ' control position is therefore converted into that space before the label is placed.
        m_ctlHost.Controls.Add(m_labBigTip)
    End Sub

    '设置窗体按钮
    Public Sub SetControlsBigTip(ByRef frm As Control)

        For Each ctl As Control In frm.Controls
            ' A container that is not a grid or tab control is only recursed into and gets no
            ' handler itself. Leaf controls, grids and tab controls fall through to the branches
            ' below.
            If TypeOf ctl Is DataGridView OrElse TypeOf ctl Is DataGrid _
            OrElse TypeOf ctl Is TabControl OrElse ctl.Controls.Count <= 0 Then
            Else
                Call SetControlsBigTip(ctl)
                Continue For
            End If

            'DataGrid控件
            If TypeOf ctl Is DataGrid Then
                Dim dataGrid1 As DataGrid = CType(ctl, DataGrid)

                If dataGrid1.TableStyles.Count > 0 Then
                    Dim DataGridCol As DataGridColumnStyle = Nothing
                    ' Only the first table style's columns are examined.
                    For Ind As Integer = 0 To dataGrid1.TableStyles(0).GridColumnStyles.Count - 1
                        DataGridCol = dataGrid1.TableStyles(0).GridColumnStyles(Ind)
                        Dim ctlEditor As Control = Nothing
                        If TypeOf DataGridCol Is DataGridTextBoxColumn Then
                            ctlEditor = CType(DataGridCol, DataGridTextBoxColumn).TextBox
                        ElseIf TypeOf DataGridCol Is DataGridComboBoxColumn Then
                            ctlEditor = CType(DataGridCol, DataGridComboBoxColumn).Combo
                        ElseIf TypeOf DataGridCol Is DataGridNBComboBoxColumn Then
                            ctlEditor = CType(DataGridCol, DataGridNBComboBoxColumn).Combo
                        End If

                        If Not ctlEditor Is Nothing Then
                            '记录datagrid属性,用于计算文字在放大标签上位置
                            ctlEditor.Tag = dataGrid1
                            SetOneControlBigTip(ctlEditor)
                        End If
                    Next
                End If

            ElseIf TypeOf ctl Is DataGridView Then

                SetOneControlBigTip(ctl)

            ElseIf TypeOf ctl Is TabControl Then

                Dim TabControlTemp As TabControl = CType(ctl, TabControl)
                Dim TabCount As Integer = TabControlTemp.TabCount
                ' Pages are visited from last to first, and each is selected before its controls
                ' are wired, so the loop ends with the first page selected.
                Dim TabIndex As Integer = TabCount - 1
                While TabIndex >= 0
                    TabControlTemp.SelectedTab = TabControlTemp.TabPages.Item(TabIndex)
                    SetControlsBigTip(TabControlTemp.TabPages.Item(TabIndex))
                    TabIndex -= 1
                End While
            Else
                SetOneControlBigTip(ctl)
            End If


        Next

    End Sub
    ''' <summary>
    ''' Wires each listed control directly, with no recursion and no special handling of grid
    ''' columns, iterating a snapshot of the list.
    ''' </summary>
    Public Sub SetControlsBigTip(ByRef lstControl As List(Of Control))
        For Each ctl As Control In lstControl.ToArray()
            SetOneControlBigTip(ctl)
        Next
    End Sub
    Private Sub SetOneControlBigTip(ByRef ctl As System.Windows.Forms.Control)
        If TypeOf ctl Is DataGridView Then
            Dim dgrid As DataGridView = CType(ctl, DataGridView)
            ' Removing before adding keeps repeated calls from attaching the same handler twice.
            ' CellValueChanged also routes here so the tip refreshes after an edit.
            RemoveHandler dgrid.CellEnter, AddressOf CtrlCellEnter
            AddHandler dgrid.CellEnter, AddressOf CtrlCellEnter
            RemoveHandler dgrid.CellValueChanged, AddressOf CtrlCellEnter
            AddHandler dgrid.CellValueChanged, AddressOf CtrlCellEnter
        Else
            RemoveHandler ctl.Enter, AddressOf CtrlEnter

            AddHandler ctl.Enter, AddressOf CtrlEnter
        End If

    End Sub

    ''' <summary>
    ''' Only TextBox and ComboBox produce text; any other control, including Nothing, yields
    ''' NullValue. A DropDownList combo reports the display text of its selected item, and other
    ''' combo styles report their typed Text.
    ''' </summary>
    Private Function GetControlText(ByRef ctl As Control) As String
        Dim strText As String = String.Empty

        If TypeOf (ctl) Is TextBox Then
            strText = ctl.Text
        ElseIf TypeOf (ctl) Is ComboBox Then
            Dim cbx As ComboBox = CType(ctl, ComboBox)
            If cbx.DropDownStyle = ComboBoxStyle.DropDownList Then
                If Not cbx.SelectedItem Is Nothing Then
                    strText = cbx.GetItemText(cbx.SelectedItem)
                End If
            Else
                strText = cbx.Text
            End If
        End If

        If String.IsNullOrEmpty(strText) Then
            strText = NullValue
        End If

        Return strText
    End Function

    '控件获得焦点时
    Private Sub CtrlCellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        CtrlEnter(sender, System.EventArgs.Empty)

    End Sub

    '控件获得焦点时
    Private Sub CtrlEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' While the host is hidden nothing changes, including the label's visibility.
        If Not m_ctlHost.Visible Then
            Exit Sub
        End If
        ' Hiding first means every early exit below leaves no stale tip on screen.
        m_labBigTip.Visible = False

        If Not ShowBigTip Then
            Exit Sub
        End If

        Dim ctl As Control = CType(sender, Control)
        Dim ctrlLoc As Point = ctl.Location
        Dim IsDataGrid As Boolean = False
        Dim dgrid As Control = Nothing

        Dim ctrlYLoc As Integer = -1
        Dim strText As String = String.Empty

        ' The Tag set during wiring marks editors of DataGrid columns, so their vertical placement
        ' comes from the grid, not the editor.
        If Not ctl.Tag Is Nothing AndAlso TypeOf ctl.Tag Is DataGrid Then
            IsDataGrid = True
            dgrid = CType(ctl.Tag, Control)
        End If

        If TypeOf ctl Is TextBox Then
            ' Hooking TextChanged on entry makes typing re-run CtrlEnter, which updates the text
            ' and count. Read-only boxes are still shown but not hooked.
            If Not CType(ctl, TextBox).ReadOnly() Then
                RemoveHandler ctl.TextChanged, AddressOf CtrlTextBoxValueChange
                AddHandler ctl.TextChanged, AddressOf CtrlTextBoxValueChange
            End If

        ElseIf TypeOf ctl Is ComboBox OrElse TypeOf ctl Is DataGridNBComboBox OrElse TypeOf ctl Is DataGridComboBox Then

            Dim cbx As ComboBox = CType(ctl, ComboBox)
            ' Disabled combos exit with the label already hidden. A Simple-style combo gets no
            ' change handler but is still shown.
            If cbx.Enabled Then

                Select Case cbx.DropDownStyle
                    Case ComboBoxStyle.DropDownList
                        RemoveHandler cbx.SelectedIndexChanged, AddressOf CtrlTextBoxValueChange
                        AddHandler cbx.SelectedIndexChanged, AddressOf CtrlTextBoxValueChange

                        Exit Select
                    Case ComboBoxStyle.DropDown
                        RemoveHandler cbx.TextChanged, AddressOf CtrlTextBoxValueChange
                        AddHandler cbx.TextChanged, AddressOf CtrlTextBoxValueChange

                        Exit Select
                End Select
            Else
                Return
            End If

        ElseIf TypeOf ctl Is DataGridView Then
            Dim dg As DataGridView = CType(ctl, DataGridView)
            dgrid = dg
            Dim dgCurrentCell As DataGridViewCell = dg.CurrentCell

            ' With no current cell, ctl remains the grid itself and its text comes out as
            ' NullValue.
            If dgCurrentCell IsNot Nothing Then
                ctl = dg.EditingControl
                ' No editing control is active, so ctl becomes Nothing. The cell rectangle, which
                ' is in grid coordinates, is converted through screen coordinates into host
                ' coordinates, and the cell value supplies the text.
                If ctl Is Nothing Then
                    Dim cellbound As Rectangle = dg.GetCellDisplayRectangle(dgCurrentCell.ColumnIndex, dgCurrentCell.RowIndex, False)
                    ctrlLoc = m_ctlHost.PointToClient(dg.PointToScreen(New Point(cellbound.X, cellbound.Y)))
                    strText = Convert.ToString(dgCurrentCell.Value)
                Else
                    RemoveHandler ctl.TextChanged, AddressOf CtrlTextBoxValueChange
                    AddHandler ctl.TextChanged, AddressOf CtrlTextBoxValueChange

                    ' The editing control's Location is relative to the grid and is converted by
                    ' the GetCtrlLocation call below.
                    ctrlLoc = ctl.Location
                End If
                IsDataGrid = True
            End If
        Else
            Return
        End If

        ' ctrlYLoc holds the grid's top in host terms, and grid tips are placed against that top
        ' rather than against the cell.
        If IsDataGrid Then
            Dim GridPoint As Point = dgrid.Location
            GetCtrlLocation(dgrid, m_ctlHost, GridPoint)
            ctrlYLoc = GridPoint.Y

        End If

        If Not ctl Is Nothing Then
            GetCtrlLocation(ctl, m_ctlHost, ctrlLoc)
        End If

        If String.IsNullOrEmpty(strText) Then
            strText = GetControlText(ctl)
        End If


        Dim txtWidth As Integer = GetTextWidth(strText, m_labBigTip)

        Dim txtHeight As Integer
        Dim labHeightScale As Integer


        ' If the label would run past the host's right edge, it is given the control's width and
        ' enough lines to wrap the text. For example, a text width of 300 on a control 120 wide
        ' gives Ceiling(2.5) = 3 lines, so the height is (txtHeight + 1) * 3.
        If ctrlLoc.X + txtWidth > m_ctlHost.Width Then
            txtHeight = GetTextHeight(strText, m_labBigTip)
            ' A grid cell with no editing control has no width to wrap to, so the tip stays
            ' hidden.
            If ctl Is Nothing Then Exit Sub
            labHeightScale = Math.Ceiling(txtWidth / ctl.Width)
            With m_labBigTip
                .AutoSize = False
                .Width = ctl.Width
                .Height = (txtHeight + 1) * labHeightScale
            End With
        Else

            m_labBigTip.AutoSize = True

        End If

        ' strText is never empty here, so the label always shows the text and its length. For
        ' example, "ABC" becomes "ABC(3)", and an empty field's NullValue counts as 0.
        If Not String.IsNullOrEmpty(strText) Then
            strText = String.Format("{0}({1})", strText, If(String.Equals(strText, NullValue), 0, strText.Length))
        End If

        m_labBigTip.Text = strText
        If Not String.IsNullOrEmpty(strText) Then

            Dim newLocation = ctrlLoc
            '没有数据发生选择控件
            If Not IsDataGrid Then
                ' With no room above the control, the label goes 2 pixels below it; otherwise it
                ' goes 2 pixels above. For example, at Y = 30 with a 40-pixel label, it is placed
                ' at 30 + ctl.Height + 2.
                If ctrlLoc.Y <= m_labBigTip.Height Then
                    newLocation = New Point(ctrlLoc.X, ctrlLoc.Y + ctl.Height + 2)
                Else
                    newLocation = New Point(ctrlLoc.X, ctrlLoc.Y - m_labBigTip.Height - 2)
                End If
                'dataGrid中的控件
            Else
                ' The same above-or-below choice is made against the grid's top edge instead of
                ' the cell.
                If ctrlYLoc <= m_labBigTip.Height Then
                    newLocation = New Point(ctrlLoc.X, ctrlYLoc + m_labBigTip.Height + 2)
                Else

                    newLocation = New Point(ctrlLoc.X, ctrlYLoc - m_labBigTip.Height - 2)
                End If
            End If
            With m_labBigTip

                .Visible = True
                .Location = newLocation
                ' Keeps sibling controls of the host from covering the label.
                .BringToFront()
            End With

        End If

    End Sub

    ''' <summary>
    ''' Re-running CtrlEnter re-reads the text, so the shown count follows every edit or selection
    ''' change.
    ''' </summary>
    Private Sub CtrlTextBoxValueChange(ByVal sender As Object, ByVal e As EventArgs)
        CtrlEnter(sender, e)
    End Sub


    ''' <summary>
    ''' Clicking the tip dismisses it until the next Enter or value change.
    ''' </summary>
    Private Sub m_labBigTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_labBigTip.Click
        If Not m_labBigTip Is Nothing Then
            m_labBigTip.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The next Enter or value change shows the label again at a freshly computed position.
    ''' </summary>
    Private Sub m_frmHost_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_frmHost.MouseWheel
        If Not m_labBigTip Is Nothing Then
            m_labBigTip.Visible = False
        End If

    End Sub

    Private Sub m_frmHost_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles m_frmHost.Scroll
        If Not m_labBigTip Is Nothing Then
            m_labBigTip.Visible = False
        End If
    End Sub
End Class
