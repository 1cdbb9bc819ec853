''' <summary>
''' Month calendar painted by hand, on which the user marks holidays. SetToday first copies the
''' shown month's entries from m_Holidays into m_CompareHolidays. PrePareDays then builds allDays,
''' one cell per day laid out from DayRec. OnPaint draws only once allDays holds at least 28 days.
''' Double-clicking a cell, or using the weekend and clear buttons, changes both the cells'
''' IsHoliday flags and m_Holidays, so m_Holidays must be assigned through Holodays before those
''' actions.
''' </summary>
Public Class CalendarControl
    Private m_currentDate As DateTime
    Private m_selectedDate As DateTime       '''设置或获取选中的某一天
    Private m_currentMonth As Integer        '''设置或获取当前月份
    Private m_months As String() = New String() {"一月", "二月", "三月", "四月", "五月", "六月", "七月", "八月", "九月", "十月", "十一月", "十二月"}
    Private m_weeks As String() = New String() {"日", "一", "二", "三", "四", "五", "六"}
    Private WeekRec As Rectangle
    Private DayRec As Rectangle
    Private HeaderRec As Rectangle
    Private LegendRec As Rectangle
    ''' <summary>
    ''' Weekday number of the month's first day (0 for Sunday); it is the column of the first cell.
    ''' </summary>
    Private iStrart As Integer = -1
    ''' <summary>
    ''' One entry per day of the shown month; index 0 is the 1st. Each entry carries its cell
    ''' rectangle and holiday flag.
    ''' </summary>
    Private allDays As DayInMonth()
    ''' <summary>
    ''' Side in pixels of each day cell, also used as the width of each weekday column and legend
    ''' swatch.
    ''' </summary>
    Private iPad As Integer = 43  '小格子的宽:iPad 宽,高
    ''' <summary>
    ''' Index into allDays of the last double-clicked day, painted yellow; -1 means none.
    ''' </summary>
    Private m_selectedIndex As Integer = -1
    Private m_oldSelectedIndex As Integer = -1
    Private m_mouseLocation As Point
    Private m_Holidays As List(Of Date)        '''用于记录节假日
    Private m_CompareHolidays As List(Of Date)  ''''私有变量,用于获取时比较节假日的集合,只是节假日的集合,正常上班日不在其中.

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Sub BeginLoad()
        iniRecs()

    End Sub

    Public Property Holodays() As List(Of Date)
        Get
            Return Me.m_Holidays
        End Get
        Set(value As List(Of Date))
            Me.m_Holidays = value
        End Set
    End Property
    '''设置特定时间段内的双休日
    Public Function SetWeekendsBetweenDays(ByVal dateStart As Date, ByVal dateStop As Date) As List(Of Date)
        ' Returns Nothing unless the start is strictly earlier, comparing full date and time.
        If dateStart.CompareTo(dateStop) >= 0 Then Return Nothing
        Dim listWeeked As New List(Of Date)
        Dim dateSat As Date = dateStart.Date    ''星期六
        Dim dateSun As Date = dateStart.Date    ''''星期天
        ' A Sunday start has no Saturday before it in range, so it is added alone and pairing
        ' begins with the next week's Sunday.
        If dateStart.DayOfWeek = DayOfWeek.Sunday Then
            listWeeked.Add(dateStart.Date)
            dateSun = dateStart.Date.AddDays(7)
        End If
        '开始是星期6
        While dateSat.DayOfWeek <> DayOfWeek.Saturday
            dateSat = dateSat.AddDays(1)
        End While
        While dateSun.DayOfWeek <> DayOfWeek.Sunday
            dateSun = dateSun.AddDays(1)
        End While

        ' Example: start on a Wednesday and stop on the Saturday ten days later. The pair at +3
        ' and +4 days is added, the next Sunday at +11 passes the stop, and the check below adds
        ' the stop Saturday, giving 3 dates.
        While dateSun.CompareTo(dateStop.Date) <= 0
            listWeeked.Add(dateSat)
            listWeeked.Add(dateSun)
            dateSat = dateSat.AddDays(7)
            dateSun = dateSun.AddDays(7)
        End While
        ' A stop Saturday is never reached by the pair loop because its Sunday falls after the
        ' stop.
        If dateStop.DayOfWeek = DayOfWeek.Saturday Then listWeeked.Add(dateStop.Date)
        Return listWeeked
    End Function
   ''' <summary>
   ''' 记录那些天是假日
   ''' </summary>
   ''' <remarks></remarks>
    Private Function GetHolidaysInCurrentMonth() As List(Of Date)
        ' The list is rebuilt on each call and kept in the field, because PrePareDays reads it to
        ' flag each cell.
        m_CompareHolidays = New List(Of Date)
        Dim dateFirstOfMonth As Date = GetFirstDayOfMonth(m_selectedDate)
        Dim dateLastOfMonth As Date = GetLastDayOfMonth(m_selectedDate)
        If Not m_Holidays Is Nothing Then
            Dim dateT As Date
            For i As Integer = 0 To m_Holidays.Count - 1
                dateT = m_Holidays(i)
                ' Both bounds are inclusive and fall at midnight, so entries are expected to be
                ' bare dates.
                If dateT.CompareTo(dateFirstOfMonth) >= 0 AndAlso dateT.CompareTo(dateLastOfMonth) <= 0 Then m_CompareHolidays.Add(dateT)
            Next
        End If
        Return m_CompareHolidays
    End Function
    '''删除某个月的假日安排
    Private Function DeleteHolidayOfMonth() As Boolean
        Dim dateFirstOfMonth As Date = GetFirstDayOfMonth(m_selectedDate)
        Dim dateLastOfMonth As Date = GetLastDayOfMonth(m_selectedDate)
        If Not m_Holidays Is Nothing Then
            Dim dateT As Date
            ' Walks backwards so removals do not shift the entries not yet visited.
            For i As Integer = m_Holidays.Count - 1 To 0 Step -1
                dateT = m_Holidays(i)
                If dateT.CompareTo(dateFirstOfMonth) >= 0 AndAlso dateT.CompareTo(dateLastOfMonth) <= 0 Then m_Holidays.Remove(dateT)
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' 添加当月的显示的假日, 修改了 m_Holides假日集合
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddHolidayOfMonth() As Boolean
        ' Callers ignore the result. It is meant to run after DeleteHolidayOfMonth, so the month's
        ' flagged days replace its old entries instead of being added twice.
        Dim IsChange As Boolean = allDays.Length >= 28
        If Not IsChange Then Return False
        For i As Integer = 0 To allDays.Length - 1
            If allDays(i).IsHoliday Then m_Holidays.Add(allDays(i).CurrentDate)
        Next

    End Function

    Private Sub AddADayToHoliday(ByVal dateT As Date)
        m_Holidays.Add(dateT)
    End Sub
    Private Sub DeleteADayFromHoliday(ByVal dateT As Date)
        ' List.Remove drops only the first equal entry.
        m_Holidays.Remove(dateT)
    End Sub
    '''准备个月的所有天数
    Private Function PrePareDays() As DayInMonth()
        Dim days As Integer = DateTime.DaysInMonth(m_selectedDate.Year, m_selectedDate.Month)
        Dim FirstDateT As Date = GetFirstDayOfMonth(m_selectedDate)
        iStrart = FirstDateT.DayOfWeek '第一天是周几
        ' The array is resized in place, so the field and the return value are the same array.
        ReDim allDays(days - 1)
        Dim startDate As Date = FirstDateT.Date
        Dim iPadX As Integer = DayRec.X
        Dim iPadY As Integer = DayRec.Y
        ' Example: a month starting on a Wednesday gives iStrart 3, so the 1st sits 3*43 = 129 px
        ' right of DayRec.X.
        iPadX += iStrart * iPad  '偏移一个整数天
        For iStart As Integer = 0 To days - 1
            ' A new row starts when the running column reaches a multiple of 7. In the Wednesday
            ' example the 5th gives 4+3 = 7 and moves to DayRec.X, 43 px lower. The <>0 test keeps
            ' a Sunday 1st on the first row.
            If (iStart + iStrart <> 0 AndAlso ((iStart + iStrart) Mod 7 = 0)) Then
                iPadX = DayRec.X
                iPadY += iPad
            End If
            Dim tRec As Rectangle = New Rectangle(iPadX, iPadY, iPad, iPad)
            allDays(iStart) = New DayInMonth(startDate.Date, False)
            allDays(iStart).Rec = tRec
            ' m_CompareHolidays must already be filled, which is why SetToday calls
            ' GetHolidaysInCurrentMonth first.
            If m_CompareHolidays.Count > 0 AndAlso m_CompareHolidays.Contains(startDate.Date) Then allDays(iStart).IsHoliday = True  '' 如果日期在假日集合中, 就把该天设置是假日
            startDate = startDate.AddDays(1)
            iPadX += iPad
        Next
        Return allDays
    End Function
    ''' <summary>
    '''  获取指定日期的那个月的第一天日期 
    ''' </summary>
    ''' <param name="dateT">指定的那个月</param>
    ''' <returns>指定某个月的第一天日期</returns>
    ''' <remarks></remarks>
    Private Function GetFirstDayOfMonth(ByVal dateT As Date) As Date
        '返回某个月的第一天
        Return Date.Parse(dateT.Year.ToString + "-" + dateT.Month.ToString + "-01")
    End Function
    ''' <summary>
    '''  获取指定日期的那个月的最后一天日期 
    ''' </summary>
    ''' <param name="dateT">指定的那个月</param>
    ''' <returns>指定某个月的最后一天日期</returns>
    ''' <remarks></remarks>
    Private Function GetLastDayOfMonth(ByVal dateT As Date) As Date
        '返回某个月的最后一天
        Dim days As Integer = DateTime.DaysInMonth(dateT.Year, dateT.Month)
        ' Rebuilds the date from text with the month's day count, so the result is midnight of the
        ' last day.
        Return Date.Parse(dateT.Year.ToString + "-" + dateT.Month.ToString + "-" + days.ToString)
    End Function

    ''' <summary>
    '''  正式设置日历到 当前月, 自动刷新日历
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetToday()
        m_currentMonth = m_selectedDate.Month
        ' The month is padded to two digits, so month 3 shows as 03.
        LblCurrent.Text = m_selectedDate.Year.ToString + "年" + (m_currentMonth).ToString("00") + "月"
        GetHolidaysInCurrentMonth()
        allDays = PrePareDays()
    End Sub
