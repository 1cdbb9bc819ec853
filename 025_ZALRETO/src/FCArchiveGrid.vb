' Draws an optional pseudo-3D box (top face, right side face and front face) and lays out
' caller-supplied controls as cells of a Rows by Cols grid inside the front face. GetClipSize
' turns LeanWidth and LeanAngle into a depth offset. GetGridSize sizes the front face from the
' control size, and GetPointAE places its top-left corner A and the back corner E; painting and
' CreateGrid both build on these three. Layout properties should be set before CreateGrid, because
' cell positions and sizes are computed once there. Cell clicks pass through a highlight step that
' restores the previously clicked cell before marking the new one, and each cell event is
' re-raised with the grid as parentcontrol.
Imports System.Drawing.Drawing2D
Public Class FCArchiveGrid
    Inherits Control

    Private m_strLastError As String
    Private m_iRows As Integer = 1 '行数 
    Private m_iCols As Integer = 1 '列数 
    Private m_iMinCellWidth As Integer = 30 '格子的最小宽度 

    ''' <summary>
    ''' -1 means the grid height follows the control height; a positive value fixes the height of
    ''' each row instead, as used in GetGridSize.
    ''' </summary>
    Private m_iCellHeight As Integer = -1  '格子高 

    Private m_iRowSep As Integer = 2 '行间距 
    Private m_iColSep As Integer = 2 '列间距 

    ''' <summary>
    ''' Length of the receding edge of the 3D box; GetClipSize projects it through m_dblLeanAngle
    ''' into a horizontal and a vertical offset.
    ''' </summary>
    Private m_iLeanWidth As Integer = 20 '3D面的平面投影 
    Private m_dblLeanAngle As Double = Math.PI / 6 '侧面的夹角 

    Private m_iGridSep As Integer = 1 '图表离控件边框的距离 

    Private m_penGridBorderColor As Pen = Pens.Black '格子边框的颜色 
    Private m_penGridLineColor As Pen = Pens.Black '格子分割线的颜色 
    ''' <summary>
    ''' A default New Color() value acts as no fill; Draw3DGrid compares each fill color against New
    ''' Color() before filling that face.
    ''' </summary>
    Private m_clrFrontFillColor As New Color '前面的颜色,空为不填充 
    Private m_clrTopFillColor As New Color '面的颜色,空为不填充 
    Private m_clrSideFillColor As New Color '右侧面的颜色,空为不填充 
    Private m_bDrawLine As Boolean = False '是否显示分割线 
    Private m_bDraw3D As Boolean = False '是否显示成3D 
    Private m_strEmptyText As String = "空" '空格的提示性文字 

    ''' <summary>
    ''' Every control ever passed to CreateGrid is appended here, including ones that got no slot;
    ''' FindCell searches this list.
    ''' </summary>
    Private m_aryLabs As New ArrayList() '.存放格子数组 

    ''' <summary>
    ''' The cell currently shown in its clicked style, or Nothing; m_clrLastClickColor holds its
    ''' earlier BackColor only when it is a plain control.
    ''' </summary>
    Private m_labLastClickLable As Control
    Private m_clrLastClickColor As Color
    Private m_clrClickFillColor As Color = Color.White '设置点击时的颜色 
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property
    Public Property Rows() As Integer
        Get
            Return m_iRows
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative values are ignored and the previous count is kept, so Rows and Cols
            ' stay usable as divisors.
            If value > 0 Then m_iRows = value
        End Set
    End Property
    Public Property Cols() As Integer
        Get
            Return m_iCols
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then m_iCols = value
        End Set
    End Property
    Public Property GridBorderColor() As Pen
        Get
            Return m_penGridBorderColor
        End Get
        Set(ByVal value As Pen)
            m_penGridBorderColor = value
        End Set
    End Property
    Public Property GridLineColor() As Pen
        Get
            Return m_penGridLineColor
        End Get
        Set(ByVal value As Pen)
            m_penGridLineColor = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other spacing properties, any value is accepted here, including negatives.
    ''' </summary>
    Public Property GridSep() As Integer
        Get
            Return m_iGridSep
        End Get
        Set(ByVal value As Integer)
            m_iGridSep = value
        End Set
    End Property
    ''' <summary>
    ''' In radians, with no range check.
    ''' </summary>
    Public Property LeanAngle() As Double
        Get
            Return m_dblLeanAngle
        End Get
        Set(ByVal value As Double)
            m_dblLeanAngle = value
        End Set
    End Property
    Public Property LeanWidth() As Integer
        Get
            Return m_iLeanWidth
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then m_iLeanWidth = value
        End Set
    End Property
    Public Property MinCellWidth() As Integer
        Get
            Return m_iMinCellWidth
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then m_iMinCellWidth = value
        End Set
    End Property

    Public Property CellHeight() As Integer
        Get
            Return m_iCellHeight
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative switches back to automatic height (-1).
            If value > 0 Then
                m_iCellHeight = value
            Else
                m_iCellHeight = -1
            End If
        End Set
    End Property
    Public Property RowSep() As Integer
        Get
            Return m_iRowSep
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then m_iRowSep = value
        End Set
    End Property
    Public Property ColSep() As Integer
        Get
            Return m_iColSep
        End Get
        Set(ByVal value As Integer)
            If value > 0 Then m_iColSep = value
        End Set
    End Property
    Public Property FrontFillColor() As Color
        Get
            Return m_clrFrontFillColor
        End Get
        Set(ByVal value As Color)
            m_clrFrontFillColor = value

        End Set
    End Property
    Public Property TopFillColor() As Color
        Get
            Return m_clrTopFillColor
        End Get
        Set(ByVal value As Color)
            m_clrTopFillColor = value
        End Set
    End Property
    Public Property SideFillColor() As Color
        Get
            Return m_clrSideFillColor
        End Get
        Set(ByVal value As Color)
            m_clrSideFillColor = value
        End Set
    End Property

    Public Property ClickBackColor() As Color
        Get
            Return m_clrClickFillColor
        End Get
        Set(ByVal value As Color)
            m_clrClickFillColor = value
        End Set
    End Property
    Public Property DrawLine() As Boolean
        Get
            Return m_bDrawLine
        End Get
        Set(ByVal value As Boolean)
            m_bDrawLine = value
        End Set
    End Property
    Public Property Draw3D() As Boolean
        Get
            Return m_bDraw3D
        End Get
        Set(ByVal value As Boolean)
            m_bDraw3D = value
        End Set
    End Property
    Public Property EmptyText() As String
        Get
            Return m_strEmptyText
        End Get
        Set(ByVal value As String)
            m_strEmptyText = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list itself, so changes by the caller affect FindCell.
    ''' </summary>
    Public ReadOnly Property CellCollection() As ArrayList
        Get
            Return m_aryLabs
        End Get
    End Property
    ''' <summary>
    ''' Each event passes the cell as sender and the grid as parentcontrol.
    ''' </summary>
    Public Event CellDoubleClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As EventArgs)
    Public Event CellClick(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As EventArgs)
    Public Event CellMouseEnter(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As EventArgs)
    Public Event CellMouseLeave(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As EventArgs)
    Public Event CellMouseUp(ByVal sender As Object, ByVal parentcontrol As Object, ByVal e As MouseEventArgs)

    Protected Sub FCCellDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellDoubleClick(sender, Me, e)
    End Sub

    ''' <summary>
    ''' The highlight changes before CellClick is raised, so handlers already see the new clicked
    ''' style.
    ''' </summary>
    Protected Sub FCCellClick(ByVal sender As Object, ByVal e As EventArgs)
        SetLabelClickStyle(sender)
        RaiseEvent CellClick(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseEnter(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CellMouseLeave(sender, Me, e)
    End Sub
    Protected Sub FCCellMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent CellMouseUp(sender, Me, e)
    End Sub
    Protected Function GetClipSize() As SizeF
        '求侧面的平面投影 
        Dim clipWidth As Double = m_iLeanWidth * Math.Sin(m_dblLeanAngle)
        Dim clipHeight As Double = m_iLeanWidth * Math.Cos(m_dblLeanAngle)

        ' The cosine term becomes the width and the sine term the height; the defaults 20 and π/6
        ' give about 17.32 wide and 10 high.
        Dim clipsize As New SizeF(clipHeight, clipWidth)

        Return clipsize
    End Function 'GetClipSize
    Protected Function GetGridSize() As SizeF
  
        Dim clipSize As SizeF
        ' Without 3D the clip size stays the zero SizeF, so no room is reserved for the depth
        ' faces.
        If m_bDraw3D Then clipSize = GetClipSize()

        Dim gridWidth As Double = (Width - 2 * m_iGridSep) - clipSize.Width
        Dim gridHeight As Double = Double.Epsilon

	
        ' Automatic height fills the control minus borders and depth; a fixed CellHeight ignores
        ' the control height, so the grid can be taller than the control.
        If m_iCellHeight = -1 Then
            '如果分成3d格子,会自动减少实际的高度 
            gridHeight = (Height - 2 * m_iGridSep) - clipSize.Height
        Else
            gridHeight = m_iRows * m_iCellHeight
        End If

        ' Example: width 200, GridSep 1 and 3D defaults give 180.68; with 8 columns that is 22.6
        ' per column, below 30, so the width becomes 240 and runs past the control.
        If gridWidth / m_iCols < m_iMinCellWidth Then gridWidth = m_iCols * m_iMinCellWidth

        Dim GridSize As New SizeF(gridWidth, gridHeight)
        Return GridSize
    End Function 'GetGridSize 
    Protected Function GetPointAE() As PointF()
    
        '求绘制的点A(栏数相对于的平面, 相对于正面) {AE 是行列图表的3D概念} ,例子是底上边的3D立体

        Dim GridSize As SizeF = GetGridSize()
        Dim clipsize As SizeF = GetClipSize()

        ' Centers grid plus depth vertically, then moves down by the depth so the top face fits
        ' above A. Example: Height 100, GridSep 1, 3D defaults give grid height 88 and y =
        ' (100-88-10)/2+10 = 11. GetClipSize is used even when Draw3D is off, so the 2D layout is
        ' shifted by the same lean offset.
        Dim y As Double = (Height - GridSize.Height - clipsize.Height) / 2 + clipsize.Height
    

        Dim p1 As New PointF(m_iGridSep, y)
        ' E is the back corner, offset right by the depth width and up by the depth height from A;
        ' in the example above it lands at about (18.32, 1).
        Dim p2 As New PointF(m_iGridSep + clipsize.Width, y - clipsize.Height)

        Dim arrPoint(1) As PointF
        arrPoint(0) = p1
        arrPoint(1) = p2

        Return arrPoint
    End Function 'GetPointAE 

    ''' <summary>
    ''' A and B form the front top edge and E and F the back top edge; D lies below B and C below F.
    ''' Each face is filled only when its color differs from New Color(), then outlined. Edges
    ''' shared with the front rectangle are left to DrawRectangles.
    ''' </summary>
    Private Sub Draw3DGrid(ByVal e As PaintEventArgs)
        '画成3D网格 

        Dim GridSize As SizeF = GetGridSize()


        Dim arrPoint() As PointF = GetPointAE()

        'A E 
        Dim A As PointF = arrPoint(0)
        Dim ptE As PointF = arrPoint(1)


        Dim g As Graphics = e.Graphics
        Dim borderColor As Pen = m_penGridBorderColor
        Dim bg As SolidBrush = Nothing, fg As SolidBrush = Nothing, g1 As RectangleF = New RectangleF(), pFrom As PointF = New PointF(), pTo As PointF = New PointF()

         
     
    
        Dim B As New PointF(A.X + GridSize.Width, A.Y)
        Dim F As New PointF(ptE.X + GridSize.Width, ptE.Y)

   
        '画正顶面 
        If m_clrTopFillColor <> New Color() Then
            bg = New SolidBrush(m_clrTopFillColor)
            g.FillPolygon(bg, New PointF() {A, B, F, ptE})
            bg.Dispose()
        End If

        ' Outline the three top-face edges that the front rectangle does not cover.
        pFrom = A : pTo = ptE : g.DrawLine(borderColor, pFrom, pTo)
        pFrom = ptE : pTo = F : g.DrawLine(borderColor, pFrom, pTo)
        pFrom = F : pTo = B : g.DrawLine(borderColor, pFrom, pTo)


        Dim C As New PointF(F.X, F.Y + GridSize.Height)
        Dim D As New PointF(B.X, B.Y + GridSize.Height)

        '画右侧面 
        If m_clrSideFillColor <> New Color() Then
            bg = New SolidBrush(m_clrSideFillColor)
            g.FillPolygon(bg, New PointF() {B, D, C, F})
            bg.Dispose()
        End If

        ' The B-D edge is drawn later as part of the front rectangle.
        pFrom = F : pTo = C : g.DrawLine(borderColor, pFrom, pTo)
        pFrom = C : pTo = D : g.DrawLine(borderColor, pFrom, pTo)

        '画正面 

        g1 = New RectangleF(A, GridSize)
        If m_clrFrontFillColor <> New Color() Then
            fg = New SolidBrush(m_clrFrontFillColor)
            g.FillRectangle(fg, g1)
            fg.Dispose()
        End If
        g.DrawRectangles(borderColor, New RectangleF() {g1})

        ' Divider lines go on the front face only, never on the top or side faces.
        If m_bDrawLine = True Then
            '画正面的网格线 
            borderColor = m_penGridLineColor

            '.画正面的水平线 

            Dim singleHeigth As Double = GridSize.Height / m_iRows

            For i As Integer = 2 To m_iRows
                '因为画最顶的线已经画了 
                pFrom = New PointF(A.X, CSng(A.Y + (i - 1) * singleHeigth))
                pTo = New PointF(pFrom.X + GridSize.Width, pFrom.Y)

                g.DrawLine(borderColor, pFrom, pTo)
            Next

            '.画正面的竖直线 
            Dim singleWidth As Double = GridSize.Width / m_iCols

            For i As Integer = 2 To m_iCols
                '因为画最左的线已经画了 
                pFrom = New PointF(CSng(A.X + (i - 1) * singleWidth), A.Y)
                pTo = New PointF(pFrom.X, pFrom.Y + GridSize.Height)

                g.DrawLine(borderColor, pFrom, pTo)
            Next
        End If
    End Sub

    Private Sub FCArchiveGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' The handler draws nothing when Draw3D is off; only the child cells appear then.
        If m_bDraw3D Then Draw3DGrid(e)
    End Sub
    ''' <summary>
    ''' Places the given controls row by row in the front face and wires their events; returns True
    ''' in every case.
    ''' </summary>
    Public Function CreateGrid(ByVal pCells() As Control) As Boolean
        Dim arrPoint() As PointF = GetPointAE()
        '格子中前面的起点  取 A 点纵坐标 

        Dim Astart As PointF = arrPoint(0)

        Dim GridSize As SizeF = GetGridSize()

        Dim x As Double = Double.Epsilon, y As Double = Double.Epsilon, w As Double = Double.Epsilon, h As Double = Double.Epsilon
        ' w: 格子宽。 

        If m_bDrawLine = True Then
            h = (GridSize.Height - m_iRows * 2 * m_iRowSep) / m_iRows
            w = (GridSize.Width - m_iCols * 2 * m_iColSep) / m_iCols
        Else
            h = (GridSize.Height - (m_iRows + 1) * m_iRowSep) / m_iRows
            w = (GridSize.Width - (m_iCols + 1) * m_iColSep) / m_iCols
        End If


        '更新到格子数组 
        If pCells IsNot Nothing Then m_aryLabs.AddRange(pCells)

        Dim lab As Control = Nothing
     
        Dim cellCount As Integer = m_iRows * m_iCols
        ' ReDim gives the parameter a new array of exactly Rows*Cols slots: missing entries become
        ' Nothing and surplus ones are dropped, while the caller's own array reference is
        ' unchanged.
        If pCells Is Nothing Then
            ReDim pCells(cellCount - 1)
        Else
            ReDim Preserve pCells(cellCount - 1)
        End If

        ' Running slot index; cells fill row-major, so row i, column j uses index
        ' (i-1)*Cols+(j-1).
        Dim col As Integer = -1


        For i As Integer = 1 To m_iRows
            If m_bDrawLine = True Then
                ' Example with lines, A.Y 11, h 18, RowSep 2: rows start at 13, 35, 57 and 79.
                y = Astart.Y + m_iRowSep + (h + m_iRowSep * 2) * (i - 1)
            Else
                y = Astart.Y + m_iRowSep + (h + m_iRowSep) * (i - 1)
            End If

            For j As Integer = 1 To m_iCols
                If m_bDrawLine = True Then
                    x = Astart.X + m_iColSep + (w + m_iColSep * 2) * (j - 1)
                Else
                    x = Astart.X + m_iColSep + (w + m_iColSep) * (j - 1)
                End If

                col += 1
                lab = pCells(col)

                ' A Nothing slot leaves an empty gap in the grid. The Double position and size are
                ' converted to whole pixels.
                If lab Is Nothing = False Then
                    lab.Location = New Point(x, y)
                    lab.Size = New System.Drawing.Size(w, h)
                    lab = Nothing
                    '加入到控件集合 
                    Controls.Add(pCells(col))

                  
                    ' Handlers are attached on each call for each placed cell, routing its events
                    ' to the grid's Cell events.
                    AddHandler pCells(col).DoubleClick, AddressOf FCCellDoubleClick
                    AddHandler pCells(col).Click, AddressOf FCCellClick
                    AddHandler pCells(col).MouseEnter, AddressOf FCCellMouseEnter

                    AddHandler pCells(col).MouseLeave, AddressOf FCCellMouseLeave

                    AddHandler pCells(col).MouseUp, AddressOf FCCellMouseUp
                End If
            Next

        Next
        Return True
    End Function

    '//////////////////////////////////////////////////////////////


    ' ''判断点击位置设置样式
    Private Sub SetLabelClickStyle(ByVal ctl As Control)
        ' Clicking the already highlighted cell does nothing; otherwise the old cell is restored
        ' first, then the new one is highlighted.
        If m_labLastClickLable Is Nothing Then
            Me.SetLabClickStyle(ctl)
        Else
            If m_labLastClickLable Is ctl Then
                Exit Sub
            End If
            If (m_labLastClickLable Is ctl) = False Then
                SetLastLabStyle()
                SetLabClickStyle(ctl)
            End If
        End If
    End Sub
    Private Sub SetLastLabStyle()
        ' FCArchiveArk, FCArchiveBox and FCArchivePage are restored through their own methods; any
        ' other control gets back the BackColor saved when it was clicked.
        If TypeOf (m_labLastClickLable) Is FCArchiveArk Then
            With CType(m_labLastClickLable, FCArchiveArk)
                .ResetArkClick()
            End With
        ElseIf TypeOf (m_labLastClickLable) Is FCArchiveBox Then
            With CType(m_labLastClickLable, FCArchiveBox)
                .ResetBoxImage()
            End With
        ElseIf TypeOf (m_labLastClickLable) Is FCArchivePage Then
            With CType(m_labLastClickLable, FCArchivePage)
                .ResetBoxClick()
            End With
        Else
            With m_labLastClickLable
                .BackColor = m_clrLastClickColor
            End With
        End If
    End Sub
    Private Sub SetLabClickStyle(ByVal ctl As Control)
        If TypeOf (ctl) Is FCArchiveArk Then
            With CType(ctl, FCArchiveArk)
                .SetArkClick()
            End With
        ElseIf TypeOf (ctl) Is FCArchiveBox Then
            With CType(ctl, FCArchiveBox)
                .SetBoxClickImage()
            End With
        ElseIf TypeOf (ctl) Is FCArchivePage Then
            With CType(ctl, FCArchivePage)
                .SetBoxClick()
            End With
        Else
            ' Only plain controls have their BackColor saved and replaced with ClickBackColor.
            With ctl
                m_clrLastClickColor = .BackColor
                .BackColor = m_clrClickFillColor
            End With
        End If
        ' Recorded for every type, so the next click or ResetClickLabel can undo this style.
        m_labLastClickLable = ctl
    End Sub

    ''' <summary>
    ''' Undoes the current highlight and forgets the cell; with nothing highlighted it does nothing.
    ''' </summary>
    Public Sub ResetClickLabel()
        If m_labLastClickLable Is Nothing = False Then
            Me.SetLastLabStyle()
            m_labLastClickLable = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Linear search over CellCollection by Text; returns the first match, including controls that
    ''' were never placed, or Nothing.
    ''' </summary>
    Public Function FindCell(ByVal strTxt As String) As Control
        For Each amp As Control In m_aryLabs
            If amp IsNot Nothing AndAlso amp.Text = strTxt Then Return amp
        Next
        Return Nothing
    End Function
End Class
