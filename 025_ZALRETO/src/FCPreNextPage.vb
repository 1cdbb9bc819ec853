''' <summary>
''' 输出上一页、下一页
''' </summary>
Public Class FCPreNextPage

    ''' <summary>
    ''' Handler run when the previous label is clicked; it is a plain delegate rather than an event,
    ''' so each assignment replaces the earlier handler and Nothing disables the click.
    ''' </summary>
    Public Property PreEvent() As EventHandler
        Get
            Return Me.m_pPreEvent
        End Get
        Set(ByVal value As EventHandler)
            Me.m_pPreEvent = value
        End Set
    End Property
    Private m_pPreEvent As EventHandler

    Public Property NextEvent() As EventHandler
        Get
            Return Me.m_pNextEvent
        End Get
        Set(ByVal value As EventHandler)
            Me.m_pNextEvent = value
        End Set
    End Property
    Private m_pNextEvent As EventHandler

    ''' <summary>
    ''' Visibility and enabled state live only on the labels themselves; these properties keep no
    ''' copy, so the getter reads back the label's own value.
    ''' </summary>
    Public Property PreVisible() As Boolean
        Get
            Return labPre.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.labPre.Visible = value
        End Set
    End Property

    Public Property NextVisible() As Boolean
        Get
            Return labNext.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.labNext.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' A disabled label raises no Click, so turning this off also stops PreEvent from firing.
    ''' </summary>
    Public Property PreEnabled() As Boolean
        Get
            Return Me.labPre.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.labPre.Enabled = value
        End Set
    End Property

    Public Property NextEnabled() As Boolean
        Get
            Return Me.labNext.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.labNext.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' There is no range check: SetPageInfo(3, 10) shows 第3/10页 whatever values are passed.
    ''' </summary>
    Public Sub SetPageInfo(ByVal iCurPage As Integer, ByVal iTotalPage As Integer)
        Me.labPage.Text = String.Format("第{0}/{1}页", iCurPage, iTotalPage)
    End Sub
    Public Sub SetEmptyPageInfo()
        Me.labPage.Text = "无图片信息!"
    End Sub
    Private Sub labNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labNext.Click
        ' The label, not this control, is passed on as sender; with no handler assigned the click
        ' is ignored.
        If Not Me.m_pNextEvent Is Nothing Then Me.m_pNextEvent(sender, e)
    End Sub

    Private Sub labPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labPre.Click
        If Not Me.m_pPreEvent Is Nothing Then Me.m_pPreEvent(sender, e)

    End Sub
End Class
