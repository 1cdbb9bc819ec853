' Declares a list box type that inherits Windows Forms ListBox unchanged.
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Object


Public Class FCListBox
    Inherits ListBox

End Class
