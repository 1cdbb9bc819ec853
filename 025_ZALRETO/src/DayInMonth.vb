''' <summary>
''' Holds one calendar day: its date, a holiday flag, a DayState display state and a rectangle. The
''' parameterless constructor keeps the date as the moment the object was created, with the state
''' Normal and the holiday flag False. The other constructor sets only the date and the holiday
''' flag. The Holiday value in DayState is separate from IsHoliday, and nothing here keeps the two
''' in step.
''' </summary>
Public Class DayInMonth
    Private m_currentDate As Date = Date.Now
    Private m_isHoliday As Boolean = False
    Private m_state As DayState = DayState.Normal
    Private m_rec As Rectangle
    Public Sub New()

    End Sub
    Public Sub New(ByVal dateT As Date, ByVal bHoliday As Boolean)
        m_currentDate = dateT
        m_isHoliday = bHoliday
    End Sub

    Public Property CurrentDate() As Date
        Get
            Return m_currentDate
        End Get
        Set(ByVal value As Date)
            m_currentDate = value
        End Set
    End Property
    Public Property IsHoliday() As Boolean
        Get
            Return m_isHoliday
        End Get
        Set(ByVal value As Boolean)
            m_isHoliday = value
        End Set
    End Property

    Public Property State() As DayState
        Get
            Return m_state
        End Get
        Set(ByVal value As DayState)
            m_state = value
        End Set
    End Property
    Public Property Rec() As Rectangle
        Get
            Return m_rec
        End Get
        Set(ByVal value As Rectangle)
            m_rec = value
        End Set
    End Property
    Enum DayState
        Normal = 0
        Selected = 1
        Focus = 2
        Holiday = 3
    End Enum
End Class
