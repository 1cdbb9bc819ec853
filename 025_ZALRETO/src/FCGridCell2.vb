''' <summary>
''' Label base for grid cells whose subclasses must supply an Object Data value.
''' </summary>
Public MustInherit Class FCGridCell2
    Inherits Label
#Region "属性定义："

    Public MustOverride Property Data() As Object
#End Region

End Class
