''' <summary>
''' Property grid subclass that adds no members or behavior of its own.
''' </summary>
Public Class FCPropertyGird
    Inherits PropertyGrid
End Class
