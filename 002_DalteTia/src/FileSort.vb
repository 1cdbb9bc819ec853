' Orders file paths under one of two modes chosen at construction. With 尾气, every pair compares
' equal. With 结果, paths are ordered by the integer value of their file names.
Imports System.IO
Imports System.Collections.Generic
Public Class FileSort : Implements IComparer
    Private m_SortType As SortType
    Public Sub New(ByVal type As SortType)
        m_SortType = type
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Select Case m_SortType
            Case SortType.尾气
                Return 0
            Case SortType.结果
                ' This gives numeric, not text, order: 9.dat comes before 10.dat. A name that is
                ' not a number makes CType throw.
                Dim intX As Integer = CType(Path.GetFileNameWithoutExtension(x.ToString), Integer)
                Dim intY As Integer = CType(Path.GetFileNameWithoutExtension(y.ToString), Integer)
                If intX > intY Then
                    Return 1
                ElseIf intX = intY Then
                    Return 0
                Else
                    Return -1
                End If

        End Select

    End Function
End Class
