''' <summary>
''' A dialog for one control's query items: it lists, reorders, renames and shows or hides rows of a
''' style DataSet. The caller sets DSStyle and CtlID before the form loads. On load, rows of the
''' first table whose COMBOID equals CtlID fill chkCXXM in CXXH order; each item's text comes from
''' CXZWM, its check from SFXS, and its Tag keeps CXZDM. The buttons change the list and then call
''' SetBtnStau to refresh which buttons are enabled. OK writes each item's position, text and check
''' state back to its matching row through ModifyDesDS.
''' </summary>
Public Class Frm设置查询项
    Inherits FCBaseForm
    ''' <summary>
    ''' Filled in on load and written back on OK; the OK path passes this same DataSet object to
    ''' ModifyDesDS.
    ''' </summary>
    Private m_dsStyle As DataSet
    ''' <summary>
    ''' Used as the COMBOID filter both when loading and when writing back, so it must be set before
    ''' Load runs.
    ''' </summary>
    Private m_strCtlID As String
#Region "Public Property"
    Public WriteOnly Property DSStyle() As DataSet
        Set(ByVal value As DataSet)
            m_dsStyle = value
        End Set
    End Property

    Public WriteOnly Property CtlID() As String
        Set(ByVal value As String)
            m_strCtlID = value
        End Set
    End Property


#End Region
#Region "Private Function"
    Private Sub SetListFromStyle(ByRef ds As DataSet)
        Dim iRowCount As Integer

        ' iRowCount works as a flag: any nonzero Integer converts to True in the If below, so a
        ' Nothing DataSet or one with no tables leaves the list unchanged.
        If Not ds Is Nothing AndAlso ds.Tables.Count <> 0 Then
            iRowCount = 0
        Else : iRowCount = 1
        End If

        If iRowCount Then
            Exit Sub
        End If

        With Me.chkCXXM
            '从数据集中提取
            .Items.Clear()
            .BeginUpdate()

            Dim strFilter As String
            Dim strSort As String
            strFilter = String.Format("COMBOID='{0}'", Me.m_strCtlID)
            strSort = "CXXH asc"
            ' Sorting by CXXH ascending makes the list show the stored sequence, which
            ' ModifyDGStyle later rewrites from list positions.
            Dim MyRows() As Data.DataRow = ds.Tables(0).Select(strFilter, strSort)
            If Not MyRows Is Nothing AndAlso MyRows.Length > 0 Then
                Dim myrow As Data.DataRow
                Dim lstItem As FCCheckListItem
                Dim objValue() As Object
                For Each myrow In MyRows
                    lstItem = New FCCheckListItem
                    lstItem.Text = CStr(myrow("CXZWM"))
                    ' Only an SFXS value of exactly 1 gives a checked item; any other value leaves
                    ' it unchecked.
                    lstItem.Checked = (DalteTia.CommonFun.Obj2Number(myrow("SFXS")) = 1)
                    ReDim objValue(0)
                    ' CXZDM is kept as element 0 of the Tag array; ModifyDGStyle reads it back to
                    ' find this item's row again.
                    objValue(0) = myrow("CXZDM")
                    lstItem.Tag = objValue
                    .AddItems(lstItem)
                Next
            End If
            .EndUpdate()
            If .Items.Count > 0 Then
                ' Selecting the first item raises SelectedIndexChanged, which sets up the buttons
                ' and the text box for it.
                .SelectedIndex = 0
            End If
        End With
    End Sub
    Private Sub ShowItem(ByVal bShow As Boolean)
        If Me.chkCXXM.SelectedItems Is Nothing Then
            Exit Sub
        End If

        Dim intIndex As Integer
        Dim lstItem As FCCheckListItem
        ' Every selected item is changed, not just the current one, so Select All followed by Show
        ' or Hide affects the whole list.
        For Each intIndex In Me.chkCXXM.SelectedIndices
            Me.chkCXXM.SetItemChecked(intIndex, bShow)
        Next

    End Sub
    Private Sub ShowItemInfo()
        Dim intSelIndex As Integer
        intSelIndex = Me.chkCXXM.SelectedIndex
        If intSelIndex < 0 Then
            Exit Sub
        End If
        Dim lstItem As FCCheckListItem
        lstItem = Me.chkCXXM.GetItem(intSelIndex)
        Me.txtCXXM.Text = lstItem.Text
    End Sub
    Private Sub SetBtnStau()
        Dim intSelIndex As Integer
        Dim intCount As Integer
        intSelIndex = Me.chkCXXM.SelectedIndex
        intCount = Me.chkCXXM.Items.Count
        Dim iRowCount As Integer
        ' With 5 items, index 0 gives "01" (Up off, Down on), index 4 gives "10", and index 2
        ' gives "11". With a single item, index 0 matches the first branch, so Down stays enabled.
        If intSelIndex >= 0 AndAlso intSelIndex < intCount Then
            iRowCount = 0
        Else : iRowCount = 1
        End If

        If iRowCount Then
            Exit Sub
        End If

        Dim lstItem As FCCheckListItem
        lstItem = Me.chkCXXM.GetItem(intSelIndex)
        If intSelIndex = 0 Then
            Me.SetEnable1("01")
        ElseIf intSelIndex = intCount - 1 Then
            Me.SetEnable1("10")
        Else
            Me.SetEnable1("11")
        End If

        ' A checked item can only be hidden and an unchecked one only shown, so exactly one of
        ' btnShow and btnHide is enabled.
        If lstItem.Checked Then
            Me.SetEnable2("01")
        Else
            Me.SetEnable2("10")
        End If
    End Sub
    Private Sub Modify()
        Dim intSelIndex As Integer
        intSelIndex = Me.chkCXXM.SelectedIndex
        If intSelIndex < 0 Then
            Exit Sub
        End If
        Dim lstItem As FCCheckListItem
        lstItem = Me.chkCXXM.GetItem(intSelIndex)
        lstItem.Text = Me.txtCXXM.Text
        Me.chkCXXM.SetItem(intSelIndex, lstItem)
        ' Moving to the next item lets the user rename items one after another by typing and
        ' pressing Enter.
        Me.chkCXXM.SelectNextItem(FCCheckList.移动方向.下移)
        Me.txtCXXM.SelectAll()
    End Sub
    ''' <summary>
    ''' The first character drives btnUp and the second drives btnDown, so strStau needs at least
    ''' two characters.
    ''' </summary>
    Private Sub SetEnable1(ByVal strStau As String)
        Dim cArr() As Char
        cArr = strStau.ToCharArray()
        Me.btnUp.Enabled = DalteTia.CommonFun.GetBoolean(cArr(0))
        Me.btnDown.Enabled = DalteTia.CommonFun.GetBoolean(cArr(1))
    End Sub
    Private Sub SetEnable2(ByVal strStau As String)
        Dim cArr() As Char
        cArr = strStau.ToCharArray()
        Me.btnShow.Enabled = DalteTia.CommonFun.GetBoolean(cArr(0))
        Me.btnHide.Enabled = DalteTia.CommonFun.GetBoolean(cArr(1))
    End Sub

    Private Sub ModifyDGStyle(ByRef ds As DataSet)
        Dim iRowCount As Integer

        If Not ds Is Nothing AndAlso ds.Tables.Count <> 0 Then
            iRowCount = 0
        Else : iRowCount = 1
        End If

        If iRowCount Then
            Exit Sub
        End If

        Dim i As Integer
        Dim j As Integer
        Dim objValue() As Object
        Dim lstItem As FCCheckListItem
        Dim strText As String
        ' The loop index i becomes the new CXXH, so the list's current order is stored as a
        ' 0-based sequence.
        For i = 0 To Me.chkCXXM.Items.Count - 1
            lstItem = Me.chkCXXM.GetItem(i)
            objValue = lstItem.Tag
            Dim strFilter As String
            strFilter = String.Format("COMBOID='{0}' and CXZDM='{1}'", Me.m_strCtlID, objValue(0).ToString)
            strText = lstItem.Text
            If lstItem.Checked Then
                j = 1
            Else : j = 0
            End If

            Dim objArrValue() As Object
            ' These values pair by position with the field names below: i goes to CXXH, the text
            ' to CXZWM, and the 1 or 0 check flag to SFXS.
            objArrValue = New Object() {i, strText, j}
            Dim strArrFiled() As String
            ReDim strArrFiled(2)
            strArrFiled(0) = "CXXH"
            strArrFiled(1) = "CXZWM"
            strArrFiled(2) = "SFXS"
            DalteTia.clsDataSource.ModifyDesDS(ds.Tables(0), strFilter, strArrFiled, objArrValue, True)
        Next
    End Sub
    Private Sub ModifyStyle()
        Me.ModifyDGStyle(Me.m_dsStyle)
    End Sub
