' Text cell that stores Date values but shows and edits them as strings. Dates leaving through
' formatting, parsing and GetValue pass through CommonModule.Date2Str. Strings arriving through
' SetValue pass through CommonModule.Str2Date.
Imports System.ComponentModel

Public Class DataGridViewDateTimeCell : Inherits DataGridViewTextBoxCell

    Public Overrides ReadOnly Property FormattedValueType() As Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(Date)
        End Get
    End Property

    Public Overloads Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl As DataGridViewDateTimeEditingControl = DirectCast(DataGridView.EditingControl, DataGridViewDateTimeEditingControl)
        ' Value is read through the overridden GetValue, so a stored Date arrives here already
        ' converted by Date2Str. Nothing gives empty text.
        ctl.Text = If(Value Is Nothing, String.Empty, Value.ToString())

    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewDateTimeEditingControl)
        End Get
    End Property

    Public Overloads Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object
        ' Only Date inputs are converted. Strings and anything else are returned as they came.
        If TypeOf formattedValue Is Date Then
            formattedValue = CommonModule.Date2Str(formattedValue)
        End If
        Return formattedValue
    End Function

    ' 获取格式化后的时间字符串,
    ' 重写格式化方法,使得DataGridViewDateTimeCell控件里的值以自定义日期格式yyyyMMdd显示
    Protected Overloads Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' DBNull and other non-Date values are returned unformatted.
        If TypeOf value Is Date Then
            value = CommonModule.Date2Str(value)
        End If
        Return value
    End Function


    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        '把yyyyMMdd类型转为date类型
        If TypeOf value Is String Then
            value = CommonModule.Str2Date(value)
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Dim result As Object = MyBase.GetValue(rowIndex)
        ' Callers reading Value get the converted string, not the Date declared by ValueType.
        If TypeOf result Is Date Then
            result = CommonModule.Date2Str(result)
        End If
        Return result
    End Function
End Class
