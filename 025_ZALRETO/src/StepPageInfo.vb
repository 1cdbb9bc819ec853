''' <summary>
''' Describes one step of a tabbed wizard for StepProcess. It holds the step's tab title and the
''' caption, visibility and enabled state of the previous and next buttons, plus the IStepPageFun
''' object that opens, finishes and closes the step. InitalParams are fixed arguments for the step.
''' InputParams is what StepProcess passes to OpenForm. OutputParams is what it takes from the step
''' to feed the next one.
''' </summary>
Public Class StepPageInfo
    Private m_strPageName As String
    ''' <summary>
    ''' Both buttons default to visible and enabled with fixed captions whose &amp; marks P and N as
    ''' access keys.
    ''' </summary>
    Private m_strPreName As String = "上一步(&P)"
    Private m_bPreVisible As Boolean = True
    Private m_bPreEnable As Boolean = True
    Private m_strNextName As String = "下一步(&N)"
    Private m_bNextVisible As Boolean = True
    Private m_bNextEnable As Boolean = True
    ''' <summary>
    ''' Set only by the constructor; the read-only StepPageFun property exposes it.
    ''' </summary>
    Private m_pStepPageFun As IStepPageFun
    Private m_objsInital As Object()
    Private m_objsInput As Object()

    Public Sub New(ByVal strPageName As String, ByVal pStepPageFun As IStepPageFun)
        Me.m_pStepPageFun = pStepPageFun
        m_strPageName = strPageName
    End Sub


    Property PageName() As String
        Set(ByVal value As String)
            m_strPageName = value
        End Set
        Get
            Return m_strPageName
        End Get
    End Property

    Property PreName() As String
        Set(ByVal value As String)
            m_strPreName = value
        End Set
        Get
            Return m_strPreName
        End Get
    End Property

    Property PreVisible() As Boolean
        Set(ByVal value As Boolean)
            m_bPreVisible = value
        End Set
        Get
            Return m_bPreVisible
        End Get
    End Property

    Property PreEnable() As Boolean
        Set(ByVal value As Boolean)
            m_bPreEnable = value
        End Set
        Get
            Return m_bPreEnable
        End Get
    End Property

    Property NextName() As String
        Set(ByVal value As String)
            m_strNextName = value
        End Set
        Get
            Return m_strNextName
        End Get
    End Property

    Property NextVisible() As Boolean
        Set(ByVal value As Boolean)
            m_bNextVisible = value
        End Set
        Get
            Return m_bNextVisible
        End Get
    End Property

    Property NextEnable() As Boolean
        Set(ByVal value As Boolean)
            m_bNextEnable = value
        End Set
        Get
            Return m_bNextEnable
        End Get
    End Property

    ReadOnly Property StepPageFun() As IStepPageFun
        Get
            Return m_pStepPageFun
        End Get
    End Property

    Property InitalParams() As Object()
        Set(ByVal value As Object())
            m_objsInital = value
        End Set
        Get
            Return m_objsInital
        End Get
    End Property

    ''' <summary>
    ''' StepProcess sets this to the next step's InitalParams followed by the previous step's
    ''' output.
    ''' </summary>
    Property InputParams() As Object()
        Set(ByVal value As Object())
            m_objsInput = value
        End Set
        Get
            ' Until InputParams is set, the step receives its InitalParams unchanged.
            If m_objsInput Is Nothing Then
                Return m_objsInital
            Else
                Return m_objsInput
            End If
        End Get
    End Property

    ''' <summary>
    ''' Not cached: each read calls FinishForm again, so the step's finish logic runs once per read.
    ''' </summary>
    ReadOnly Property OutputParams() As Object()
        Get
            Return m_pStepPageFun.FinishForm
        End Get
    End Property
End Class
