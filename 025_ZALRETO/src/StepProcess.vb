''' <summary>
''' Runs a wizard in a TabControl, showing only the current step's tab and setting the previous and
''' next controls from that step's StepPageInfo. Steps and tabs are matched by index, so the tab
''' order must follow the step order. m_iCurSelPage is the shared position, moved only through
''' GotoPage. GotoNext passes the current step's output on to the next step before moving forward.
''' GotoPre moves back without passing anything.
''' </summary>
Public Class StepProcess
    Private m_pStepPageInfos() As StepPageInfo
    Private m_iPageCount As Integer
    Private m_pTabPage As TabControl
    Private m_ctlPre As Control
    Private m_ctlNext As Control
    ''' <summary>
    ''' Holds every tab page taken at construction so RemoveAllPage can empty the control and a page
    ''' can be re-added by its step index.
    ''' </summary>
    Private m_aryAllPages As ArrayList = New ArrayList

    Private m_iCurSelPage As Integer = 0
    ''' <summary>
    ''' When True, GotoNext on the last step goes back to step 0 instead of returning False.
    ''' </summary>
    Private m_bReStart As Boolean = False

    Sub New(ByVal pStepPageInfos() As StepPageInfo, ByVal pTabPage As TabControl, ByVal ctlPre As Control, ByVal ctlNext As Control)
        m_pStepPageInfos = pStepPageInfos
        m_iPageCount = m_pStepPageInfos.Length
        m_pTabPage = pTabPage
        m_aryAllPages.AddRange(m_pTabPage.TabPages)
        m_ctlPre = ctlPre
        m_ctlNext = ctlNext
    End Sub

    ReadOnly Property CurSelPage() As Integer
        Get
            Return m_iCurSelPage
        End Get
    End Property

    ReadOnly Property PageCount() As Integer
        Get
            Return m_iPageCount
        End Get
    End Property

    Property ReStart() As Boolean
        Set(ByVal value As Boolean)
            m_bReStart = value
        End Set
        Get
            Return m_bReStart
        End Get
    End Property

    Private Sub PageSetting(ByVal iCurSelPage As Integer)
        Dim pageInfo As StepPageInfo = m_pStepPageInfos(iCurSelPage)
        CType(m_aryAllPages(iCurSelPage), TabPage).Text = pageInfo.PageName
        m_ctlPre.Visible = pageInfo.PreVisible
        m_ctlPre.Enabled = pageInfo.PreEnable
        m_ctlPre.Text = pageInfo.PreName

        m_ctlNext.Visible = pageInfo.NextVisible
        m_ctlNext.Enabled = pageInfo.NextEnable
        m_ctlNext.Text = pageInfo.NextName
    End Sub

    Private Sub RemoveAllPage()
        For i As Integer = m_pTabPage.TabCount - 1 To 0 Step -1
            m_pTabPage.TabPages.RemoveAt(i)
        Next
    End Sub

    ''' <summary>
    ''' A process-load step has its tab and buttons shown before OpenForm runs, and they stay even
    ''' if OpenForm returns False. Any other step runs OpenForm first, and the view changes only on
    ''' success.
    ''' </summary>
    Function ViewPage(ByVal iCurSelPage As Integer) As Boolean
        Dim pageInfo As StepPageInfo = m_pStepPageInfos(iCurSelPage)
        Dim pStepPageFun As IStepPageFun = pageInfo.StepPageFun
        If pStepPageFun.IsProcessLoad Then
            RemoveAllPage()
            m_pTabPage.TabPages.Add(m_aryAllPages(iCurSelPage))
            PageSetting(iCurSelPage)
            Return pStepPageFun.OpenForm(pageInfo.InputParams)
        Else
            If pStepPageFun.OpenForm(pageInfo.InputParams) Then
                RemoveAllPage()
                m_pTabPage.TabPages.Add(m_aryAllPages(iCurSelPage))
                PageSetting(iCurSelPage)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Function GotoNext() As Boolean
        Dim pageInfo As StepPageInfo = m_pStepPageInfos(m_iCurSelPage)
        ' Reading OutputParams calls the current step's FinishForm.
        Dim aryRes() As Object = pageInfo.OutputParams
        If aryRes Is Nothing Then
            ' Nothing from FinishForm means stay on this step; the result is only whether a later
            ' step exists.
            Return (m_iCurSelPage < m_iPageCount - 1)
        End If
        If m_iCurSelPage < m_iPageCount - 1 Then
            Dim aryTemp As New ArrayList
            ' Example: next InitalParams {a, b} and output {c} give next InputParams {a, b, c}.
            Dim arr As Object() = m_pStepPageInfos(m_iCurSelPage + 1).InitalParams
            If Not arr Is Nothing Then
                aryTemp.AddRange(arr)
            End If
            aryTemp.AddRange(aryRes)
            aryTemp.TrimToSize()
            ' If both arrays are empty the count is 0, and ReDim to -1 yields an empty array.
            ReDim aryRes(aryTemp.Count - 1)
            aryTemp.CopyTo(aryRes)

            m_pStepPageInfos(m_iCurSelPage + 1).InputParams = aryRes
            GotoPage(m_iCurSelPage + 1)
            ' True is returned whether or not GotoPage actually moved to the next step.
            Return True
        Else
            If m_bReStart Then
                GotoPage(0)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Moving back passes no data, so the earlier step reopens with the InputParams it last
    ''' received.
    ''' </summary>
    Function GotoPre() As Boolean
        If m_iCurSelPage <= 0 Then
            Return False
        End If
        GotoPage(m_iCurSelPage - 1)
        Return True
    End Function

    ''' <summary>
    ''' The index moves before the step opens, so a process-load step sees it; a step whose tab
    ''' is not shown puts it back.
    ''' </summary>
    Sub GotoPage(ByVal iPage As Integer)
        Dim iShownPage As Integer = m_iCurSelPage
        m_iCurSelPage = iPage
        If Not ViewPage(iPage) AndAlso Not m_pStepPageInfos(iPage).StepPageFun.IsProcessLoad Then
            m_iCurSelPage = iShownPage
        End If
    End Sub

    ''' <summary>
    ''' Delegates to the current step's CloseForm and returns its answer.
    ''' </summary>
    Function CloseProcess() As Boolean
        Dim pageInfo As StepPageInfo = m_pStepPageInfos(m_iCurSelPage)
        Return pageInfo.StepPageFun.CloseForm
    End Function
End Class
