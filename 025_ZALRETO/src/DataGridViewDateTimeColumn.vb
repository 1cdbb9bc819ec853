''' <summary>
''' Defines a grid column whose cells start from a DataGridViewDateTimeCell template, and whose
''' template setter checks any replacement's type before storing it.
''' </summary>
Public Class DataGridViewDateTimeColumn : Inherits DataGridViewColumn
    Public Sub New()
        ' The base constructor stores this cell as the column's template, so new cells in this
        ' column are based on it.
        MyBase.New(New DataGridViewDateTimeCell())
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Accepts Nothing, DataGridViewDateTimeCell, or a base type of it; any other
            ' template throws.
            If value IsNot Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(DataGridViewDateTimeCell)) Then
                Throw New InvalidCastException("不是DataGridViewDateTimeCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