#Region "每月假日时"
    ''' <summary>
    ''' BtnFormer按钮控件的单击事件, 显示前一个月的月历表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnFormer_Click(sender As System.Object, e As System.EventArgs) Handles BtnFormer.Click     ''显示前一个月
        ' AddMonths clamps the day to the target month's length, so a 31st becomes the last day of
        ' a shorter month.
        m_selectedDate = m_selectedDate.AddMonths(-1)
        SetToday()
        Me.Invalidate(HeaderRec)
        Me.Invalidate(DayRec)
    End Sub
    ''' <summary>
    '''  BtnLater按钮控件的单击事件, 显示下一个月的月历表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnLater_Click(sender As System.Object, e As System.EventArgs) Handles BtnLater.Click   ''显示下一个月份
        m_selectedDate = m_selectedDate.AddMonths(1)
        SetToday()
        ' Only the header and day areas are redrawn; the weekday row and legend do not change
        ' between months.
        Me.Invalidate(HeaderRec)
        Me.Invalidate(DayRec)
    End Sub
    Private Sub BtnWeekend_Click(sender As System.Object, e As System.EventArgs) Handles BtnWeekend.Click     '设置周末 时
        If (allDays.Length < 28) Then Exit Sub
        For i As Integer = 0 To allDays.Length - 1
            ' Saturdays and Sundays are flagged on top of any weekday holidays already marked;
            ' existing flags are not cleared.
            If allDays(i).CurrentDate.DayOfWeek = DayOfWeek.Saturday OrElse allDays(i).CurrentDate.DayOfWeek = DayOfWeek.Sunday Then allDays(i).IsHoliday = True
        Next
        ' The month's old entries are removed before the flagged days are added, so m_Holidays
        ' keeps no duplicates for this month.
        DeleteHolidayOfMonth()
        AddHolidayOfMonth()
        Me.Invalidate(DayRec)
    End Sub
    Private Sub BtnClear_Click(sender As System.Object, e As System.EventArgs) Handles BtnClear.Click    '清除本月的 所有假日
        If (allDays.Length < 28) Then Exit Sub
        For i As Integer = 0 To allDays.Length - 1
            allDays(i).IsHoliday = False
        Next
        ' Cells and stored entries are both cleared, so they stay consistent for this month.
        DeleteHolidayOfMonth()
        Me.Invalidate(DayRec)
    End Sub
    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        If (allDays.Length < 28) Then Exit Sub
    End Sub