#End Region
#Region "事件过程"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Me.chkCXXM.MoveItems(FCCheckList.移动方向.上移)
        Me.SetBtnStau()
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Me.chkCXXM.MoveItems(FCCheckList.移动方向.下移)
        Me.SetBtnStau()
    End Sub
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        Me.ShowItem(True)
        Me.SetBtnStau()
    End Sub
    Private Sub chkCXXM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCXXM.SelectedIndexChanged
        Me.SetBtnStau()
        Me.ShowItemInfo()
    End Sub
    Private Sub btnHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHide.Click
        Me.ShowItem(False)
        Me.SetBtnStau()
    End Sub
    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        Me.Modify()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.ModifyStyle()
    End Sub

    Private Sub Frm设置显示项_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetListFromStyle(Me.m_dsStyle)
    End Sub
#End Region

    ''' <summary>
    ''' This changes only the selection, not the check marks.
    ''' </summary>
    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        If Me.chkSelAll.Checked Then
            Me.chkCXXM.SelectAll()
        Else : Me.chkCXXM.UnSelectAll()
        End If
    End Sub

    Private Sub txtCXXM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCXXM.KeyDown
        ' Enter commits the typed name the same way btnModify does.
        If e.KeyCode = Keys.Enter Then
            Me.Modify()
        End If
    End Sub
End Class
