' Grid controls that lay a clickable label over a cell and can shade the unused share of a usage
' value. FCArchiveArk and FCArchiveArk2 each host a child Label. On every Paint of the
' FCArchiveGrid base, that label is moved to sit inside the cell given by GetPointAE and
' GetGridSize. Its clicks are forwarded as LabelClick with the container as sender. FCArchiveArk
' lets the label draw its own text. FCArchiveArk2 only stores its text and paints the usage fill,
' the text and an optional tag itself in the label's Paint handler. FCArchiveCell is a Label that
' turns bold on hover and can swap and restore a back colour, and FCArchiveCell2 adds the same
' usage fill behind its text.
Imports ApplicationLog.Log
Imports CommonFun.Comm

Public Class FCArchiveArk
    Inherits FCArchiveGrid
    ''' <summary>
    ''' Child label covering the cell; the Paint handler resets its bounds on every paint, so bounds
    ''' set anywhere else are overwritten.
    ''' </summary>
    Private WithEvents m_lbl As New Label
    Public Sub New()
        With m_lbl
            .TextAlign = ContentAlignment.MiddleCenter
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .Cursor = Cursors.Hand
        End With
        Me.Draw3D = True
        Me.Controls.Add(m_lbl)
    End Sub
    Private m_strText As String
    Public Property LabelText() As String
        Get
            Return m_strText
        End Get
        Set(ByVal value As String)
            ' Text is pushed to the child label at once, so the label draws it itself; the field
            ' only mirrors it for the getter.
            m_lbl.Text = value
            m_strText = value
        End Set
    End Property
    Private m_clrLabColor As Color
    Public Property LabelColor() As Color
        Get
            Return m_clrLabColor
        End Get
        Set(ByVal value As Color)
            m_lbl.BackColor = value
            m_clrLabColor = value
        End Set
    End Property
    Private m_clrLabFontColor As Color
    Public Property LabelFontColor() As Color
        Get
            Return m_clrLabFontColor
        End Get
        Set(ByVal value As Color)
            m_lbl.ForeColor = value
            m_clrLabFontColor = value
        End Set
    End Property

    Public Event LabelClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' A Fixed3D border marks the label as clicked, and ResetArkClick restores the FixedSingle
    ''' border set in the constructor; nothing here records which state is active.
    ''' </summary>
    Public Sub SetArkClick()
        Me.m_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    End Sub
    Public Sub ResetArkClick()
        Me.m_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Layout happens on paint, not on resize. The label is offset 2 pixels from the first point of
    ''' GetPointAE and shrunk by 4 on each axis, leaving a 2-pixel margin all round; e.g. point (10,
    ''' 20) and grid 50x30 give a label at (12, 22) sized 46x26.
    ''' </summary>
    Private Sub FCArchiveArk_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim pt As PointF = GetPointAE()(0)
        Dim sizGrid As SizeF = GetGridSize()
        With m_lbl
            .Location = New System.Drawing.Point(CInt(pt.X + 2), CInt(pt.Y + 2))
            .Size = New System.Drawing.Size(CInt(sizGrid.Width - 4), CInt(sizGrid.Height - 4))
        End With

    End Sub

    ''' <summary>
    ''' Re-raised with Me as sender, so handlers receive the container rather than the inner Label.
    ''' </summary>
    Private Sub m_lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_lbl.Click
        RaiseEvent LabelClick(Me, e)
    End Sub
End Class

