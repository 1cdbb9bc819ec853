' A clickable label control that wraps the inner label lblName, swaps its own background image for
' hover and selection, and can paint a red rounded number badge near its right edge. The text,
' font and image properties store their values and push them into lblName. Clicks on lblName are
' forwarded to the LabelClick delegate. SelectLabel and UnSelectLabel set the selected flag, which
' stops MouseHover and MouseLeave from changing the background. Setting LabNum repaints the
' control, and Paint sizes the badge by the number's digit count and outlines it with
' GetRoundRectangle.
Imports System.Drawing.Drawing2D
Public Class FCFunLabel
#Region "成员变量"
    ''' <summary>
    ''' Shown as the background while the pointer is over lblName, but only when the label is not
    ''' selected; the default comes from the project resources.
    ''' </summary>
    Private m_pHoverImage As Image = My.Resources.选定效果       '当鼠标经过时，所背载的图片
    ''' <summary>
    ''' SelectLabel applies this background, and the hover and leave handlers leave it in place
    ''' while the label stays selected.
    ''' </summary>
    Private m_pSelectedImage As Image = My.Resources.按下效果       '当Label被选中时所背载的图片
    Private m_pLableFont As Font            '字体
    Private m_strLabelText As String        '文字
    Private m_pLabelClick As EventHandler   'Label单击事件
    Private m_pLabelImage As Image          'Label自带的图片（如OFFICE中的新建菜单，Word菜单）
    Private m_bIsSelected As Boolean = False '是否已选中
    ''' <summary>
    ''' A negative value means no badge: Paint returns before drawing while this is below zero, as
    ''' it is with the default -1.
    ''' </summary>
    Private m_iLabNum As Integer = -1
#End Region
#Region "属性"
    ''' <summary>
    ''' 当鼠标经过时，所背载的图片
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HoverIamge() As Image
        Get
            Return m_pHoverImage
        End Get
        Set(ByVal Value As Image)
            m_pHoverImage = Value
        End Set
    End Property
    ''' <summary>
    ''' 当Label被选中时所背载的图片
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedImage() As Image
        Get
            Return m_pSelectedImage
        End Get
        Set(ByVal Value As Image)
            m_pSelectedImage = Value
        End Set
    End Property
    ''' <summary>
    ''' Label自带的图片（如OFFICE中的新建菜单，Word菜单
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LabelImage() As Image
        Get
            Return m_pLabelImage
        End Get
        Set(ByVal Value As Image)
            m_pLabelImage = Value
            ' The image is pushed into the inner label at once, so it shows without waiting for a
            ' repaint.
            lblName.Image = m_pLabelImage
        End Set
    End Property
    ''' <summary>
    ''' Lable的字体
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LableFont() As Font
        Get
            Return m_pLableFont
        End Get
        Set(ByVal Value As Font)
            m_pLableFont = Value
            lblName.Font = m_pLableFont
        End Set
    End Property
    ''' <summary>
    ''' Label的文字
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LabelText() As String
        Get
            Return m_strLabelText
        End Get
        Set(ByVal Value As String)
            m_strLabelText = Value
            lblName.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Label的单击事件
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LabelClick() As EventHandler
        Get
            Return m_pLabelClick
        End Get
        Set(ByVal Value As EventHandler)
            m_pLabelClick = Value
        End Set
    End Property
    ''' <summary>
    ''' 是否被选中
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsSelected() As Boolean
        Get
            Return m_bIsSelected
        End Get
    End Property

    Public Sub UnSelectLabel()
        m_bIsSelected = False
        ' Clears the background even if the pointer is still over the label; the hover image comes
        ' back only on the next MouseHover.
        Me.BackgroundImage = Nothing
    End Sub
    Public Sub SelectLabel()
        m_bIsSelected = True
        Me.BackgroundImage = m_pSelectedImage
    End Sub
    ''' <summary>
    ''' 标签上的数字
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LabNum() As Integer
        Get
            Return m_iLabNum
        End Get
        Set(ByVal Value As Integer)
            m_iLabNum = Value
            ' Invalidate triggers Paint, so the badge is redrawn with the new number, or is not
            ' drawn when the value is negative.
            Me.Invalidate()
        End Set
    End Property

#End Region



