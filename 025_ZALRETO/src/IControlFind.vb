''' <summary>
''' Contract for a control that acts on a search string passed to FindItem.
''' </summary>
Public Interface IControlFind
    Sub FindItem(ByVal strValue As String)
End Interface
