''' <summary>
''' Grid column built from DataGridViewStrCheckBoxCell. The CellTemplate setter throws
''' InvalidCastException unless the value is Nothing, or its type is DataGridViewStrCheckBoxCell or
''' one of its base types.
''' </summary>
Public Class DataGridViewStrCheckBoxColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New DataGridViewStrCheckBoxCell)
    End Sub
    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            If value IsNot Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(DataGridViewStrCheckBoxCell)) Then
                Throw New System.InvalidCastException("不是DataGridViewStrCheckBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
