' Colours DataGrid cells from a shared rule table. The constructor resets the rules, stores the
' matching mode and gives the grid one instance of this style per column. setColorInfo appends
' rules. Paint builds a filter for each cell from its row number, header text and value, and draws
' with the colours of the first matching rule. The table and the mode are Shared, so every grid
' using this class sees the same rules and the last mode set.
Imports System.Windows.Forms 
Public Class DataGridColorSet
    Inherits DataGridTextBoxColumn
#Region " Color Interval Change The Cell BackGroundColor & ForeColor User DataRowFilter "
    ''' <summary>
    ''' Columns are added without a type, so they hold strings; colours are stored as ARGB integers
    ''' and parsed back in Paint.
    ''' </summary>
    Public Shared dtColorSetInfo As DataTable = New DataTable()
    Public Shared intSelectFlag As Integer = 0
    '自定义一个空的构造函数
    Public Sub New()
        MyBase.New()
    End Sub
    '自定义一个按照行、列或单元格数据变色的构造函数
    Public Sub New(ByVal dataGrid As DataGrid, ByVal intSelectFlag As Integer)
        ' Calling this constructor again discards every rule added before.
        dtColorSetInfo.Rows.Clear()
        dtColorSetInfo.Columns.Clear()
        dtColorSetInfo.Columns.Add("Row")
        dtColorSetInfo.Columns.Add("Column")
        dtColorSetInfo.Columns.Add("Value")
        dtColorSetInfo.Columns.Add("BackColor")
        dtColorSetInfo.Columns.Add("ForeColor")
        DataGridColorSet.intSelectFlag = intSelectFlag
        ' The grid's DataSource must be a DataView or the cast fails; at the end the grid is
        ' rebound to the view's table, which the new style maps by TableName.
        Dim dataTable As DataTable = CType(CType(dataGrid.DataSource, DataView).Table, DataTable)
        Dim columnCount As Integer = dataTable.Columns.Count
        'Format The Column
        Dim i As Integer
        Dim dataGridTableStyle As DataGridTableStyle = New DataGridTableStyle()
        dataGridTableStyle.MappingName = dataTable.TableName
        For i = 0 To columnCount - 1
            Dim dgc As DataGridColorSet = New DataGridColorSet()
            dgc.HeaderText = dataTable.Columns(i).ColumnName
            dgc.MappingName = dataTable.Columns(i).ColumnName
            dataGridTableStyle.GridColumnStyles.Add(dgc)
        Next i
        dataGrid.TableStyles.Clear()
        dataGrid.TableStyles.Add(dataGridTableStyle)
        dataGrid.DataSource = dataTable
    End Sub
    '重写Paint函数改变单元格的背景色及前景色
    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As System.Drawing.Brush, ByVal foreBrush As System.Drawing.Brush, ByVal alignToRight As Boolean)
        'Run Time Change Color
        Dim CellValue As String = Me.GetColumnValueAtRow(source, rowNum).ToString().Replace("'", "''")
        ' Apostrophes are doubled so each text stays one filter literal, e.g. O'Neil becomes
        ' 'O''Neil'.
        Dim ColumnText As String = Me.HeaderText.Replace("'", "''")
        Dim strExpress As String = "Row=" & rowNum.ToString() & " and Column='" & ColumnText & "' and Value='" & CellValue & "'"
        ' Modes 1 to 6 replace the default filter; 0 or any other value requires row, column and
        ' value together. Example: mode 2 on column Name gives Column='Name', which colours the
        ' whole column.
        If DataGridColorSet.intSelectFlag = 1 Then
            '按行进行选择
            strExpress = "Row=" & rowNum.ToString() & ""
        End If
        If DataGridColorSet.intSelectFlag = 2 Then
            '按列进行选择
            strExpress = "Column='" & ColumnText & "'"
        End If
        If DataGridColorSet.intSelectFlag = 3 Then
            '按值进行选择
            strExpress = "Value='" & CellValue & "'"
        End If
        If DataGridColorSet.intSelectFlag = 4 Then
            '按选择行的某些值
            strExpress = "Row=" & rowNum.ToString() & " and Value='" & CellValue & "'"
        End If
        If DataGridColorSet.intSelectFlag = 5 Then
            '按列的某些值
            strExpress = "Column='" & ColumnText & "' and Value='" & CellValue & "'"
        End If
        If DataGridColorSet.intSelectFlag = 6 Then
            '某一行中的某一列
            strExpress = "Row=" & rowNum.ToString() & " and Column='" & ColumnText & "'"
        End If
        If DataGridColorSet.intSelectFlag = 0 Then
            '单元格
            strExpress = "Row=" & rowNum.ToString() & " and Column='" & ColumnText & "' and Value='" & CellValue & "'"
        End If
        Dim drsColorInfo As DataRow()
        drsColorInfo = dtColorSetInfo.Select(strExpress)
        If drsColorInfo.Length > 0 Then
            ' Only the first returned rule counts; items 3 and 4 are its BackColor and ForeColor.
            backBrush = New SolidBrush(Color.FromArgb(Convert.ToInt32(drsColorInfo(0).Item(3).ToString())))
            foreBrush = New SolidBrush(Color.FromArgb(Convert.ToInt32(drsColorInfo(0).Item(4).ToString())))
        End If
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        If drsColorInfo.Length > 0 Then
            ' Only brushes created here are disposed, never the grid's own.
            backBrush.Dispose()
            foreBrush.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Rules are appended without duplicate checks; fields the mode ignores can hold anything.
    ''' </summary>
    Public Sub setColorInfo(ByVal intRow As Integer, ByVal strColumnName As String, ByVal strValue As String, ByVal colorBack As Color, ByVal colorFore As Color)
        Dim dataRow_on As DataRow
        dataRow_on = DataGridColorSet.dtColorSetInfo.NewRow()
        dataRow_on.Item("Row") = intRow
        dataRow_on.Item("Column") = strColumnName
        dataRow_on.Item("Value") = strValue
        dataRow_on.Item("BackColor") = colorBack.ToArgb()
        dataRow_on.Item("ForeColor") = colorFore.ToArgb()

        DataGridColorSet.dtColorSetInfo.Rows.Add(dataRow_on)
    End Sub

#End Region
End Class
