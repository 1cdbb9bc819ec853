''' <summary>
''' A pager control with first, previous, next and last buttons and a page drop-down. Inital stores
''' the page count, fills the drop-down and resets to page 1 without raising PageSearchEvent. Each
''' button or drop-down commit changes m_iPageNum and then calls GotoPage. GotoPage updates which
''' controls are enabled, syncs the drop-down text and invokes PageSearchEvent. The handler is given
''' no sender and reads CurPageNum to find the requested page.
''' </summary>
Public Class FCPageControl
    Private m_iPageCount As Integer
    Private m_iPageNum As Integer
    Private m_pPageSearchEvent As EventHandler
    Public Property PageCount() As Integer
        Get
            Return m_iPageCount
        End Get
        Set(ByVal value As Integer)
            m_iPageCount = value
        End Set
    End Property
    Public ReadOnly Property CurPageNum() As Integer
        Get
            Return m_iPageNum
        End Get
    End Property
    Public Property PageSearchEvent() As EventHandler
        Get
            Return m_pPageSearchEvent
        End Get
        Set(ByVal value As EventHandler)
            m_pPageSearchEvent = value
        End Set
    End Property
    ''' <summary>
    ''' Each of the five characters is converted by GetBoolean into one Enabled value. The positions
    ''' map, in order, to first, previous, next, last and the page drop-down.
    ''' </summary>
    Private Sub SetBtnEnable(ByVal strStau As String)
        Dim sStaus() As Char = strStau.ToCharArray
        Me.btnFirst.Enabled = DalteTia.CommonFun.GetBoolean(sStaus(0))
        Me.btnPre.Enabled = DalteTia.CommonFun.GetBoolean(sStaus(1))
        Me.btnNext.Enabled = DalteTia.CommonFun.GetBoolean(sStaus(2))
        Me.btnLast.Enabled = DalteTia.CommonFun.GetBoolean(sStaus(3))
        Me.cboPageNum.Enabled = DalteTia.CommonFun.GetBoolean(sStaus(4))
    End Sub
    ''' <summary>
    ''' Fills the drop-down with 1 to iPageCount and returns to page 1 without raising
    ''' PageSearchEvent. One page or none disables every control.
    ''' </summary>
    Public Sub Inital(ByVal iPageCount As Integer)
        m_iPageCount = iPageCount
        With cboPageNum
            .Items.Clear()
            .BeginUpdate()
            For i As Integer = 1 To m_iPageCount
                .Items.Add(i.ToString)
            Next
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
            .EndUpdate()
        End With
        Me.lblPageCount.Text = String.Format("/{0}页", m_iPageCount)
        If m_iPageCount <= 1 Then
            SetBtnEnable("00000")
        Else
            SetBtnEnable("00111")
        End If
        m_iPageNum = 1
    End Sub
    Private Sub GotoPage()
        ' Page 1 is tested before the last page. With 5 pages, page 1 gets "00111", page 5 gets
        ' "11001", and pages 2 to 4 get "11111".
        Select Case m_iPageNum
            Case 1
                SetBtnEnable("00111")
            Case m_iPageCount
                SetBtnEnable("11001")
            Case Else
                SetBtnEnable("11111")
        End Select
        ' Updates the drop-down only when it differs, so button navigation keeps the shown page in
        ' step with m_iPageNum.
        If Me.cboPageNum.Text <> m_iPageNum Then
            Me.cboPageNum.Text = m_iPageNum
        End If
        If Not m_pPageSearchEvent Is Nothing Then
            ' The sender is Nothing, so subscribers must read CurPageNum rather than inspect the
            ' sender.
            m_pPageSearchEvent.Invoke(Nothing, EventArgs.Empty)
        End If
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        m_iPageNum = 1
        Me.GotoPage()
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' There is no range check here; this relies on the enable patterns set by GotoPage to keep
        ' the page between 1 and PageCount.
        m_iPageNum += 1
        Me.GotoPage()
    End Sub

    Private Sub btnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPre.Click
        m_iPageNum -= 1
        Me.GotoPage()
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        m_iPageNum = m_iPageCount
        Me.GotoPage()
    End Sub

    Private Sub cboPageNum_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPageNum.SelectionChangeCommitted
        ' The committed text is one of the page-number strings added by Inital, and it is
        ' converted back to an integer page number.
        m_iPageNum = CInt(Me.cboPageNum.Text)
        Me.GotoPage()
    End Sub
End Class