Public Class FCArchiveArk2
    Inherits FCArchiveGrid
    Private WithEvents m_lbl As New Label
    Public Sub New()

        With m_lbl
            .TextAlign = ContentAlignment.MiddleCenter
            .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            .Cursor = Cursors.Hand
        End With
        Me.Draw3D = True
        Me.Controls.Add(m_lbl)
        ' One centred StringFormat is shared by the text and the tag drawing; m_lbl_Paint switches
        ' its vertical flag on and off around the tag.
        sf = New System.Drawing.StringFormat
        sf.Alignment = Drawing.StringAlignment.Center
        sf.LineAlignment = Drawing.StringAlignment.Center
    End Sub

    Private m_strText As String
    Public Property LabelText() As String
        Get
            Return m_strText
        End Get
        Set(ByVal value As String)
            ' Unlike FCArchiveArk, the value is only stored and never given to the label;
            ' m_lbl_Paint draws it, so a change shows on the label's next repaint.
            m_strText = value
        End Set
    End Property

    Private m_clrLabColor As Color
    Public Property LabelColor() As Color
        Get
            Return m_clrLabColor
        End Get
        Set(ByVal value As Color)
            m_lbl.BackColor = value
            m_clrLabColor = value
        End Set
    End Property

    Private m_clrLabFontColor As Color
    Public Property LabelFontColor() As Color
        Get
            Return m_clrLabFontColor
        End Get
        Set(ByVal value As Color)
            m_lbl.ForeColor = value
            m_clrLabFontColor = value
        End Set
    End Property
    Private m_strLableTag As String
    ''' <summary>
    ''' Secondary text, drawn only when ShowAlias is true and this value is not empty.
    ''' </summary>
    Public Property BoxLableTag() As String
        Get
            Return m_strLableTag
        End Get
        Set(ByVal value As String)
            m_strLableTag = value
        End Set
    End Property
    ''' <summary>
    ''' -1 means no value. Any negative value suppresses the fill and makes GetPercentSize return an
    ''' empty size; 1 or more also suppresses the fill.
    ''' </summary>
    Private m_dUsage As Double = -1
    Public Property Usage() As Double
        Get
            Return m_dUsage
        End Get
        Set(ByVal value As Double)
            m_dUsage = value
        End Set
    End Property
    Private m_bShowPercent As Boolean = False
    Public Property ShowPercent() As Boolean
        Get
            Return m_bShowPercent
        End Get
        Set(ByVal value As Boolean)
            m_bShowPercent = value
        End Set
    End Property
    Private m_bShowAlias As Boolean = False
    Public Property ShowAlias() As Boolean
        Get
            Return m_bShowAlias
        End Get
        Set(ByVal value As Boolean)
            m_bShowAlias = value
        End Set
    End Property
    Private m_clrPercentBackColor As Color = Color.White
    Public Property PercentBackColor() As Color
        Get
            Return m_clrPercentBackColor
        End Get
        Set(ByVal value As Color)
            m_clrPercentBackColor = value
        End Set
    End Property
    Private m_clrPercentFontColor As Color = Color.Black
    Public Property PercentFontColor() As Color
        Get
            Return m_clrPercentFontColor
        End Get
        Set(ByVal value As Color)
            m_clrPercentFontColor = value
        End Set
    End Property
    ''' <summary>
    ''' Colour used for the tag text in PaintLableTag.
    ''' </summary>
    Private m_clrAliasFontColor As Color = Color.Red
    Public Property AliasFontColor() As Color
        Get
            Return m_clrAliasFontColor
        End Get
        Set(ByVal value As Color)
            m_clrAliasFontColor = value
        End Set
    End Property
    
    Public Event LabelClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub SetArkClick()
        Me.m_lbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    End Sub
    Public Sub ResetArkClick()
        Me.m_lbl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    End Sub

    Private sf As System.Drawing.StringFormat

    Private Sub FCArchiveArk_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim pt As PointF = GetPointAE()(0)
        Dim sizGrid As SizeF = GetGridSize()
        With m_lbl
            .Location = New System.Drawing.Point(CInt(pt.X + 2), CInt(pt.Y + 2))
            .Size = New System.Drawing.Size(CInt(sizGrid.Width - 4), CInt(sizGrid.Height - 4))
        End With

    End Sub
    ''' <summary>
    ''' The percent specifier multiplies by 100, so 0.356 becomes "%35.6" and 0 becomes "%0". A
    ''' negative usage returns a zero size without measuring.
    ''' </summary>
    Private Function GetPercentSize(ByVal g As Drawing.Graphics) As System.Drawing.SizeF
        If m_dUsage < 0 Then
            Return New Drawing.SizeF(0, 0)
        End If
        Dim strUsage As String = m_dUsage.ToString("%##0.#")
        Return g.MeasureString(strUsage, Me.Font)
    End Function
    'bVertical:标示当前是否获取标签的竖排大小，True：竖排，False：横排
    Private Function GetLableSize(ByVal g As Drawing.Graphics, ByVal bVertical As Boolean) As System.Drawing.SizeF
        If String.IsNullOrEmpty(m_strLableTag) Then
            Return New Drawing.SizeF(0, 0)
        End If
        If bVertical Then
            Dim sizText As System.Drawing.SizeF = g.MeasureString("测", Me.Font)
            Return New Drawing.SizeF(sizText.Width, sizText.Height * m_strLableTag.Length)
        End If
        Return g.MeasureString(Me.m_strLableTag, Me.Font)
    End Function


    ''' <summary>
    ''' Fills the unused share, 1 minus usage, with PercentBackColor, so the label's own back colour
    ''' remains only for the used part. Vertical fills from the top down; horizontal fills from the
    ''' right edge leftward, with a 1-pixel inset. Example: width 100 and usage 0.3 give a fill 70
    ''' wide at X = 100 - 70 - 1 = 29. Negative usage, usage of 1 or more, or ShowPercent off draws
    ''' nothing.
    ''' </summary>
    Private Function PaintPercent(ByVal g As Drawing.Graphics, ByVal recDwar As Drawing.RectangleF, ByVal bVertical As Boolean) As Boolean
        If m_dUsage < 0 OrElse Not m_bShowPercent Then Return True
        If m_dUsage >= 1 Then Return True
        Dim recPercent As System.Drawing.RectangleF
        If bVertical Then
            recPercent.Width = recDwar.Width - 2
            recPercent.Height = recDwar.Height * (1.000000000000000 - m_dUsage)
            recPercent.X = 1
            recPercent.Y = 1
        Else
            recPercent.Height = recDwar.Height - 2
            recPercent.Width = recDwar.Width * (1.000000000000000 - m_dUsage)
            recPercent.X = recDwar.Width - recPercent.Width - 1
            recPercent.Y = 1
        End If
        Using br As New System.Drawing.SolidBrush(m_clrPercentBackColor)
            g.FillRectangle(br, recPercent)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Draws the stored text centred with the shared StringFormat, so its direction follows
    ''' whatever flags sf holds at the moment of the call.
    ''' </summary>
    Private Function PaintLbl(ByVal g As Drawing.Graphics, ByVal sX As Single, ByVal sY As Single, ByVal sWidth As Single, ByVal sHeight As Single) As Boolean
        Dim rectF As New Drawing.RectangleF(sX, sY, sWidth, sHeight)
        Using br As New Drawing.SolidBrush(Me.LabelFontColor)
            g.DrawString(m_strText, Me.Font, br, rectF, sf)
        End Using
    End Function

    Private Function PaintLableTag(ByVal g As Drawing.Graphics, ByVal sX As Single, ByVal sY As Single, ByVal sWidth As Single, ByVal sHeight As Single) As Boolean
        Dim rectF As New Drawing.RectangleF(sX, sY, sWidth, sHeight)
        Using br As New Drawing.SolidBrush(m_clrAliasFontColor)
            g.DrawString(m_strLableTag, Me.Font, br, rectF, sf)
        End Using
    End Function

    Private Sub m_lbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_lbl.Click
        RaiseEvent LabelClick(Me, e)
    End Sub

    ''' <summary>
    ''' Orientation follows the label's shape: height at least equal to width counts as vertical, so
    ''' a square takes the vertical branch. The usage fill is painted first so the text lands on top
    ''' of it.
    ''' </summary>
    Private Sub m_lbl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles m_lbl.Paint
        Dim g As Drawing.Graphics = e.Graphics

        Dim rectD As New Drawing.RectangleF(0, 0, Me.m_lbl.Width, Me.m_lbl.Height)
        If Me.m_lbl.Height >= Me.m_lbl.Width Then
            PaintPercent(g, rectD, True)
            If Not String.IsNullOrEmpty(m_strLableTag) AndAlso m_bShowAlias Then
                ' Vertical layout with a tag puts the text in the left half and the tag in the
                ' right half, running top to bottom. With X at 0, (X + Width) >> 1 is half the
                ' width; e.g. width 40 puts the tag at 20 with width 20.
                PaintLbl(g, rectD.X, rectD.Y, rectD.Width >> 1, rectD.Height)
                sf.FormatFlags = System.Drawing.StringFormatFlags.DirectionVertical
                PaintLableTag(g, (rectD.X + rectD.Width) >> 1, rectD.Y, rectD.Width >> 1, rectD.Height)
                ' Xor clears the vertical flag that was just set. Because sf is shared, leaving it
                ' set would turn the next PaintLbl call vertical as well.
                sf.FormatFlags = CType((sf.FormatFlags Xor System.Drawing.StringFormatFlags.DirectionVertical), System.Drawing.StringFormatFlags)
            Else
                PaintLbl(g, rectD.X, rectD.Y, rectD.Width, rectD.Height)
            End If
        Else
            PaintPercent(g, rectD, False)
            If Not String.IsNullOrEmpty(m_strLableTag) AndAlso m_bShowAlias Then
                ' Horizontal layout with a tag puts the text in the top half and the tag in the
                ' bottom half, both in normal direction.
                PaintLbl(g, rectD.X, rectD.Y, rectD.Width, rectD.Height >> 1)
                PaintLableTag(g, rectD.X, (rectD.Y + rectD.Height) >> 1, rectD.Width, rectD.Height >> 1)
            Else
                PaintLbl(g, rectD.X, rectD.Y, rectD.Width, rectD.Height)
            End If
        End If
    End Sub
