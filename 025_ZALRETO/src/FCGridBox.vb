''' <summary>
''' Declares the public FCGridBox class; this declaration adds no members or behavior.
''' </summary>
Public Class FCGridBox

End Class
