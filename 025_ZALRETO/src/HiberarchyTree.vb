' Loads rows of a DataView into a tree as top-level nodes, each showing one column's text and
' holding another column's value in its Tag.
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class HiberarchyTree

    Private m_iClass As Integer

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()
        Container.Add(Me)
        m_iClass = 0
    End Sub

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' A three-row view adds three nodes in view order, and a DBNull display value shows as empty
    ''' text. Any exception, such as an unknown column name, is swallowed, and the nodes already
    ''' added are kept.
    ''' </summary>
    Public Sub AppendDataTable(ByVal dvData As DataView, ByVal sRelativField As String, ByVal relativeMember As RelativeMember, ByVal sDisplayMember As String, ByVal sValueMember As String)
        Try
            If (Me.m_iClass = 0) Then
                For i As Integer = 0 To dvData.Count - 1
                    Dim tn As TreeNode = Me.Nodes.Add(dvData.Item(i).Item(sDisplayMember).ToString())
                    tn.Tag = dvData.Item(i).Item(sValueMember)
                Next

            Else
                Dim drs() As DataRow = dvData.Table.Select()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Enum RelativeMember
        DisplayMember = 0
        ValueMember = 1
    End Enum

End Class
