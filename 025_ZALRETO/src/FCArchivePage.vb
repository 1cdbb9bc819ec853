''' <summary>
''' Shows one record's fields in labels, cutting any value longer than six characters to six plus an
''' ellipsis while keeping the full text in the label's Tag and tooltip. A click on the detail link
''' is raised as ShowDetails, and SetBoxClick and ResetBoxClick switch the border to mark or unmark
''' the box.
''' </summary>
Public Class FCArchivePage

    Public Property DAH() As String
        Get
            Return Me.labDAH.Text
        End Get
        Set(ByVal value As String)
            Me.labDAH.Text = value
        End Set
    End Property

    Public Property XM() As String
        Get
            ' Returns the full value kept in Tag, not the shortened label text.
            Return Me.labXM.Tag.ToString()
        End Get
        Set(ByVal value As String)
            Me.SetCtlTips(Me.labXM, value, 6)
        End Set
    End Property

    Public Property FWZL() As String
        Get
            Return Me.labFWZL.Tag.ToString()
        End Get
        Set(ByVal value As String)
            Me.SetCtlTips(Me.labFWZL, value, 6)
        End Set
    End Property

    Public Property SYQZH() As String
        Get
            Return Me.labSYQZH.Text
        End Get
        Set(ByVal value As String)
            Me.labSYQZH.Text = value
            ' SetCtlTips then overwrites the text just assigned, so the label shows the shortened
            ' form for long values.
            Me.SetCtlTips(Me.labSYQZH, value, 6)
        End Set
    End Property

    Public Event ShowDetails(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub SetBoxClick()
        Me.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Public Sub ResetBoxClick()
        Me.BorderStyle = BorderStyle.None
    End Sub

    Private Sub SetCtlTips(ByRef lab As Label, ByVal strValue As String, ByVal iLen As Integer)
        Dim iTmpLen As Integer = strValue.Length()
        ' A seven-character value shows its first six characters plus "..."; a value of exactly
        ' six characters is shown whole with no tooltip set.
        If (iTmpLen > iLen) Then
            lab.Text = strValue.Substring(0, 6) & "..."
            Me.tlTips.SetToolTip(lab, strValue)
        Else
            lab.Text = strValue
        End If
        lab.Tag = strValue
    End Sub

    Private Sub llblDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llblDetail.Click
        ' Passes this control rather than the link as sender, so handlers can tell which record
        ' was chosen.
        RaiseEvent ShowDetails(Me, e)
    End Sub
End Class
