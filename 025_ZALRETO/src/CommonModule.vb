' Converts between Date values and eight-character year-month-day digit strings for database-style
' fields. Input of the wrong type yields an empty string in one direction and DBNull in the other.
Imports System.Text

''' <summary>
''' 公共函数模块
''' </summary>
''' <remarks></remarks>
Public Module CommonModule

    Public Function Date2Str(ByVal Value As Object) As Object
        If IsDBNull(Value) OrElse Not TypeOf Value Is Date Then
            Value = String.Empty
            Return Value
        End If
        Dim dateTime1 As DateTime = CDate(Value)
        ' Month and day are padded to two digits, but the year is not. For example, year 2023,
        ' month 7, day 4 gives "20230704".
        Value = dateTime1.Year.ToString & dateTime1.Month.ToString.PadLeft(2, "0"c) & dateTime1.Day.ToString.PadLeft(2, "0"c)
        Return Value
    End Function

    Public Function Str2Date(ByVal Value As Object) As Object
        If Not TypeOf Value Is String Then
            Return DBNull.Value
        End If
        Dim s As String = CStr(Value)
        ' Only eight-character strings are parsed. Any other length, including empty, returns
        ' DBNull.
        If s.Length <> 8 Then
            Value = DBNull.Value
            Return Value
        End If
        Dim strbuilder As New StringBuilder(CStr(Value))
        Try
            ' After the first slash the string is nine characters long, so index 7 falls between
            ' month and day, giving "yyyy/MM/dd". Parsing uses the current culture, and any parse
            ' failure returns DBNull.
            strbuilder.Insert(4, "/"c)
            strbuilder.Insert(7, "/"c)
            Value = DateTime.Parse(strbuilder.ToString)
        Catch ex As Exception
            Value = DBNull.Value
        End Try
        s = Nothing
        Return Value
    End Function

End Module
