''' <summary>
''' Holds four integer page margins as public fields, one per side.
''' </summary>
Public Class PrintMargin
    Public Left As Integer
    Public Right As Integer
    Public Top As Integer
    Public Bottom As Integer
End Class