#Region "事件响应"
    Private Sub labName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click
        If Not m_pLabelClick Is Nothing Then
            ' Passes this control as sender, not lblName, so a handler shared by several labels
            ' can tell which one was clicked.
            m_pLabelClick.Invoke(Me, e)
        End If
    End Sub

    Private Sub lblName_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.MouseHover
        ' While selected, the selected image must stay, so hover does nothing; MouseLeave follows
        ' the same rule.
        If m_bIsSelected Then
            Exit Sub
        End If
        Me.BackgroundImage = m_pHoverImage

    End Sub
    Private Sub lblName_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.MouseLeave
        If m_bIsSelected Then
            Exit Sub
        End If
        Me.BackgroundImage = Nothing
    End Sub
#End Region

    Private Sub FCFunLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            If m_iLabNum < 0 Then
                Return
            End If
            Dim iX As Integer = Me.Width - 26
            Dim iNumX As Integer = Me.Width - 21
            Dim iWidth As Integer = 20
            ' Badge geometry depends on digit count. With Width 100: one digit falls through with
            ' box x 74, width 20 and text x 79. Two digits give x 76, width 24, text x 79. Three
            ' give x 70, width 30, text x 73. Four give x 66, width 36, text x 67. Five or more
            ' digits also fall through and keep the one-digit layout.
            Select Case (m_iLabNum.ToString.Length - 2)
                Case 0
                    iX += 2
                    iWidth += 4
                Case 1
                    iX -= 4
                    iNumX = iX + 3
                    iWidth += 10
                Case 2
                    iX -= 8
                    iNumX = iX + 1
                    iWidth += 16
            End Select
            Dim g As Graphics = e.Graphics
            Dim rect1 As Rectangle = New Rectangle(iX, 2, iWidth, 20)
            ' One pixel is taken off the width and height because the path runs out to Right and
            ' Bottom. This keeps the outline inside the 20-pixel-high box.
            Dim rect As Rectangle = New Rectangle(rect1.X, rect1.Y, rect1.Width - 1, rect1.Height - 1)
            ' The corner radius is 6, so each corner arc sits in a 12×12 box inside the
            ' 19-pixel-high rectangle.
            Using abrush As Brush = New SolidBrush(Color.Red), gp As GraphicsPath = GetRoundRectangle(rect, 6)
                g.FillPath(abrush, gp)
            End Using
            Using f As New Font("Arial", 9, FontStyle.Bold), wb As New SolidBrush(Color.White)
                ' The number is drawn 4 pixels from the top, inside the badge, which starts at y
                ' 2.
                g.DrawString(m_iLabNum.ToString, f, wb, iNumX, 4)
            End Using
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a clockwise outline: top edge, top-right arc, right edge, bottom-right arc, bottom
    ''' edge, bottom-left arc, left edge, top-left arc. Each arc's bounding box is 2r square, so it
    ''' joins the straight edges r pixels in from each corner. The figure is never closed
    ''' explicitly; FillPath closes it when filling.
    ''' </summary>
    Private Function GetRoundRectangle(ByVal rectangle As Rectangle, ByVal r As Integer) As GraphicsPath
        Dim l As Integer = 2 * r
        Dim gp As New GraphicsPath
        gp.AddLine(New Point(rectangle.X + r, rectangle.Y), New Point(rectangle.Right - r, rectangle.Y))
        ' The angles are in GDI+ degrees measured clockwise from the positive x-axis. Starting at
        ' 270 and sweeping 90 runs from straight up to straight right, which turns the top edge
        ' down into the right edge.
        gp.AddArc(New Rectangle(rectangle.Right - l, rectangle.Y, l, l), 270, 90)

        gp.AddLine(New Point(rectangle.Right, rectangle.Y + r), New Point(rectangle.Right, rectangle.Bottom - r))
        gp.AddArc(New Rectangle(rectangle.Right - l, rectangle.Bottom - l, l, l), 0, 90)

        gp.AddLine(New Point(rectangle.Right - r, rectangle.Bottom), New Point(rectangle.X + r, rectangle.Bottom))
        gp.AddArc(New Rectangle(rectangle.X, rectangle.Bottom - l, l, l), 90, 90)

        gp.AddLine(New Point(rectangle.X, rectangle.Bottom - r), New Point(rectangle.X, rectangle.Y + r))
        gp.AddArc(New Rectangle(rectangle.X, rectangle.Y, l, l), 180, 90)
        Return gp
    End Function

End Class