End Class

Public Class FCArchiveCell
    Inherits Label
    ''' <summary>
    ''' The original font and a bold copy with the same name and size; the mouse enter and leave
    ''' overrides swap between them.
    ''' </summary>
    Private m_fontOri As Font
    Private m_fontMove As Font
    Public Sub New()
        Me.BorderStyle = BorderStyle.None
        Me.Cursor = Cursors.Hand
        Me.TextAlign = ContentAlignment.MiddleCenter
        m_fontOri = Me.Font
        m_fontMove = New Font(m_fontOri.Name, m_fontOri.Size, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
    End Sub
    Private m_iRow As Integer
    Private m_iCol As Integer
    Private m_objData As Object
    Public Property Data() As Object
        Get
            Return m_objData
        End Get
        Set(ByVal value As Object)
            m_objData = value
        End Set
    End Property
    ''' <summary>
    ''' True only while the pointer is over the cell, as set by OnMouseEnter and cleared by
    ''' OnMouseLeave.
    ''' </summary>
    Private m_bSel As Boolean
    Public ReadOnly Property CellSel() As Boolean
        Get
            Return m_bSel
        End Get
    End Property
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        Me.Font = m_fontMove
        m_bSel = True
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        Me.Font = m_fontOri
        m_bSel = False
        MyBase.OnMouseLeave(e)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
    End Sub
    Private m_clrLastColor As Color
    ''' <summary>
    ''' Saves the current back colour before replacing it so that ResetLastColor can restore it.
    ''' Only one level is kept: two calls in a row save the first highlight, and a reset then
    ''' restores that highlight instead of the original colour.
    ''' </summary>
    Public Sub SetCellColor(ByVal color1 As System.Drawing.Color)
        m_clrLastColor = Me.BackColor
        Me.BackColor = color1
    End Sub

    Public Sub ResetLastColor()
        Me.BackColor = m_clrLastColor
    End Sub

End Class

''' <summary>
''' Adds the FCArchiveArk2 usage fill to a cell. Usage defaults to 0 here, not -1, so turning
''' ShowPercent on before setting Usage fills the whole area.
''' </summary>
Public Class FCArchiveCell2
    Inherits FCArchiveCell

    Private m_dUsage As Double
    Public Property Usage() As Double
        Get
            Return m_dUsage
        End Get
        Set(ByVal value As Double)
            m_dUsage = value
        End Set
    End Property
    Private m_bShowPercent As Boolean = False
    Public Property ShowPercent() As Boolean
        Get
            Return m_bShowPercent
        End Get
        Set(ByVal value As Boolean)
            m_bShowPercent = value
        End Set
    End Property
    Private m_clrPercentBackColor As Color = Color.White
    Public Property PercentBackColor() As Color
        Get
            Return m_clrPercentBackColor
        End Get
        Set(ByVal value As Color)
            m_clrPercentBackColor = value
        End Set
    End Property
    Private m_clrPercentFontColor As Color = Color.Black
    Public Property PercentFontColor() As Color
        Get
            Return m_clrPercentFontColor
        End Get
        Set(ByVal value As Color)
            m_clrPercentFontColor = value
        End Set
    End Property
    ''' <summary>
    ''' The fill is drawn before the base paint so the label text appears over it. Width at least
    ''' equal to height counts as horizontal, so a square cell fills horizontally, the reverse of
    ''' FCArchiveArk2's tie rule.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Me.Width >= Me.Height Then
            PercentSize(e.Graphics, False)
        Else
            PercentSize(e.Graphics, True)
        End If
        MyBase.OnPaint(e)
    End Sub
    ''' <summary>
    ''' Same geometry and skip rules as FCArchiveArk2.PaintPercent, but sized from the cell itself
    ''' instead of a passed rectangle.
    ''' </summary>
    Private Function PercentSize(ByVal g As Drawing.Graphics, ByVal bVertical As Boolean) As Boolean
        If m_dUsage < 0 OrElse Not m_bShowPercent Then Return True
        If m_dUsage >= 1 Then Return True
        Dim recPercent As System.Drawing.RectangleF
        If bVertical Then
            recPercent.Width = Me.Width - 2
            recPercent.Height = Me.Height * (1.000000000000000 - m_dUsage)
            recPercent.X = 1
            recPercent.Y = 1
        Else
            recPercent.Height = Me.Height - 2
            recPercent.Width = Me.Width * (1.000000000000000 - m_dUsage)
            recPercent.X = Me.Width - recPercent.Width - 1
            recPercent.Y = 1
        End If
        Using br As New System.Drawing.SolidBrush(m_clrPercentBackColor)
            g.FillRectangle(br, recPercent)
        End Using
        Return True
    End Function
End Class
