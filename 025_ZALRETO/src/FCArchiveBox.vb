' Image box that shows image 1 at rest, image 2 while hovered and image 0 once marked as clicked.
' Its size, alignment and image list are set in the constructor after InitializeComponent, and it
' carries an arbitrary Data object.
Partial Public Class FCArchiveBox
#Region "图片盒子"
    Private m_objData As Object
    Public Sub New()

        InitializeComponent()
        Me.BorderStyle = BorderStyle.None
        Me.ImageList = ImageList1
        Me.ImageIndex = 1
        Me.ImageAlign = ContentAlignment.TopCenter
        Me.TextAlign = ContentAlignment.BottomCenter
        Me.Width = 32
        Me.Height = 45
        Me.Cursor = Cursors.Hand
    End Sub

    Public Property Data() As Object
        Get
            Return m_objData
        End Get
        Set(ByVal value As Object)
            m_objData = value
        End Set
    End Property

    Public Sub SetBoxClickImage()
        Me.ImageIndex = 0
    End Sub
    Public Sub ResetBoxImage()
        Me.ImageIndex = 1
    End Sub
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        ' Hover swaps images only from the resting image, so a box showing the clicked image keeps
        ' it through enter and leave.
        If Me.ImageIndex = 1 Then
            Me.ImageIndex = 2
        End If
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        If Me.ImageIndex = 2 Then
            Me.ImageIndex = 1
        End If
        MyBase.OnMouseLeave(e)
    End Sub

#End Region
End Class
