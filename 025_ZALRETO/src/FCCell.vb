''' <summary>
''' FC格子
''' </summary>
Public Class FCCell
    ''' <summary>
    ''' Raised from the Selected setter every time Selected is assigned, even when the value does
    ''' not change; the sender passed is the inner label Lab, not this cell.
    ''' </summary>
    Public FCCellSelectChanged As EventHandler
    Private m_iRow As Integer
    Private m_iCol As Integer
    Private m_objData As Object
    ''' <summary>
    ''' Backs HashData and GetHashData, with one field name per key.
    ''' </summary>
    Private m_pHashData As Hashtable
    ''' <summary>
    ''' True while the pointer is over the cell or over any label whose events are forwarded to it;
    ''' read through CellSel.
    ''' </summary>
    Private m_bSel As Boolean
    Private m_fSelFont As Font
    Private m_fOriFont As Font
    Private m_fMinFont As Font = New Font("宋体", 8, FontStyle.Regular, GraphicsUnit.Point, 134)
    Private m_clrLastColor As Color = Color.White
    ''' <summary>
    ''' Number of sub-columns that Paint divides and AddLab creates labels for; the Cols setter
    ''' keeps it at 1 or more.
    ''' </summary>
    Private m_iCols As Integer = 1 '几列
    Private m_bMultiColor As Boolean = False
    ''' <summary>
    ''' Per-slice fill colours painted across the cell width; Nothing or an empty array means Paint
    ''' draws no fills.
    ''' </summary>
    Private m_clrCells() As Color   '各小格子的颜色
    Private m_clrCellsLast() As Color
    Private m_bRightChar As Boolean = False
    ''' <summary>
    ''' Drawn in the top-right corner when RightChar is True, while RightCharInfo is the text added
    ''' to the tooltip.
    ''' </summary>
    Private m_strRightCharText As String = "*"
    Private m_strRightCharInfo As String
    ''' <summary>
    ''' Drives the red check mark in Paint when SetColorWhenSel is False.
    ''' </summary>
    Private m_bSelected As Boolean = False
    Private m_bIsLock As Boolean = False

    ''' <summary>
    ''' Gap in pixels between sub-column labels and the margin around them, shared by
    ''' GetColLabWidth, GetColLabHeight and AddLab.
    ''' </summary>
    Private m_iColSep As Integer = 4
    Private m_iMargin As Integer = 2
    ''' <summary>
    ''' When True, the border and divider lines are painted white instead of black.
    ''' </summary>
    Private m_bIsFlash As Boolean = False


    ''' <summary>
    ''' Both tooltips are Shared, so every cell uses the same two instances: the first for data
    ''' cells (IsRealCell) and the second for header cells.
    ''' </summary>
    Private Shared m_pRoomToolTip As ToolTip = UICommon.CtrlFun.GetCtrlToolTip()
    Private Shared m_pToolTip As ToolTip = UICommon.CtrlFun.GetCtrlToolTip()
    ''' <summary>
    ''' Shared switch for every cell: True shows selection by changing Lab's background colour, and
    ''' False shows it by painting a check mark.
    ''' </summary>
    Private Shared m_bSetColorWhenSel As Boolean = False
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
        Me.BackColor = Color.White
        m_fOriFont = Me.Font
        m_fSelFont = New Font("宋体", 11.5, FontStyle.Bold, GraphicsUnit.Point, 134)

        Lab.Cursor = Cursors.Hand

        Me.DoubleBuffered = True

        ' Runs on every construction but only sets the icon and title of the shared tooltip, so
        ' repeated runs leave the same settings.
        With m_pRoomToolTip
            .ToolTipIcon = ToolTipIcon.Info
            .ToolTipTitle = "房屋属性"
        End With

        ' Lab covers the cell, so its mouse events are forwarded to the cell's own On... methods;
        ' without this, clicks and hovers on the text would not reach handlers attached to the
        ' cell. The Disposed handler removes these same five.
        AddHandler Lab.DoubleClick, AddressOf FCCellLabDoubleClick
        AddHandler Lab.Click, AddressOf FCCellLabClick
        AddHandler Lab.MouseLeave, AddressOf FCCellLabMouseLeave
        AddHandler Lab.MouseEnter, AddressOf FCCellLabMouseEnter
        AddHandler Lab.MouseUp, AddressOf FCCellLabMouseUp
    End Sub


    ''' <summary>
    ''' Reads and writes Lab's text, not the control's own Text.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return Me.Lab.Text
        End Get
        Set(ByVal value As String)
            Lab.Text = value
        End Set
    End Property
    Public Property AutoEllipsis() As Boolean
        Get
            Return Me.Lab.AutoEllipsis
        End Get
        Set(ByVal Value As Boolean)
            Me.Lab.AutoEllipsis = Value
        End Set
    End Property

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

    ''' <summary>
    ''' 以key=field, value=fieldvalue 方式存储格子的一行数据
    ''' </summary>
    Public Property HashData() As Hashtable
        Get
            Return Me.m_pHashData
        End Get
        Set(ByVal Value As Hashtable)
            Me.m_pHashData = Value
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
            ' Zero or negative counts are clamped to 1, so Paint's divider loop and the division
            ' in GetColLabWidth never see zero.
            If value <= 0 Then
                m_iCols = 1
            Else
                m_iCols = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否有右上附加字符
    ''' </summary>
    Public Property RightChar() As Boolean
        Get
            Return m_bRightChar
        End Get
        Set(ByVal value As Boolean)
            m_bRightChar = value
        End Set
    End Property
    Public Property RightCharInfo() As String
        Get
            Return m_strRightCharInfo
        End Get
        Set(ByVal value As String)
            m_strRightCharInfo = value
        End Set
    End Property

    Public Property RightCharText() As String
        Get
            Return m_strRightCharText
        End Get
        Set(ByVal value As String)
            m_strRightCharText = value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so changing it alters how SetCellColor, ResetLastColor and Paint behave for every
    ''' cell at once.
    ''' </summary>
    Public Shared Property SetColorWhenSel() As Boolean
        Get
            Return m_bSetColorWhenSel
        End Get
        Set(ByVal value As Boolean)
            m_bSetColorWhenSel = value
        End Set
    End Property

    ''' <summary>
    ''' Row and Col are 1-based: row 1 is the header row and column 1 the header column, so (1,1) is
    ''' the corner, and IsRealCell covers any cell with both values above 1.
    ''' </summary>
    Public ReadOnly Property IsZeroCell() As Boolean
        Get
            Return (Row = 1 AndAlso Col = 1)
        End Get
    End Property
    Public ReadOnly Property IsFirstRowCell() As Boolean
        Get
            Return (Row = 1 AndAlso Col > 1)
        End Get
    End Property
    Public ReadOnly Property IsFirstColCell() As Boolean
        Get
            Return (Row > 1 AndAlso Col = 1)
        End Get
    End Property
    Public ReadOnly Property IsRealCell() As Boolean
        Get
            Return (Row > 1 AndAlso Col > 1)
        End Get
    End Property
    Public Property Selected() As Boolean
        Get
            Return m_bSelected
        End Get
        Set(ByVal value As Boolean)
            m_bSelected = value
            If FCCellSelectChanged IsNot Nothing Then
                FCCellSelectChanged.Invoke(Lab, EventArgs.Empty)
            End If
        End Set
    End Property
    '是否锁定
    Public Property IsLock() As Boolean
        Get
            Return m_bIsLock
        End Get
        Set(ByVal value As Boolean)
            m_bIsLock = value
        End Set
    End Property
    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        ' Hover highlight is yellow text on Lab plus the m_bSel flag read through CellSel;
        ' OnMouseLeave reverses both.
        Lab.ForeColor = Color.Yellow

        m_bSel = True
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Lab.ForeColor = SystemColors.ControlText
        m_bSel = False
        MyBase.OnMouseLeave(e)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Detaches the five Lab handlers added in the constructor; labels created by AddLab keep their
    ''' handlers.
    ''' </summary>
    Private Sub FCCell_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        RemoveHandler Lab.DoubleClick, AddressOf FCCellLabDoubleClick
        RemoveHandler Lab.Click, AddressOf FCCellLabClick
        RemoveHandler Lab.MouseLeave, AddressOf FCCellLabMouseLeave
        RemoveHandler Lab.MouseEnter, AddressOf FCCellLabMouseEnter
        RemoveHandler Lab.MouseUp, AddressOf FCCellLabMouseUp
    End Sub
    ''' <summary>
    ''' 画分列信息
    ''' </summary>
    Private Sub FCCell_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Drawing order is border, sub-column dividers, colour fills, top-right character, lock
        ' mark and then check mark, so each later item appears on top of the earlier ones.
        Dim pen As Pen = Nothing
        If IsFlash Then
            pen = New Pen(Color.White)
        Else
            pen = New Pen(Color.Black)
        End If
        ' Width-1 and Height-1 keep the rectangle inside the client area, because DrawRectangle
        ' covers one pixel more than the size it is given.
        e.Graphics.DrawRectangle(pen, 0, 0, Me.Size.Width - 1, Me.Size.Height - 1)

        If m_iCols > 1 Then '分列
            Dim pointStart As New Point
            Dim pointEnd As New Point

            ' For 3 columns and a Width of 100, GetLinePoint returns x = 33 and x = 66 for the two
            ' dividers.
            For i As Integer = 1 To m_iCols - 1
                pointStart = GetLinePoint(m_iCols, i)
                pointEnd = pointStart
                pointEnd.Offset(0, Me.Height - 1)
                e.Graphics.DrawLine(pen, pointStart, pointEnd)
            Next
        End If

        pen.Dispose()
        If m_clrCells IsNot Nothing AndAlso _
            m_clrCells.Length > 0 Then   '各部分设置颜色
            Dim iSepCount As Integer = m_clrCells.Length
            ' VB "/" divides as floating point and the assignment rounds the result; for a Width
            ' of 100 and 3 colours, 98/3 = 32.67 becomes 33.
            Dim width As Integer = (Me.Width - 2) / iSepCount
            Dim brush As SolidBrush = Nothing
            Dim reg As Region = Nothing
            Dim i As Integer = 0
            ' Every slice except the last uses the rounded width; with a width of 33 they start at
            ' x = 1 and x = 34.
            For i = 0 To iSepCount - 2
                brush = New SolidBrush(m_clrCells(i))
                reg = New Region(New Rectangle(1 + i * width, 1, width, Me.Height - 2))
                e.Graphics.FillRegion(brush, reg)
                brush.Dispose()
                reg.Dispose()
            Next
            ' After the loop i equals iSepCount-1, so the last slice takes whatever width remains,
            ' absorbing the rounding: for a Width of 100 it starts at x = 67 and is 100-2-66 = 32
            ' wide. With one colour the loop does not run and this slice fills the whole interior.
            brush = New SolidBrush(m_clrCells(i))
            reg = New Region(New Rectangle(1 + i * width, 1, Me.Width - 2 - i * width, Me.Height - 2))
            e.Graphics.FillRegion(brush, reg)
            brush.Dispose()
            reg.Dispose()
        End If

        If m_bRightChar Then
            If Not String.IsNullOrEmpty(m_strRightCharText) Then
                ' Measured with the cell font so that the text's right edge sits against the right
                ' border.
                Dim size As SizeF = e.Graphics.MeasureString(m_strRightCharText, Me.Font)
                e.Graphics.DrawString(m_strRightCharText, Me.Font, Brushes.Black, Me.Width - size.Width, 0)
            End If
        End If

        If m_bIsLock Then
            Dim iMargin As Integer = 1
            Dim iOffset As Integer = 8
            Dim strText As String = "锁"
            Dim size As SizeF = e.Graphics.MeasureString(strText, Me.Font)
            ' Places the lock text in the bottom-right corner with a 1-pixel margin.
            Dim iLeft As Integer = Me.Width - size.Width - iMargin
            Dim iTop As Integer = Me.Height - size.Height - iMargin

            e.Graphics.DrawString(strText, Me.Font, Brushes.Black, iLeft, iTop)
        End If
        ' The check mark is drawn only for data cells, and only in the mode where selection is not
        ' shown by colour.
        If Not m_bSetColorWhenSel Then
            If IsRealCell Then
                If m_bSelected Then
                    Dim strText As String = "√"
                    Dim iX As Integer = 2
                    Dim iY As Integer = 4
                    e.Graphics.DrawString(strText, m_fSelFont, Brushes.Red, iX, iY)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the top point of divider iCurPoint out of iPointCount, spread evenly across Width-1;
    ''' the product is divided as floating point and rounded when converted to the Integer offset.
    ''' </summary>
    Private Function GetLinePoint(ByVal iPointCount As Integer, ByVal iCurPoint As Integer) As Point
        Dim point As New Point(0, 0)
        point.Offset((Me.Width - 1) * iCurPoint / iPointCount, 0)
        Return point
    End Function
    ''' <summary>
    ''' With SetColorWhenSel on, data cells show color1 as Lab's background and header cells are
    ''' left alone; otherwise color1 is not used and the cell only repaints, so Paint can draw the
    ''' check mark from Selected.
    ''' </summary>
    Public Sub SetCellColor(ByVal color1 As System.Drawing.Color)
        If m_bSetColorWhenSel Then
            If IsRealCell Then
                Lab.BackColor = color1
            End If
        Else
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Only stores the array; the fills appear the next time the cell is painted.
    ''' </summary>
    Public Sub SetCellColor(ByVal clrs() As Color)
        m_clrCells = clrs
    End Sub

    ''' <summary>
    ''' Undoes SetCellColor by giving data cells a transparent Lab background in colour mode, or by
    ''' repainting otherwise.
    ''' </summary>
    Public Sub ResetLastColor()
        If m_bSetColorWhenSel Then
            If IsRealCell Then
                Lab.BackColor = Color.Transparent
            End If
        Else
            Invalidate()
        End If
    End Sub

    Private Function GetColLabWidth() As Integer
        ' Divides Lab's width, less 1, the gaps between columns and both margins, by the column
        ' count; for a Lab.Width of 100 and 3 columns, (100-1-8-4)/3 = 29.
        Return (Lab.Width - 1 - (m_iCols - 1) * m_iColSep - m_iMargin * 2) / m_iCols
    End Function
    Private Function GetColLabHeight() As Integer
        ' Lab's height less 1 and the top and bottom margins.
        Return Lab.Height - 1 - m_iMargin * 2
    End Function

    ''' <summary>
    ''' 添加个label
    ''' </summary>
    Public Sub AddLab()

        ' Sizes are computed once from the current Lab size and Cols, so set both before calling;
        ' each call adds another full set of labels inside Lab.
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
                ' Labels start m_iMargin from the top-left and step by label width plus gap: with
                ' a width of 29, a margin of 2 and a gap of 4, x = 2, 35 and 68.
                iLabelPtX += iLabelWith + iColSpe
            End If
            lbl = New Label()
            With lbl
                .AutoSize = False
                .Size = New Size(iLabelWith, iLabelHeight)
                .Location = New Point(iLabelPtX, iLabelPtY)
                .TextAlign = ContentAlignment.MiddleCenter
                ' Each sub-label forwards its events to the cell in the same way Lab does, so a
                ' click on any sub-column reaches the cell's handlers.
                AddHandler .DoubleClick, AddressOf FCCellLabDoubleClick
                AddHandler .Click, AddressOf FCCellLabClick
                AddHandler .MouseEnter, AddressOf FCCellLabMouseEnter
                AddHandler .MouseLeave, AddressOf FCCellLabMouseLeave
                AddHandler .MouseUp, AddressOf FCCellLabMouseUp
            End With
            Lab.Controls.Add(lbl)
        Next
    End Sub
    Public Sub SetColText(ByVal strTexts() As String)
        ' Pairs Lab's children with strTexts by index; a child that is not a Label, or an index
        ' past the end of strTexts, throws and is skipped, so that child keeps its text.
        For i As Integer = 0 To Lab.Controls.Count - 1
            Try
                Dim lbl As Label = CType(Lab.Controls(i), Label)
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
        Dim strText As String = String.Empty
        ' Text wider than Lab gets a tooltip showing the full text.
        If UICommon.CtrlFun.GetTextWidth(Lab.Text, Lab) > Lab.Width Then
            strText = Lab.Text
        End If
        ' With RightChar on, RightCharInfo is added on a new line, or used alone when the text
        ' fits.
        If m_bRightChar Then
            If Not String.IsNullOrEmpty(strText) Then
                strText &= vbCrLf & Me.m_strRightCharInfo
            Else
                strText = Me.m_strRightCharInfo
            End If

        End If
        ' Nothing is set when both parts are empty, so any tooltip already on Lab stays.
        If Not String.IsNullOrEmpty(strText) Then
            SetToolTips(strText)
        End If
        Me.OnMouseEnter(e)
    End Sub
    Private Sub FCCellLabMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.OnMouseLeave(e)
    End Sub
    Private Sub FCCellLabMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.OnMouseUp(e)
    End Sub
    Private Sub FCCellLabMoustMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.OnMouseMove(e)
    End Sub

    ''' <summary>
    ''' Returns DBNull.Value both when no table is set and when the field is missing, so callers can
    ''' test the result the same way as a database null.
    ''' </summary>
    Public Function GetHashData(ByVal strField As String) As Object
        If Me.m_pHashData IsNot Nothing Then
            If Me.m_pHashData.ContainsKey(strField) Then
                Return Me.m_pHashData(strField)
            Else
                Return DBNull.Value
            End If
        Else
            Return DBNull.Value
        End If
    End Function


    Public Sub SetToolTips(ByVal strText As String)
        ' Data cells use the shared tooltip that has the icon and title; header cells use the
        ' plain one.
        If IsRealCell Then
            m_pRoomToolTip.SetToolTip(Lab, strText)
        Else
            m_pToolTip.SetToolTip(Lab, strText)
        End If
    End Sub
    Public Sub SetFontStrike()
        ' Builds a bold, underlined copy of the font captured at construction, so repeated calls
        ' do not stack styles.
        Me.Font = New Font(m_fOriFont, FontStyle.Bold Or FontStyle.Underline)
    End Sub

    Public Property IsFlash() As Boolean
        Get
            Return m_bIsFlash
        End Get
        Set(ByVal value As Boolean)
            ' Refresh repaints immediately, so each toggle is visible even while Flash keeps the
            ' thread busy.
            m_bIsFlash = value
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Each count shows the white border for 100 ms and then the black one for 100 ms, so the
    ''' calling thread is held for iCount × 200 ms; zero or negative counts do nothing.
    ''' </summary>
    Public Sub Flash(ByVal iCount As Integer)
        For i As Integer = 1 To iCount
            IsFlash = True
            Threading.Thread.Sleep(100)
            IsFlash = False
            Threading.Thread.Sleep(100)
        Next
    End Sub
End Class
