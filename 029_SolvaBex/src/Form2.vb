''' <summary>
''' Empty form class; declares nothing beyond its name.
''' </summary>
Public Class Form2

End Class
