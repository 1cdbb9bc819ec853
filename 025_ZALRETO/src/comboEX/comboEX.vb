' Owner-draws the items of ComboImage. A ComboBoxExItem with an image index shows that image from
' the assigned ImageList, stretched into the item bounds, and one without an index shows its text.
' When drawing fails, the item's ToString is drawn instead, or the control's Text for the edit
' area with no item (index -1). Failures include items of another type and an index set with no
' image list. ComboBoxExItem holds the text and the index, with -1 meaning no image.
Imports System.Drawing

Namespace comboEX
    Public Class ComboImage
        Private _imageList As ImageList

        Public Sub New()
            MyBase.New()
            '设置属性
            Me.DrawMode = DrawMode.OwnerDrawFixed

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        Public Property imagelist() As ImageList
            Get
                Return _imageList
            End Get
            Set(ByVal value As ImageList)
                _imageList = value
            End Set
        End Property

        ''' <summary>
        ''' Background and focus rectangle are drawn first so the image or text goes on top.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            e.DrawBackground()
            e.DrawFocusRectangle()
            Dim i As ComboBoxExItem
            Dim rt As Rectangle = e.Bounds
            Dim br As New SolidBrush(e.ForeColor)
            Try
                i = Items(e.Index)
                If Not i.Imageindex = -1 Then
                    ' The image is inset 1 pixel on every side: a 100 by 16 item gets a 98 by 14
                    ' image at (Left + 1, Top + 1).
                    e.Graphics.DrawImage(_imageList.Images(i.Imageindex), rt.Left + 1, rt.Top + 1, rt.Width - 2, rt.Height - 2)
                Else
                    e.Graphics.DrawString(i.text, e.Font, br, rt.Left, rt.Top)
                End If
            Catch ee As Exception
                If Not e.Index = -1 Then
                    e.Graphics.DrawString(Me.Items(e.Index).ToString, e.Font, br, rt.Left, rt.Top)
                Else
                    e.Graphics.DrawString(Me.Text, e.Font, br, rt.Left, rt.Top)
                End If
            Finally
                br.Dispose()
            End Try
        End Sub
    End Class

    Public Class ComboBoxExItem
        Private _text As String
        Private _ImageIndex As Integer
        Public Property text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property
        Public Property Imageindex() As Integer
            Get
                Return _ImageIndex
            End Get
            Set(ByVal value As Integer)
                _ImageIndex = value
            End Set
        End Property

        ''' <summary>
        ''' Returning the text lets the item show in plain form when the fallback draws ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _text
        End Function

        Public Sub New()
            _text = ""
            _ImageIndex = -1
        End Sub

        Public Sub New(ByVal text As String)
            _text = text
            _ImageIndex = -1
        End Sub

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer)
            _text = text
            _ImageIndex = imageIndex
        End Sub

    End Class
End Namespace
