' Adds a DataGrid text column that shows Date values as yyyyMMdd strings and turns typed
' eight-digit text back into dates when an edit is committed. Values are read from the base column
' through Date2Str and written from the edit box through Str2Date. Empty or unparsable input is
' stored as DBNull.
Imports DalteTia

Public Class DataGridTextDateColumn
    Inherits DataGridTextBoxColumn


    ''' <summary>
    ''' Both grid hooks attach the digit filter, whichever one gives the column its grid.
    ''' </summary>
    Protected Overrides Sub SetDataGridInColumn(ByVal value As System.Windows.Forms.DataGrid)
        MyBase.SetDataGridInColumn(value)
        AddHandler TextBox.KeyPress, AddressOf Me.YearTextBox_KeyPress
    End Sub
    Protected Overrides Sub SetDataGrid(ByVal value As System.Windows.Forms.DataGrid)
        MyBase.SetDataGrid(value)
        AddHandler TextBox.KeyPress, AddressOf Me.YearTextBox_KeyPress
    End Sub

    ''' <summary>
    ''' Control characters still pass, so Backspace keeps working. Setting Handled drops every other
    ''' non-digit key.
    ''' </summary>
    Private Sub YearTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso _
                Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    '格式转换:日期数据类型 --> yyyyMMdd
    ' @param : Value 要转换的值 ,必须是日期类型
    ' @return : 转换后的值,为空或不是日期类型返回零长度字符串
    Public Shared Function Date2Str(ByVal Value) As Object
        ' Anything that is not a Date, DBNull included, becomes an empty string.
        If IsDBNull(Value) OrElse Not (TypeOf Value Is Date) Then
            Value = String.Empty
        Else
            Dim hDate As Date = CDate(Value)
            ' Month and day are padded to two digits, so month 3 and day 7 give 03 and 07.
            Value = hDate.Year.ToString() + hDate.Month.ToString().PadLeft(2, "0"c) + _
                hDate.Day.ToString().PadLeft(2, "0"c)
        End If

        Return Value
    End Function

    ' 格式转换:字符串 --> 日期
    ' @param : Value 要转换的值,必须是yyyyMMdd格式
    ' @return : 转换后的日期,无法转换时返回DBNull
    Private Shared Function Str2Date(ByVal Value) As Object
        If Not (TypeOf Value Is String) Then '???有可能是DBNull.value
            Return System.DBNull.Value
        End If

        Dim strValue As String = CStr(Value)
        If strValue.Length <> 8 Then
            Value = System.DBNull.Value
        Else                        '加‘/' 
            Dim sb As New Text.StringBuilder(CStr(Value))
            '使其在4、7位上为“/”
            Try
                sb.Insert(4, "/"c)
                ' Index 7 counts the slash already inserted at 4, so abcdefgh becomes abcd/efgh
                ' and then abcd/ef/gh. Date.Parse reads that under the current culture, and a
                ' parse failure gives DBNull.
                sb.Insert(7, "/"c)
                Value = Date.Parse(sb.ToString())

            Catch e As Exception
                Value = System.DBNull.Value
            End Try
        End If
        Return Value
    End Function

    Protected Overrides Function GetColumnValueAtRow(ByVal source As CurrencyManager, ByVal rownum As Integer) As Object
        Dim retValue As Object = MyBase.GetColumnValueAtRow(source, rownum)
        If Not retValue Is Nothing Then
            retValue = Date2Str(retValue)
        End If
        Return retValue
    End Function

    Protected Overrides Function Commit(ByVal DataSource As CurrencyManager, ByVal RowNum As Integer) As Boolean
        ' With no visible edit box there is nothing to write, so the commit succeeds.
        If Not TextBox.Visible Then
            Return True
        End If

        Dim value As Object = TextBox.Text
        HideEditBox()

        Try
            '---------------用户回车时, value 为零长度字符串""或Nothing或null,是string类型
            ' NullText值可是在dtgDog.TableStyles("dog").GridColumnStyles("Name").NullText手动设置的 
            If NullText.Equals(value) OrElse value = Nothing OrElse value Is Nothing Then
                value = Convert.DBNull
            End If
            value = Str2Date(value)

            ' Return to the column value of underlying data source.
            SetColumnValueAtRow(DataSource, RowNum, value)
        Catch
            ' A failed write rejects the commit. An EndEdit failure is only logged, and the commit
            ' still succeeds.
            Return False
        End Try

        Try
            EndEdit()
        Catch e As Exception

            OutputLog(e, Nothing)
        End Try

        Return True
    End Function
End Class
