''' <summary>
''' Form class with no code or behavior of its own here.
''' </summary>
Public Class Form2

End Class
