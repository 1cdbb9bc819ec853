''' <summary>
''' Holds one FCCheckList entry: Text is what the list shows, Checked is kept in step with its box
''' by FCCheckList, and Tag is an arbitrary object that FCCheckList never reads.
''' </summary>
Public Class FCCheckListItem
    Private m_strText As String
    Private m_objTag As Object
    Private m_bCheck As Boolean
    Public Property Text() As String
        Get
            Return Me.m_strText
        End Get
        Set(ByVal Value As String)
            Me.m_strText = Value
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return Me.m_objTag
        End Get
        Set(ByVal Value As Object)
            Me.m_objTag = Value
        End Set
    End Property
    Public Property [Checked]() As Boolean
        Get
            Return Me.m_bCheck
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bCheck = Value
        End Set
    End Property
End Class
