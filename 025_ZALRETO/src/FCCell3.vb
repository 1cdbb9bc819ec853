''' <summary>
''' FC格子
''' </summary>
Public Class FCCell3
    Inherits System.Windows.Forms.Label

    ''' <summary>
    ''' Grid position, compared against 1 in the same way as FCCell's Row and Col.
    ''' </summary>
    Private m_iRow As Integer
    Private m_iCol As Integer
    Private m_objData As Object
    ''' <summary>
    ''' True while the label is hovered directly or through a forwarded child label; read through
    ''' CellSel.
    ''' </summary>
    Private m_bSel As Boolean
    Private m_fSelFont As Font
    Private m_fOriFont As Font
    Private m_clrLastColor As Color = Color.White
    Private m_iCols As Integer = 1 '几列
    Private m_bMultiColor As Boolean = False
    ''' <summary>
    ''' Fills painted over the label in equal slices; Nothing or an empty array paints no fills.
    ''' </summary>
    Private m_clrCells() As Color   '各小格子的颜色
    ''' <summary>
    ''' Set together with m_clrCells by SetCellColor and copied back into it by ResetLastColor.
    ''' </summary>
    Private m_clrCellsLast() As Color

    ''' <summary>
    ''' Gap and margin in pixels used to lay out sub-column labels.
    ''' </summary>
    Private m_iColSep As Integer = 4
    Private m_iMargin As Integer = 2

    Public Sub New()
        MyBase.New()
        Me.FlatStyle = FlatStyle.Flat
        Me.BorderStyle = BorderStyle.None
        Me.TextAlign = ContentAlignment.MiddleCenter
        Me.BackColor = Color.White
        m_fOriFont = Me.Font
        m_fSelFont = New Font("宋体", 11, FontStyle.Bold, GraphicsUnit.Point, 134)
    End Sub

    '行
    Public Property Row() As Integer
        Get
            Return m_iRow
        End Get
        Set(ByVal Value As Integer)
            Me.m_iRow = Value
        End Set
    End Property


    '列
    Public Property Col() As Integer
        Get
            Return m_iCol
        End Get
        Set(ByVal Value As Integer)
            Me.m_iCol = Value
        End Set
    End Property


    '数据
    Public Property Data() As Object
        Get
            Return Me.m_objData
        End Get
        Set(ByVal Value As Object)
            Me.m_objData = Value
        End Set
    End Property

    '是否被选中
    Public ReadOnly Property CellSel() As Boolean
        Get
            Return m_bSel
        End Get
    End Property

    '几列
    Public Property Cols() As Integer
        Get
            Return m_iCols
        End Get
        Set(ByVal value As Integer)
            ' Clamped to at least 1, so the column layout never divides by zero.
            If value <= 0 Then
                m_iCols = 1
            Else
                m_iCols = value
            End If
        End Set
    End Property


    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' Hovering shows the bold selection font; OnMouseLeave restores the font captured at
        ' construction.
        Me.Font = m_fSelFont
        m_bSel = True
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Me.Font = m_fOriFont
        m_bSel = False
        MyBase.OnMouseLeave(e)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub

    Private Sub FCCell_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Same border and divider drawing as in FCCell, but always black.
        Dim pen As New Pen(Color.Black)
        e.Graphics.DrawRectangle(pen, 0, 0, Me.Size.Width - 1, Me.Size.Height - 1)

        If m_iCols > 1 Then '分列
            Dim pointStart As New Point
            Dim pointEnd As New Point

            For i As Integer = 1 To m_iCols - 1
                pointStart = GetLinePoint(m_iCols, i)
                pointEnd = pointStart
                pointEnd.Offset(0, Me.Height - 1)
                e.Graphics.DrawLine(pen, pointStart, pointEnd)
            Next
        End If

        If m_clrCells IsNot Nothing AndAlso _
            m_clrCells.Length > 0 Then   '各部分设置颜色
            Dim iSepCount As Integer = m_clrCells.Length
            ' Slices here span the full height from y = 0 and all share one rounded width; for a
            ' Width of 99 and 3 colours, 99/3 = 33 gives slices at x = 0, 33 and 66.
            Dim width As Integer = Me.Width / iSepCount
            Dim brush As SolidBrush = Nothing
            Dim reg As Region = Nothing
            For i As Integer = 0 To iSepCount - 1
                brush = New SolidBrush(m_clrCells(i))
                reg = New Region(New Rectangle(0 + i * width, 0, width, Me.Height))
                e.Graphics.FillRegion(brush, reg)
                brush.Dispose()
                reg.Dispose()
            Next
        End If
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' The divider's x is (Width-1) × iCurPoint / iPointCount, rounded; for a Width of 100 and 2
    ''' columns, 99/2 = 49.5 rounds to 50.
    ''' </summary>
    Private Function GetLinePoint(ByVal iPointCount As Integer, ByVal iCurPoint As Integer) As Point
        Dim point As New Point(0, 0)
        point.Offset((Me.Width - 1) * iCurPoint / iPointCount, 0)
        Return point
    End Function
    Public Sub SetCellColor(ByVal color1 As System.Drawing.Color)
        ' Wraps a single colour in a one-slice array, so it fills the whole label.
        Me.SetCellColor(New Color() {color1})
    End Sub
    Public Sub SetCellColor(ByVal clrs() As Color)
        ' Both fields receive the same array reference; no repaint is requested, so the colours
        ' show the next time the label is painted.
        m_clrCellsLast = clrs
        m_clrCells = clrs
    End Sub

    Public Sub ResetLastColor()
        ' No repaint is requested here either.
        m_clrCells = m_clrCellsLast
    End Sub

    Private Function GetColLabWidth() As Integer
        ' Same split as GetColLabWidth in FCCell, but over this label's own width.
        Return (Me.Width - 1 - (m_iCols - 1) * m_iColSep - m_iMargin * 2) / m_iCols
    End Function
    Private Function GetColLabHeight() As Integer
        Return Me.Height - 1 - m_iMargin * 2
    End Function

    ''' <summary>
    ''' 添加个label
    ''' </summary>
    Public Sub AddLab()
        ' Child labels are added to this label itself; set its size and Cols before calling,
        ' because each call adds another full set.
        Dim iColSpe = m_iColSep
        Dim iMarginLeft As Integer = m_iMargin
        Dim iLabelPtX As Integer = 0
        Dim iLabelPtY As Integer = 0
        Dim iLabelWith As Integer = GetColLabWidth()
        Dim iLabelHeight As Integer = GetColLabHeight()
        Dim lbl As Label = Nothing
        For i As Integer = 0 To m_iCols - 1
            If (i = 0) Then
                iLabelPtX = iMarginLeft
                iLabelPtY = iMarginLeft
            Else
                iLabelPtX += iLabelWith + iColSpe
            End If
            lbl = New Label()
            With lbl
                .AutoSize = False
                .Size = New Size(iLabelWith, iLabelHeight)
                .Location = New Point(iLabelPtX, iLabelPtY)
                .TextAlign = ContentAlignment.MiddleCenter
                ' Forwarded so that events on a sub-column behave as events on the cell.
                AddHandler .DoubleClick, AddressOf FCCellLabDoubleClick
                AddHandler .Click, AddressOf FCCellLabClick
                AddHandler .MouseEnter, AddressOf FCCellLabMouseEnter
                AddHandler .MouseLeave, AddressOf FCCellLabMouseLeave
                AddHandler .MouseUp, AddressOf FCCellLabMouseUp
            End With
            Me.Controls.Add(lbl)
        Next
    End Sub
    Public Sub SetColText(ByVal strTexts() As String)
        ' Pairs children with strTexts by index; a child that is not a Label, or an array that is
        ' too short, throws and is caught, and that child keeps its text.
        For i As Integer = 0 To Me.Controls.Count - 1
            Try
                Dim lbl As Label = CType(Me.Controls(i), Label)
                lbl.Text = strTexts(i)
                lbl.TextAlign = ContentAlignment.MiddleCenter
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub FCCellLabDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnDoubleClick(e)
    End Sub
    Private Sub FCCellLabClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnClick(e)
    End Sub
    Private Sub FCCellLabMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnMouseEnter(e)
    End Sub
    Private Sub FCCellLabMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnMouseLeave(e)
    End Sub
    Private Sub FCCellLabMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.OnMouseUp(e)
    End Sub
End Class