#End Region

    ''' <summary>
    ''' 是否日历的日期数组格式是否正确 (要求有28-32,个常量)且 手动画出日历的 框架和内容
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Nothing is drawn until SetToday has built a full month.
        If Not allDays Is Nothing AndAlso allDays.Length >= 28 Then
            PaintBorder(e.Graphics)
            PaintWeek(e.Graphics)
            PaintDays(e.Graphics)
            PaintLegend(e.Graphics)

        End If


    End Sub
    Private Sub PaintBorder(ByVal e As Graphics)
        Dim pen2Border As Pen = New Pen(Color.Black, 1)
        Dim rec As Rectangle = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        e.DrawRectangle(pen2Border, rec)
        pen2Border.Dispose()
    End Sub

    Private Sub PaintWeek(ByVal e As Graphics)
        Dim penNull As Pen = New Pen(Color.Black, 1)
        Dim strFmt As StringFormat = New StringFormat()
        Dim brushBK As Brush = New SolidBrush(Color.Red)
        Dim brushT As Brush = New SolidBrush(Color.Blue)
        Dim iPadW As Integer = iPad
        Dim iPadH As Integer = 14
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.Alignment = StringAlignment.Center
        Dim recText As Rectangle
        For i As Integer = 0 To 6
            ' Seven columns of iPad width start at WeekRec.X, matching the day cells' columns
            ' because m_weeks starts at Sunday like DayOfWeek.
            recText.X = WeekRec.X + iPadW * i
            recText.Y = WeekRec.Y
            recText.Width = iPadW
            recText.Height = iPadH
            e.DrawString(m_weeks(i), Me.Font, brushT, recText, strFmt)
        Next
        ' The rule sits one pixel below the 14-pixel weekday text row.
        e.DrawLine(penNull, WeekRec.X, WeekRec.Y + iPadH + 1, WeekRec.X + WeekRec.Width, WeekRec.Y + iPadH + 1)
        brushBK.Dispose()
        brushT.Dispose()
        penNull.Dispose()
        strFmt.Dispose()
    End Sub
    ''' 绘制说明
    Private Sub PaintLegend(ByVal e As Graphics)
        Dim brushWeekDay As Brush = New SolidBrush(Color.White)
        Dim brushHoliday As Brush = New SolidBrush(Color.Red)
        Dim brushText As Brush
        Dim penNull As Pen = New Pen(Color.Black, 1)
        brushText = New SolidBrush(Color.Black)
        Dim strFmt As StringFormat = New StringFormat()
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.Alignment = StringAlignment.Center

        Dim rec As Rectangle = New Rectangle(LegendRec.X + 1, LegendRec.Y, iPad, LegendRec.Height)
        ' A divider is drawn 5 px above the legend, and the two swatches sit side by side, each
        ' iPad wide.
        e.DrawLine(penNull, LegendRec.X, LegendRec.Y - 5, LegendRec.X + LegendRec.Width, LegendRec.Y - 5)
        e.DrawRectangle(penNull, rec)
        e.FillRectangle(brushHoliday, rec)
        e.DrawString("假日", Me.Font, brushText, rec, strFmt)

        rec = New Rectangle(LegendRec.X + iPad + 2, LegendRec.Y, iPad, LegendRec.Height)

        e.DrawRectangle(penNull, rec)
        e.FillRectangle(brushWeekDay, rec)
        e.DrawString("工作", Me.Font, brushText, rec, strFmt)
        brushWeekDay.Dispose()
        brushHoliday.Dispose()
        brushText.Dispose()
        penNull.Dispose()
        strFmt.Dispose()
    End Sub

    Private Sub PaintDays(ByVal e As Graphics)
        Dim iUnselect As Integer = -1
        Dim brushBK As Brush = New SolidBrush(Color.White)
        Dim brushSelected As Brush = New SolidBrush(Color.Yellow)
        Dim brushT As Brush = New SolidBrush(Color.Purple)
        Dim brushWeekend As Brush = New SolidBrush(Color.Red)
        Dim pen2Border As Pen = New Pen(Color.Red, 2)

        Dim strFmt As StringFormat = New StringFormat()
        strFmt.LineAlignment = StringAlignment.Center
        strFmt.Alignment = StringAlignment.Center
        ' The day area is cleared first so that cells left over from the previous month's layout
        ' disappear.
        If Me.BackgroundImage Is Nothing Then e.FillRectangle(brushBK, DayRec) Else e.DrawImage(Me.BackgroundImage, DayRec)
        For i As Integer = 0 To allDays.Length - 1

            If m_selectedIndex = i Then e.FillRectangle(brushSelected, allDays(i).Rec)
            ' The holiday fill is drawn after the selection fill, so a selected holiday shows red,
            ' not yellow.
            If allDays(i).IsHoliday Then e.FillRectangle(brushWeekend, allDays(i).Rec)
            e.DrawString(allDays(i).CurrentDate.Day.ToString(), Me.Font, brushT, allDays(i).Rec, strFmt)

        Next
        brushBK.Dispose()
        brushSelected.Dispose()
        brushT.Dispose()
        brushWeekend.Dispose()
        pen2Border.Dispose()
        strFmt.Dispose()
    End Sub

    Protected Overrides Sub OnDoubleClick(e As System.EventArgs) '使每月 的日期可以选择
        MyBase.OnDoubleClick(e)
        If (allDays Is Nothing OrElse allDays.Length < 28) Then Exit Sub
        ' The click is hit-tested against each cell rectangle; a point in the day area outside any
        ' cell changes nothing but still repaints.
        If DayRec.Contains(m_mouseLocation) Then
            For i As Integer = 0 To allDays.Length - 1
                If (allDays(i).Rec.Contains(m_mouseLocation)) Then
                    m_selectedIndex = i
                    ' m_Holidays is updated from the old flag before the flag flips, keeping the
                    ' list and the cell in step.
                    If allDays(i).IsHoliday Then DeleteADayFromHoliday(allDays(i).CurrentDate) Else AddADayToHoliday(allDays(i).CurrentDate)
                    allDays(i).IsHoliday = Not allDays(i).IsHoliday
                End If
            Next
            Me.Invalidate(DayRec)
        End If
    End Sub

End Class
