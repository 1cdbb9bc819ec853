Option Strict On
Option Explicit On

Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data

Public Class DataGridNBComboBox
    Inherits ComboBox
    Public isInEditOrNavigateMode As Boolean = True ' 默认可编辑
    Public Sub New()
    End Sub

End Class

''' <summary>
''' 功能：DataGrid中列下拉选择字段内容
''' </summary>
Public Class DataGridNBComboBoxColumn
    Inherits DataGridColumnStyle


    Private xMargin As Integer = 2  '- Margins around text.
    Private yMargin As Integer = 1  '- Margins around text.
    Public Combo As DataGridNBComboBox

    Private _DisplayMember As String
    Private _ValueMember As String
    '- Fields for cell content.

    Private CurText As String = Nothing   '- Text of current cell.
    Private OldText As String = String.Empty      '- Backup of text.
    Private InEdit As Boolean = False      '- Is a cell being edited?


    Private _MyRowNum As Integer       '- This column's row number.
    Private _source As CurrencyManager '- Data source.
    Private _IsNew As Boolean = False

    ''' <summary>
    ''' Fills the list from column MemberIndex of each row in view order. DBNull values are skipped
    ''' and duplicates are kept. When dv1 is Nothing the list stays empty.
    ''' </summary>
    Public Sub New(ByRef dv1 As DataView, ByRef MemberIndex As Integer)
        MyBase.new()
        Me.Combo = New DataGridNBComboBox
        Me.Combo.DropDownStyle = ComboBoxStyle.DropDown
        ' Setup Combo Box Characteristics.
        Combo.Visible = False
        If dv1 Is Nothing Then Exit Sub

        Dim i As Integer
        With Me.Combo.Items
            For i = 0 To dv1.Count - 1
                If Not (IsDBNull(dv1(i).Row(MemberIndex))) Then
                    .Add(dv1(i).Row(MemberIndex))
                End If
            Next
        End With

    End Sub
    ''' <summary>
    ''' Same as the index overload, but the column is picked by name.
    ''' </summary>
    Public Sub New(ByRef dv2 As DataView, ByRef MemberString As String)
        MyBase.new()
        Me.Combo = New DataGridNBComboBox
        Me.Combo.DropDownStyle = ComboBoxStyle.DropDown
        ' Setup Combo Box Characteristics.
        Combo.Visible = False
        If dv2 Is Nothing Then Exit Sub

        Dim i As Integer
        With Me.Combo.Items
            For i = 0 To dv2.Count - 1
                If Not (IsDBNull(dv2(i).Row(MemberString))) Then
                    .Add(dv2(i).Row(MemberString))
                End If
            Next
        End With

    End Sub
    Public Property DropDownStyle() As ComboBoxStyle
        Get
            Return Combo.DropDownStyle
        End Get
        Set(ByVal Value As ComboBoxStyle)
            Combo.DropDownStyle = Value
        End Set
    End Property

    '- Standard Overrides.
    Protected Overrides Sub Abort(ByVal RowNum As Integer)
        Try
            RollBack()
            HideComboBox()
            EndEdit()
        Catch ex As System.Exception

        End Try


    End Sub
    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean

        Static intCommitCount As Integer
        '- Check to see if this is a valid commit. This function can be called for
        '- all DataGridTextboxColumns in the DataGrid. This check ensures that we
        '- accept commits only for 'our' column.

        If (_MyRowNum <> RowNum OrElse RowNum >= DataSource.Count) Then Return True
        intCommitCount += 1

        ' The combo is hidden for read-only columns and off-screen cells. Then nothing is written,
        ' and True tells the grid the commit succeeded.
        If Not (Combo.Visible) Then Return True

        '- First take the value in the combo place it into the cell in the grid.
        Dim Value As Object = Combo.Text
        ' The text is read before hiding, because hiding moves focus to the grid.
        HideComboBox()
        ' InEdit is set only at the end of a successful Edit, so only an edit that Edit began
        ' writes back.
        If (InEdit = False) Then Return True

        Try
            ' Entering the NullText value stores DBNull, which clears the field.
            If (NullText.Equals(Value) OrElse Value Is Nothing) Then
                Value = Convert.DBNull
            End If
            SetColumnValueAtRow(DataSource, RowNum, Value)
        Catch ex As Exception
            ' When the value cannot be stored, the text saved at Edit is restored, and False tells
            ' the grid the commit failed.
            RollBack()
            Return False
        End Try

        '- And then finish up the edit.
        EndEdit()
        Return True


    End Function
    ''' <summary>
    ''' When focus leaves while a new row is being edited, the combo text is written to that row.
    ''' The row edit is ended and then reopened on the same row view, so the row stays editable.
    ''' NullText writes nothing and leaves the new row uncommitted.
    ''' </summary>
    Protected Overrides Sub ConcedeFocus()
        Dim drv As DataRowView
        Try
            drv = CType(_source.Current, DataRowView)
        Catch ex As Exception
            Combo.Visible = False
            Return
        End Try

        Try
            If (drv.IsEdit AndAlso drv.IsNew AndAlso _MyRowNum = _source.Position) Then
                Dim Value As Object = Combo.Text
                If (NullText.Equals(Value) OrElse Value Is Nothing) Then
                    Value = Convert.DBNull
                Else
                    SetColumnValueAtRow(_source, _MyRowNum, Value)
                    _source.EndCurrentEdit()
                    drv.BeginEdit()
                End If
            End If
            Return
        Catch ex As Exception
        Finally
            ' Runs on every path, including the early Return, so the combo never stays shown over
            ' the cell.
            Combo.Visible = False

        End Try

    End Sub
    Protected Overrides Sub Edit _
    (ByVal Source As CurrencyManager, _
    ByVal Rownum As Integer, _
    ByVal Bounds As Rectangle, _
    ByVal [ReadOnly] As Boolean, _
    ByVal InstantText As String, _
    ByVal CellIsVisible As Boolean)
        '- Remember the rownumber, and the source.
        _MyRowNum = Rownum
        _source = Source

        Dim oldbounds As Rectangle = Bounds

        Try


            ' OldText holds the text that RollBack restores if the edit is aborted or fails.
            OldText = CurText
            Combo.BeginUpdate()
            ' The combo is parented to the grid so that Bounds are in grid coordinates.
            Combo.Parent = Me.DataGridTableStyle.DataGrid

            If CellIsVisible Then
                '- Create margins, and actually move the bounds.
                Bounds.Offset(xMargin, yMargin)

                '- Reduce the bounds by the margins.
                Bounds.Width -= xMargin * 2
                ' Only the top margin is removed, so a 100x20 cell gives a 96x19 combo offset by
                ' (2,1).
                Bounds.Height -= yMargin

                '- Place the dropdown box and make it visible.
                Combo.Bounds = Bounds
                ' A read-only column never shows the combo, so Commit returns at its Visible
                ' check.
                Combo.Visible = Not Me.ReadOnly
            Else
                '- Place the dropdown box and make it invisible.
                Combo.Bounds = oldbounds
                Combo.Visible = False
            End If

            '- Convert from the object data to text.
            Try
                Dim o As Object = GetColumnValueAtRow(Source, Rownum)
                If (o Is Nothing OrElse IsDBNull(o)) Then
                    Combo.Text = NullText
                    Combo.Text = NullText
                Else
                    Combo.Text = o.ToString
                End If
            Catch ex As Exception
                Combo.Text = NullText
                Debug.WriteLine(ex.ToString)
            End Try

            '- Setup the text - default right to left.
            Combo.RightToLeft = Me.DataGridTableStyle.DataGrid.RightToLeft
            Combo.Focus()
            ' With no starting keystroke all text is selected. Otherwise the caret goes to the end
            ' so typing appends.
            If (InstantText Is Nothing) Then
                Combo.SelectAll()
            Else
                Dim pos As Integer = Combo.Text.Length
                Combo.Select(pos, 0)
            End If
            Combo.EndUpdate()

            If Combo.Visible Then
                ' Repaints the whole cell, including the margin strip the combo does not cover.
                Me.DataGridTableStyle.DataGrid.Invalidate(oldbounds)
            End If
            ' These are set last, so an exception above leaves InEdit False and Commit writes
            ' nothing.
            InEdit = True
            CurText = Combo.Text
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try


    End Sub
    Protected Overrides Function GetMinimumHeight() As Integer
        ' Leaves room for the combo plus the top margin.
        Return CInt(Combo.PreferredHeight + yMargin)
    End Function
    Protected Overrides Function GetPreferredHeight _
            (ByVal g As Graphics, _
             ByVal Value As Object) As Integer
        '- Get the pointer to the first character.
        Dim ct As Integer = 0
        Dim CharCount As Integer = 0
        Dim s As String = GetText(Value)
        ' Counts lines by CRLF. For "a" & vbCrLf & "b" the count is 2, giving 2 * FontHeight + 1.
        Do Until ct = -1
            ' Look for first occurance.
            ct = s.IndexOf(vbCrLf, ct)
            CharCount += 1
            If ct <> -1 Then ct += vbCrLf.Length
        Loop

        '- Return the height.
        Return Me.FontHeight * CharCount + yMargin

    End Function
    Protected Overrides Function GetPreferredSize _
            (ByVal g As Graphics, _
             ByVal Value As Object) As Size

        Dim oSize As Size = Size.Ceiling(g.MeasureString(GetText(Value), Me.DataGridTableStyle.DataGrid.Font))
        ' Both side margins plus one pixel for solid grid lines. For example, text measuring 40 px
        ' gives a width of 45.
        oSize.Width += xMargin * 2 + DataGridTableGridLineWidth
        oSize.Height += yMargin
        Return oSize


    End Function
    '============================================================================
    '   Paint Code Sequence:
    '   =====================
    '   Paint(g, Bounds, Source, rownumber)
    '   Paint(g, Bounds, Source, rownumber, Backbrush, Forebrush, AlignToRight)
    '       PaintText(g, Bounds, text, alignright, rownumber)
    '           PaintText(g, Bounds, text, backbrush, forebrush, AlignRight)
    Protected Overrides Sub Paint _
    (ByVal g As Graphics, _
    ByVal Bounds As Rectangle, _
    ByVal Source As CurrencyManager, _
    ByVal RowNum As Integer)

        Paint(g, Bounds, Source, RowNum, False)


    End Sub
    Protected Overrides Sub Paint _
    (ByVal g As Graphics, _
    ByVal Bounds As Rectangle, _
    ByVal Source As CurrencyManager, _
    ByVal RowNum As Integer, _
    ByVal AlignToRight As Boolean)


        Try

            Dim Value As Object
            With Me.Combo
                Try
                    Value = GetColumnValueAtRow(Source, RowNum)
                    ' CurText ends up holding the text of the most recently painted row, and
                    ' UpdateUI and Edit reuse it.
                    CurText = GetText(Value)
                Catch ex As Exception
                    CurText = GetText(DBNull.Value)
                End Try
            End With


            PaintText(g, Bounds, CurText, AlignToRight, RowNum)
        Catch ex As Exception
        End Try
    End Sub ' OVERLOAD 1
    Protected Overloads Sub Paint _
        (ByVal g As Graphics, _
         ByVal Bounds As Rectangle, _
         ByVal Source As CurrencyManager, _
         ByVal RowNum As Integer, _
         ByVal BackBrush As Brush, _
         ByVal ForeBrush As Brush, _
         ByVal AlignToRight As Boolean)


        ' Draws CurText from the last Paint call; Source and RowNum are not read.
        PaintText(g, Bounds, CurText, BackBrush, ForeBrush, AlignToRight)


    End Sub ' OVERLOAD 2
    Protected Overrides Sub SetDataGridInColumn(ByVal Value As DataGrid)
        '- Step One: Remove Control from old DataGrid, if appropriate.
        If Not (Combo.Parent Is Value) Then
            If Not (Combo.Parent Is Nothing) Then
                '- Remove this control from the old parent.
                If TypeOf Combo.Parent Is DataGrid Then
                    Dim oldGrid As DataGrid = CType(Combo.Parent, DataGrid)
                    RemoveHandler oldGrid.ReadOnlyChanged, AddressOf myDataGrid_ReadOnlyChanged
                End If
                Combo.Parent.Controls.Remove(Combo)
            End If
        End If

        '- Step Two: Add Control to the new DataGrid, if appropriate.
        If Not (Value Is Nothing) Then
            '- Add this control to the new parent.
            Value.Controls.Add(Combo)

            '- If the grid is ReadOnly, then this control should be ReadOnly.
            If (Me.ReadOnly = False) Then Me.ReadOnly = Value.ReadOnly
            '- Listen for the ReadOnly Changed event on the grid.
            RemoveHandler Value.ReadOnlyChanged, AddressOf myDataGrid_ReadOnlyChanged
            AddHandler Value.ReadOnlyChanged, AddressOf myDataGrid_ReadOnlyChanged
        End If

    End Sub
    Private Sub myDataGrid_ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim dg As DataGrid = CType(sender, DataGrid)
        ' Follows the grid in both directions, so a column made read-only on its own becomes
        ' editable when the grid does.
        Me.ReadOnly = dg.ReadOnly
    End Sub


    '- Update display when the EndEdit() function is triggered.
    Protected Overrides Sub UpdateUI(ByVal Source As CurrencyManager, ByVal RowNum As Integer, ByVal InstantText As String)
        ' InstantText, the keystroke that started the edit, replaces the stored text.
        Combo.Text = CurText

        If Not (InstantText Is Nothing) Then
            Combo.Text = InstantText
        End If

    End Sub

    '- Propreties.
    '---------------------------------------------------------------------------
    Private ReadOnly Property DataGridTableGridLineWidth() As Integer
        Get
            If Me.DataGridTableStyle.GridLineStyle = DataGridLineStyle.Solid Then
                Return 1
            End If
            Return 0
        End Get
    End Property

    '- Private Functions.
    '---------------------------------------------------------------------------
    Private Sub EndEdit()
        ' Clearing InEdit makes a later Commit without a new Edit write nothing.
        Me.InEdit = False
        Me.Invalidate()


    End Sub
    ''' <summary>
    ''' DBNull shows NullText; Nothing shows an empty string.
    ''' </summary>
    Private Function GetText(ByVal Value As Object) As String
        If Value Is DBNull.Value Then
            Return NullText
        End If

        If Not (Value Is Nothing) Then
            Return Value.ToString
        End If

        Return String.Empty
    End Function
    Private Sub HideComboBox()
        ' Focus is moved to the grid first, so hiding the focused combo does not pass focus to
        ' another control.
        If (Combo.Focused) Then
            Me.DataGridTableStyle.DataGrid.Focus()
        End If
        Combo.Visible = False


    End Sub
    Private Sub RollBack()
        Combo.Text = OldText
        CurText = OldText
    End Sub

    '- Private paint routines
    '----------------------------------------------------------------------------
    Private Sub PaintText(ByVal g As Graphics, ByVal Bounds As Rectangle, ByVal Text As String, ByVal AlignToRight As Boolean, ByVal RowNum As Integer)
        Dim BackBrush As Brush
        Dim ForeBrush As Brush = New SolidBrush(Me.DataGridTableStyle.ForeColor)
        ' Even rows use BackColor and odd rows AlternatingBackColor, unless the row is selected.
        If RowNum Mod 2 = 0 Then
            BackBrush = New SolidBrush(Me.DataGridTableStyle.BackColor)
        Else
            BackBrush = New SolidBrush(Me.DataGridTableStyle.AlternatingBackColor)
        End If


        Dim r As Rectangle = Bounds
        ' Calc Back/Fore Brush at the row level to support the Selected Row Style.
        If Me.DataGridTableStyle.DataGrid.IsSelected(RowNum) Then
            ' The row brushes are disposed before being replaced by the selection brushes.
            BackBrush.Dispose()
            ForeBrush.Dispose()
            BackBrush = New SolidBrush(Me.DataGridTableStyle.SelectionBackColor)
            ForeBrush = New SolidBrush(Me.DataGridTableStyle.SelectionForeColor)
        End If

        ' Draw the requested row backcolor of first line.
        g.FillRectangle(BackBrush, r)
        PaintText(g, Bounds, Text, BackBrush, ForeBrush, AlignToRight)
        BackBrush.Dispose()
        ForeBrush.Dispose()


    End Sub ' CALL 3b (text only - no row level background color)
    Private Sub PaintText _
        (ByVal g As Graphics, _
         ByVal TextBounds As Rectangle, _
         ByVal Text As String, _
         ByVal BackBrush As Brush, _
         ByVal ForeBrush As Brush, _
         ByVal AlignToRight As Boolean)
        Dim r As Rectangle = TextBounds
        Dim rf As RectangleF

        ' Setup the format string.
        Dim sf As StringFormat = New StringFormat
        If AlignToRight Then sf.FormatFlags = StringFormatFlags.DirectionRightToLeft

        Select Case Me.Alignment
            Case HorizontalAlignment.Left
                sf.Alignment = StringAlignment.Near
            Case HorizontalAlignment.Right
                sf.Alignment = StringAlignment.Far
            Case HorizontalAlignment.Center
                sf.Alignment = StringAlignment.Center
        End Select

        ' Or keeps the right-to-left flag set above.
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap

        ' Draw any data on the requested row (offset by Y margin.
        g.FillRectangle(BackBrush, r)
        r.Offset(0, yMargin)
        r.Height -= yMargin
        rf = CType(r, RectangleF)

        g.DrawString(Text, Me.DataGridTableStyle.DataGrid.Font, ForeBrush, rf, sf)

        ' Clean up.
        sf.Dispose()


    End Sub ' CALL 4 (suports row level background color)

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The column owns the combo and disposes of it with itself.
            Combo.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
