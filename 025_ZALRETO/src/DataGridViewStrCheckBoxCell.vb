''' <summary>
''' Lets a check box cell edit a value that is stored as the strings "1" and "0". Reading turns a
''' stored string into True only when it equals "1", so any other string shows as unchecked. Writing
''' turns a Boolean back into "1" or "0" before storing it. Parsed and formatted values follow the
''' same rule, so editing works with Booleans while the bound data keeps strings; values that are
''' not strings pass through unchanged.
''' </summary>
Public Class DataGridViewStrCheckBoxCell
    Inherits DataGridViewCheckBoxCell

    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
        If TypeOf (formattedValue) Is String Then
            formattedValue = (formattedValue = "1")
        End If
        Return formattedValue
    End Function


    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object
        If TypeOf (value) Is String Then
            value = (value.ToString = "1")
        End If
        Return value
    End Function

    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If TypeOf (value) Is Boolean Then
            value = IIf(value, "1", "0")
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

    Protected Overrides Function GetValue(ByVal rowIndex As Integer) As Object
        Dim value As Object
        value = MyBase.GetValue(rowIndex)
        If TypeOf (value) Is String Then
            value = (value.ToString = "1")
        End If
        Return value
    End Function

End Class
