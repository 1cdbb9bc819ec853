''' <summary>
''' Form class that declares no members of its own.
''' </summary>
Public Class Form1

End Class
