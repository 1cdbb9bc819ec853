' Shows a drop-down list over a DataGrid cell while it is edited and paints the matching display
' text otherwise. The hidden combo is bound to a lookup DataView. Edit places it over the cell,
' records the row and CurrencyManager in _MyRowNum and _source, and selects the cell's value.
' Commit or ConcedeFocus then write the chosen SelectedValue back, while Abort restores OldText.
' Painting goes through GetCurText, which finds the lookup row whose value field equals the cell
' value; CurText is shared by painting and editing, so each paint overwrites it.
Imports System.Drawing
Imports System.Windows.Forms

Public Class DataGridComboBoxColumn
    Inherits DataGridColumnStyle
    ''' <summary>
    ''' Insets in pixels between the cell border and the combo or painted text; they are also added
    ''' to the preferred sizes.
    ''' </summary>
    Protected xMargin As Integer = 2
    Protected yMargin As Integer = 1
    Public Combo As DataGridComboBox          ' 对象 DataGridComboBox 
    Protected _DisplayMember As String                '数据显示绑定的字段
    Protected _ValueMember As String                  '数据值绑定的字段
    ''' <summary>
    ''' Display text from the most recent lookup or edit; each Paint replaces it.
    ''' </summary>
    Private CurText As String = Nothing             ' 当前显示 
    Private OldText As String = String.Empty        ' 原来的数值 
    ''' <summary>
    ''' Set by Edit and cleared by EndEdit; Commit writes nothing while it is False.
    ''' </summary>
    Protected InEdit As Boolean = False       ' 是否在编辑状态 

    Protected _MyRowNum As Integer                    '暂存编辑所在的行号 
    Protected _source As CurrencyManager       '编辑所在的数据源 
    Protected _IsNew As Boolean = False               '是否新的行 

    ''' <summary>
    ''' Stays Color.Empty unless set; PaintText only replaces the grid's foreground brush when it is
    ''' not empty.
    ''' </summary>
    Private m_clrForeColor As Color
    Public Property ForeColor() As Color ' Field with getter And setter
        Get
            Return Me.m_clrForeColor
        End Get
        Set(ByVal Value As Color)
            Me.m_clrForeColor = Value
        End Set
    End Property

    '获取列的第iRow行的值
    Public Function GetColValue(ByVal iRow As Integer) As String
        ' Looks up the display text of row iRow through the grid's CurrencyManager for its
        ' DataSource; it also overwrites CurText.
        GetColValue = GetCurText(DataGridTableStyle.DataGrid.BindingContext(DataGridTableStyle.DataGrid.DataSource), iRow)
    End Function

    '新增选择条件监控触发事件
    Public Event SelectIndexCommit As SelectIndexCommitEventHandler
    Public Delegate Sub SelectIndexCommitEventHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' DisplayMember and ValueMember are column indices into DataSource.Table, turned into those
    ''' columns' names; DropDownList means only list entries can be chosen, never typed text.
    ''' </summary>
    Public Sub New(ByRef DataSource As DataView, ByVal DisplayMember As Integer, ByVal ValueMember As Integer)
        MyBase.New()
        Me.Combo = New DataGridComboBox

        Me._DisplayMember = DataSource.Table.Columns(DisplayMember).ToString
        Me._ValueMember = DataSource.Table.Columns(ValueMember).ToString

        With Me.Combo
            .Visible = False
            .DisplayMember = Me._DisplayMember
            .ValueMember = Me._ValueMember
            .DataSource = DataSource
        End With
        Me.Combo.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler Me.Combo.SelectionChangeCommitted, AddressOf SelectedEvent
    End Sub
    Private Sub SelectedEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent SelectIndexCommit(sender, e)
    End Sub
    Public Sub New(ByRef DataSource As DataView, ByVal DisplayMember As String, ByVal ValueMember As String)
        MyBase.New()
        Me.Combo = New DataGridComboBox
        ' A name missing from the table makes Columns return Nothing and ToString throw; the combo
        ' gets the names as passed, while the fields keep the table's.
        Me._DisplayMember = DataSource.Table.Columns(DisplayMember).ToString
        Me._ValueMember = DataSource.Table.Columns(ValueMember).ToString
        With Me.Combo
            .Visible = False
            .DisplayMember = DisplayMember
            .ValueMember = ValueMember
            .DataSource = DataSource
        End With
        Me.Combo.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler Me.Combo.SelectionChangeCommitted, AddressOf SelectedEvent
    End Sub

    ''' <summary>
    ''' Leaves Combo Nothing; most members dereference it, so a subclass must create it.
    ''' </summary>
    Protected Sub New()
        MyBase.new()
    End Sub
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        ' Restores the text shown before editing, hides the combo and leaves edit mode; any
        ' exception is ignored.
        Try
            Me.RollBack()
            Me.HideComboBox()
            Me.EndEdit()
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Function Commit(ByVal DataSource As System.Windows.Forms.CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' Returns True, meaning nothing is left to commit, when this is not the row being edited,
        ' the source is missing or the row lies beyond the data, e.g. the new-row placeholder.
        If ((Me._MyRowNum <> RowNum) OrElse ((DataSource Is Nothing) OrElse (RowNum >= DataSource.Count))) Then
            Return True
        End If
        Static counter As Integer = 0
        counter = (counter + 1)
        If Not Me.Combo.Visible Then
            Return True
        End If
        ' The selection is read before the combo is hidden and focus goes back to the grid.
        Dim currentValue As Object = Me.Combo.SelectedValue
        Me.HideComboBox()
        If Not Me.InEdit Then
            Return True
        End If
        Try
            ' The column's NullText or no selection is stored as DBNull.
            If (NullText.Equals(currentValue) OrElse (currentValue Is Nothing)) Then
                currentValue = Convert.DBNull
            End If
            Me.SetColumnValueAtRow(DataSource, RowNum, currentValue)
        Catch ex As Exception
            ' If the row rejects the value, the old text comes back and False reports the failure
            ' to the grid.
            Me.RollBack()
            Return False
        End Try
        Me.EndEdit()
        Return True
    End Function

    Protected Overrides Sub ConcedeFocus()
        Dim myDataRView As DataRowView
        ' _source is set only by Edit; without it the cast fails and the combo is simply hidden.
        Try
            myDataRView = CType(Me._source.Current, DataRowView)
        Catch ex As Exception
            Me.Combo.Visible = False
            Exit Sub
        End Try
        Try
            ' Only a new row still in edit at the current position, and the one this combo edits,
            ' is saved here. The value is written, EndCurrentEdit pushes the row into the table
            ' and BeginEdit reopens it so editing can continue. An empty selection writes nothing.
            If (myDataRView.IsEdit AndAlso (myDataRView.IsNew AndAlso (Me._MyRowNum = Me._source.Position))) Then
                Dim currentValue As Object = Me.Combo.SelectedValue
                If (NullText.Equals(currentValue) OrElse (currentValue Is Nothing)) Then
                    currentValue = Convert.DBNull
                Else
                    Me.SetColumnValueAtRow(Me._source, Me._MyRowNum, currentValue)
                    Me._source.EndCurrentEdit()
                    myDataRView.BeginEdit()
                End If
            End If
        Catch ex As Exception
        Finally
            Me.Combo.Visible = False
        End Try
    End Sub

    Protected Overrides Sub Edit(ByVal Source As System.Windows.Forms.CurrencyManager, ByVal Rownum As Integer, ByVal Bounds As System.Drawing.Rectangle, ByVal [ReadOnly] As Boolean, ByVal InstantText As String, ByVal CellIsVisible As Boolean)
        ' Row and source are kept for Commit and ConcedeFocus; rect keeps the untouched cell
        ' bounds for invalidation and for the hidden case.
        Me._MyRowNum = RowNum
        Me._source = Source
        Dim rect As Rectangle = Bounds
        Try
            Me.OldText = Me.CurText
            Me.Combo.BeginUpdate()
            Me.Combo.Parent = Me.DataGridTableStyle.DataGrid
            If CellIsVisible Then
                ' Inset by the margins: a cell at (10, 20) of 100 by 18 gives a combo at (12, 21)
                ' of 96 by 17.
                Bounds.Offset(xMargin, yMargin)
                Bounds.Width = (Bounds.Width - (Me.xMargin * 2))
                Bounds.Height = (Bounds.Height - Me.yMargin)
                Combo.Bounds = Bounds
                ' A read-only column does not show the combo, so nothing below selects a value.
                Me.Combo.Visible = Not Me.ReadOnly
            Else
                Me.Combo.Bounds = rect
                Me.Combo.Visible = False
            End If
            If Me.Combo.Visible Then
                Try
                    ' A row at or past Count, a null or DBNull value, or an assignment that throws
                    ' all clear the selection.
                    If (RowNum < Source.Count) Then
                        Dim val As Object = Me.GetColumnValueAtRow(Source, RowNum)
                        If ((val Is Nothing) OrElse (TypeOf val Is DBNull)) Then
                            Me.Combo.SelectedIndex = -1
                            Me.Combo.SelectedIndex = -1
                        Else
                            Me.Combo.SelectedValue = val
                        End If
                    Else
                        Me.Combo.SelectedIndex = -1
                        Me.Combo.SelectedIndex = -1
                    End If
                Catch ex As Exception
                    Me.Combo.SelectedIndex = -1
                    Me.Combo.SelectedIndex = -1
                End Try
                Me.Combo.RightToLeft = Me.DataGridTableStyle.DataGrid.RightToLeft
                Me.Combo.Focus()
                ' With no typed key all text is selected; otherwise the caret goes to the end of
                ' the text.
                If (InstantText Is Nothing) Then
                    Me.Combo.SelectAll()
                Else
                    Dim len As Integer = Me.Combo.Text.Length
                    Me.Combo.Select(len, 0)
                End If
            End If
            Me.Combo.EndUpdate()
            If Me.Combo.Visible Then
                Me.DataGridTableStyle.DataGrid.Invalidate(rect)
            End If
            ' InEdit is set even when the combo stays hidden; Commit then returns at its Visible
            ' check.
            Me.InEdit = True
            Me.CurText = Me.Combo.Text
        Catch ex As Exception

        End Try

    End Sub

    Protected Overrides Function GetMinimumHeight() As Integer
        Return (Me.Combo.PreferredHeight + Me.yMargin)
    End Function

    Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal Value As Object) As Integer
        Dim iCrLfIndex As Integer = 0
        Dim iLineCount As Integer = 0
        Dim str As String = Me.GetText(Value)
        ' Counts lines by CrLf: "a" & vbCrLf & "b" finds a break at 1, resumes at 3 and finds
        ' none, giving 2 lines and 2 × FontHeight + 1; empty text counts as 1 line.
        While (iCrLfIndex <> -1)
            iCrLfIndex = str.IndexOf(vbCrLf, iCrLfIndex)
            iLineCount = (iLineCount + 1)
            If (iCrLfIndex <> -1) Then iCrLfIndex = (iCrLfIndex + vbCrLf.Length)
        End While
        Return ((Me.FontHeight * iLineCount) + Me.yMargin)
    End Function

    Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal Value As Object) As Size
        Dim prefSize As Size = Size.Ceiling(g.MeasureString(Me.GetText(Value), Me.DataGridTableStyle.DataGrid.Font))
        ' Adds both horizontal margins plus 1 pixel when grid lines are solid.
        prefSize.Width = (prefSize.Width + ((Me.xMargin * 2) + Me.DataGridTableGridLineWidth))
        prefSize.Height = (prefSize.Height + Me.yMargin)
        Return prefSize
    End Function

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As System.Drawing.Rectangle, ByVal Source As System.Windows.Forms.CurrencyManager, ByVal RowNum As Integer)
        Me.Paint(g, Bounds, Source, RowNum, False)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal AlignToRight As Boolean)
        Try
            ' Each paint refreshes CurText by lookup; a failure leaves the cell unpainted.
            Me.CurText = Me.GetCurText(Source, RowNum)
            Me.PaintText(g, Bounds, Me.CurText, AlignToRight, RowNum)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This overload draws the CurText left by the last lookup instead of looking up RowNum, using
    ''' the brushes passed in.
    ''' </summary>
    Protected Overloads Sub Paint(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)
        Me.PaintText(g, Bounds, Me.CurText, BackBrush, ForeBrush, AlignToRight)
    End Sub

    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        MyBase.SetDataGridInColumn(Value)
        ' Moving to another grid detaches the combo and the ReadOnlyChanged handler from the old
        ' parent.
        If (Me.Combo.Parent IsNot Value) Then
            If (Me.Combo.Parent IsNot Nothing) Then
                Dim oldGrid As DataGrid = TryCast(Me.Combo.Parent, DataGrid)
                If (oldGrid IsNot Nothing) Then
                    RemoveHandler oldGrid.ReadOnlyChanged, AddressOf Me.myDataGrid_ReadOnlyChanged
                End If
                Me.Combo.Parent.Controls.Remove(Me.Combo)
            End If
        End If
        If (Value IsNot Nothing) Then
            Value.Controls.Add(Me.Combo)
            If Not Me.ReadOnly Then
                ' A read-only column stays so; otherwise it takes the grid's setting.
                Me.ReadOnly = Value.ReadOnly
            End If
            ' Removing first keeps a single subscription when the same grid is set again.
            RemoveHandler Value.ReadOnlyChanged, AddressOf Me.myDataGrid_ReadOnlyChanged
            AddHandler Value.ReadOnlyChanged, AddressOf Me.myDataGrid_ReadOnlyChanged
        End If
    End Sub

    Private Sub myDataGrid_ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Copies the grid's setting either way, so it can also clear a column's own read-only
        ' setting.
        Dim grid As DataGrid = CType(sender, DataGrid)
        Me.ReadOnly = grid.ReadOnly
    End Sub

    Protected Overrides Sub UpdateUI(ByVal Source As System.Windows.Forms.CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)
        Me.Combo.Text = Me.CurText
        If Not (InstantText Is Nothing) Then
            Me.Combo.Text = InstantText
        End If
    End Sub
    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            If (Me.DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid) Then
                Return 1
            End If
            Return 0
        End Get
    End Property

    Private Sub EndEdit()
        Me.InEdit = False
        Me.Invalidate()
    End Sub

    Private Function GetText(ByVal Value As Object) As String
        If (Value Is System.DBNull.Value) Then
            Return Me.NullText
        End If
        If (Not Value Is Nothing) Then
            Return Value.ToString
        End If
        Return String.Empty
    End Function

    Private Sub HideComboBox()
        ' Focus goes to the grid before hiding, so it isn't left on an invisible control.
        If Me.Combo.Focused Then
            Me.DataGridTableStyle.DataGrid.Focus()
        End If
        Me.Combo.Visible = False
    End Sub

    Private Sub RollBack()
        Me.Combo.Text = Me.OldText
        Me.CurText = Me.OldText
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean, ByVal rownum As Integer)

        Dim b As Brush = New SolidBrush(Me.DataGridTableStyle.ForeColor)
        Dim backBrush As Brush
        ' Even rows use BackColor and odd rows AlternatingBackColor; selected rows swap both
        ' brushes for selection colours, disposing the first pair.
        If (rownum Mod 2) = 0 Then
            backBrush = New SolidBrush(Me.DataGridTableStyle.BackColor)
        Else
            backBrush = New SolidBrush(Me.DataGridTableStyle.AlternatingBackColor)
        End If
        Dim textBounds As Rectangle = Bounds
        If Me.DataGridTableStyle.DataGrid.IsSelected(rownum) Then
            backBrush.Dispose()
            b.Dispose()
            backBrush = New SolidBrush(Me.DataGridTableStyle.SelectionBackColor)
            b = New SolidBrush(Me.DataGridTableStyle.SelectionForeColor)
        End If
        g.FillRectangle(backBrush, textBounds)
        Me.PaintText(g, Bounds, Text, backBrush, b, AlignToRight)
        backBrush.Dispose()
        b.Dispose()
    End Sub

    Private Sub PaintText(ByVal g As Graphics, ByVal TextBounds As Rectangle, ByVal Text As String, ByVal BackBrush As Brush, ByVal ForeBrush As Brush, ByVal AlignToRight As Boolean)
        Dim rect As Rectangle = TextBounds
        Dim layoutRectangle As RectangleF
        Dim format As New StringFormat
        If AlignToRight Then
            format.FormatFlags = StringFormatFlags.DirectionRightToLeft
        End If

        Select Case MyBase.Alignment
            Case HorizontalAlignment.Left
                format.Alignment = StringAlignment.Near
                Exit Select
            Case HorizontalAlignment.Right
                format.Alignment = StringAlignment.Far
                Exit Select
            Case HorizontalAlignment.Center
                format.Alignment = StringAlignment.Center
                Exit Select
        End Select
        ' NoWrap keeps the text on one line; it is ORed in so a right-to-left flag set above
        ' survives.
        format.FormatFlags = (format.FormatFlags Or StringFormatFlags.NoWrap)
        g.FillRectangle(BackBrush, rect)
        ' Text starts yMargin pixels below the top and loses that much height.
        rect.Offset(0, Me.yMargin)
        rect.Height = (rect.Height - Me.yMargin)
        Dim ownBrush As Brush = Nothing
        ' A set ForeColor replaces the given brush; only that own brush is disposed here.
        If Not (Me.m_clrForeColor = Nothing) Then
            ownBrush = New SolidBrush(Me.m_clrForeColor)
            ForeBrush = ownBrush
        End If
        layoutRectangle = rect
        g.DrawString(Text, Me.DataGridTableStyle.DataGrid.Font, ForeBrush, layoutRectangle, format)
        format.Dispose()
        If (ownBrush IsNot Nothing) Then
            ownBrush.Dispose()
        End If
    End Sub

    '获取数据行的值
    Protected Function GetCurText(ByVal Source As CurrencyManager, ByVal RowNum As Integer) As String
        Dim rows() As DataRow, findRexp As String, findValue As Object
        Dim dt As DataTable, dv As DataView, filter As String
        With Me.Combo
            Try
                findValue = Me.GetColumnValueAtRow(Source, RowNum)
                findRexp = .ValueMember.Trim
                ' Null or DBNull cell values return empty text without a lookup.
                If findValue Is Nothing OrElse TypeOf (findValue) Is DBNull Then
                    Return String.Empty
                End If
                ' Numeric values match either a text or a numeric field: value 5 with ValueMember
                ' ID gives ID='5' or ID=5. Other values are quoted with their apostrophes doubled.
                If (Microsoft.VisualBasic.IsNumeric(findValue)) Then
                    findRexp = findRexp & "='" & findValue.ToString & "' " & _
                               "or " & findRexp & "=" & findValue.ToString
                Else
                    findRexp = findRexp & "='" & findValue.ToString.Replace("'", "''") & "'"
                End If

                If (TypeOf (.DataSource) Is DataTable) Then
                    dt = CType(.DataSource, DataTable)
                    rows = dt.Select(findRexp)
                ElseIf (TypeOf (.DataSource) Is DataView) Then
                    dv = CType(.DataSource, DataView)
                    filter = dv.RowFilter
                    ' The view's RowFilter is ANDed in because the search runs on the whole table,
                    ' e.g. (ID='5' or ID=5) and (Active=1).
                    If String.IsNullOrEmpty(findRexp) Then findRexp = filter _
                     Else If Not String.IsNullOrEmpty(filter) Then findRexp = String.Format("({0}) and ({1})", findRexp, filter)
                    rows = dv.Table.Select(findRexp)
                End If

                ' The first match gives the display field; no match, a source that is neither a
                ' table nor a view, or any error gives NullText.
                If (rows.Length > 0) Then
                    CurText = rows(0).Item(.DisplayMember.Trim).ToString
                Else
                    Debug.WriteLine(findRexp)
                    CurText = GetText(DBNull.Value)
                End If

            Catch ex As Exception

                CurText = GetText(DBNull.Value)
            End Try
        End With
        Return CurText
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The combo belongs to this column and is released with it.
        If disposing Then
            Me.Combo.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
