' Lets the user choose which columns of a grid are shown, and set their order, header text, width
' and alignment. It works on rows of the first table of the DataSet given through DSStyle,
' filtered by the id given through CtlID. Both properties must be set before the form loads,
' because the Load handler fills the checked list chkCol from that table in BTXH order. Each list
' item keeps its BTZDM, BTKD and DQFS values in an Object array in its Tag, which the edit fields,
' Modify and ModifyDGStyle read and overwrite. OK writes every item back to its matching rows,
' using list position as BTXH and check state as SFXS.
Imports DalteTia.clsDataSource
Imports DalteTia.CommonFun

''' <summary>
''' 窗体:设置显示项
''' </summary>
Public Class Frm设置显示项

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Style data shared with the caller by reference; saving writes into its first table, so the
    ''' caller sees the changes in its own DataSet.
    ''' </summary>
    Private m_dsStyle As DataSet
    Public WriteOnly Property DSStyle() As DataSet
        Set(ByVal Value As DataSet)
            m_dsStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Id matched against the DGID column both when loading and when saving; only rows with this id
    ''' are listed or changed.
    ''' </summary>
    Private m_strCtlID As String
    Public WriteOnly Property CtlID() As String
        Set(ByVal value As String)
            m_strCtlID = value
        End Set
    End Property

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rebuilds chkCol from the rows whose DGID equals m_strCtlID, sorted by BTXH; an item is
    ''' checked when SFXS converts to 1, and its Tag holds BTZDM, BTKD, DQFS at indexes 0, 1, 2,
    ''' which ShowItemInfo, Modify and ModifyDGStyle depend on.
    ''' </summary>
    Private Sub SetListFromStyle(ByRef ds As DataSet)
        If Not (ds Is Nothing OrElse ds.Tables.Count = 0) Then
            With Me.chkCol
                .Items.Clear()
                .BeginUpdate()
                Dim strFilter As String
                Dim strSort As String
                Dim drColoums() As DataRow
                Dim drColoum As DataRow
                Dim chkLiColoum As FCCheckListItem
                Dim objTagInfo() As Object

                '首先获取所有符合条件的记录列1:用于显示列 2:用于保存列的宽度 3:列表对齐方式
                strFilter = String.Format("DGID='{0}'", m_strCtlID)

                strSort = "BTXH asc"
                drColoums = ds.Tables(0).Select(strFilter, strSort)
                If Not (drColoums Is Nothing OrElse drColoums.Length <= 0) Then
                    For Each drColoum In drColoums
                        chkLiColoum = New FCCheckListItem()
                        chkLiColoum.Text = CStr(drColoum("BTZWM"))
                        chkLiColoum.Checked = Obj2Number(drColoum("SFXS")) = 1
                        objTagInfo = New Object() {drColoum("BTZDM"), drColoum("BTKD"), drColoum("DQFS")}
                        chkLiColoum.Tag = objTagInfo
                        .AddItems(chkLiColoum) '将显示该项的列加入表格
                    Next
                End If

                ' EndUpdate pairs with BeginUpdate and runs even when no rows match the filter.
                .EndUpdate()

                ' Selecting the first item fills the edit fields and button states through the
                ' SelectedIndexChanged handler.
                If .Items.Count > 0 Then
                    .SelectedIndex = 0 '设置当前项目
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only the check state of the selected items changes here; nothing reaches the DataSet until
    ''' OK is pressed.
    ''' </summary>
    Private Sub ShowItem(ByVal bShow As Boolean)
        Dim index As Integer

        If Me.chkCol.SelectedItems Is Nothing Then
        Else
            For Each index In Me.chkCol.SelectedIndices
                Me.chkCol.SetItemChecked(index, bShow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The alignment value is used directly as the combo index, so a DQFS of 2 selects the third
    ''' entry.
    ''' </summary>
    Private Sub ShowItemInfo()
        Dim index As Integer

        index = Me.chkCol.SelectedIndex
        If index < 0 Then
        Else
            Dim liCol As FCCheckListItem = Me.chkCol.GetItem(index)
            Dim objInfo() As Object = liCol.Tag
            Me.txtHeadText.Text = liCol.Text '得到选中项的抬头文本
            Me.txtWidth.Text = objInfo(1).ToString '得到选中项的宽度
            Me.comboAlign.SelectedIndex = CInt(objInfo(2)) '得到选中项的对齐方式
        End If
    End Sub

    ''' <summary>
    ''' Enables Up/Down by position and Show/Hide by check state; with 5 items, index 0 gives 01
    ''' (only Down), index 4 gives 10 (only Up), index 2 gives 11, and a single item counts as
    ''' first, so only Down is enabled.
    ''' </summary>
    Private Sub SetBtnStau()
        Dim index As Integer = Me.chkCol.SelectedIndex
        Dim iCount As Integer = Me.chkCol.Items.Count
        If index < 0 OrElse index >= iCount Then
        Else
            Dim liCol As FCCheckListItem = Me.chkCol.GetItem(index)

            '上移下移按钮
            If index = 0 Then
                SetEnable1("01")
            ElseIf index = iCount - 1 Then
                SetEnable1("10")
            Else
                SetEnable1("11")
            End If

            '显示隐藏按钮
            If liCol.Checked Then
                SetEnable2("01")
            Else
                SetEnable2("10")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width is stored back as the raw text and only converted to a number when saving; moving the
    ''' selection down afterwards lets repeated Enter presses walk through the list.
    ''' </summary>
    Private Sub Modify()
        Dim index As Integer

        index = Me.chkCol.SelectedIndex
        If index < 0 Then
        Else
            Dim liCol As FCCheckListItem = Me.chkCol.GetItem(index)
            Dim objInfo() As Object = liCol.Tag
            liCol.Text = Me.txtHeadText.Text
            objInfo(1) = Me.txtWidth.Text '保存宽度
            objInfo(2) = Me.comboAlign.SelectedIndex '保存对齐方式
            liCol.Tag = objInfo
            Me.chkCol.SetItem(index, liCol) '修改
            Me.chkCol.SelectNextItem(FCCheckList.移动方向.下移) '自动选择下一项
            Me.txtHeadText.SelectAll()
        End If
    End Sub

    ''' <param name="strStau">切换升降设置按钮状态：两位1-可用 0-不能用 第一位-》上升 第二位-》降低</param>
    Private Sub SetEnable1(ByVal strStau As String)
        ' Each of the first two characters is passed to GetBoolean, so the string needs at least
        ' two characters.
        Dim ch() As Char = strStau.ToCharArray()
        Me.btnUp.Enabled = GetBoolean(ch(0))
        Me.btnDown.Enabled = GetBoolean(ch(1))
    End Sub

    ''' <param name="strStau">切换显示与隐藏按钮状态；两位1-可用 0-不能用 第一位-》显示 第二位-》隐藏</param>
    Private Sub SetEnable2(ByVal strStau As String)
        Dim ch() As Char = strStau.ToCharArray()
        Me.btnShow.Enabled = GetBoolean(ch(0))
        Me.btnHide.Enabled = GetBoolean(ch(1))
    End Sub

    ''' <summary>
    ''' For each item, targets rows with this DGID and the item's BTZDM and writes the values in
    ''' fieldNames order, so both arrays must stay aligned; the loop index becomes BTXH, so after
    ''' moving items the third item in the list is saved with BTXH 2.
    ''' </summary>
    Private Sub ModifyDGStyle(ByRef ds As DataSet)
        If Not (ds Is Nothing OrElse ds.Tables.Count = 0) Then
            Dim fieldNames() As String = {"BTXH", "BTZWM", "BTKD", "DQFS", "SFXS"}
            Dim liCol As FCCheckListItem
            Dim objTagInfo() As Object
            Dim strBTZDM As String
            Dim strBTZWM As String
            Dim btkd As Integer
            Dim dqfs As Integer
            Dim sfxs As Integer
            Dim strFilter As String
            Dim i As Integer
            For i = 0 To Me.chkCol.Items.Count - 1
                liCol = Me.chkCol.GetItem(i)
                objTagInfo = liCol.Tag
                strFilter = String.Format("DGID='{0}' and BTZDM='{1}'", m_strCtlID, objTagInfo(0).ToString)
                strBTZWM = liCol.Text
                btkd = Obj2Number(objTagInfo(1))
                dqfs = Obj2Number(objTagInfo(2))
                If liCol.Checked Then
                    sfxs = 1
                Else
                    sfxs = 0
                End If
                Dim values() As Object = {i, strBTZWM, btkd, dqfs, sfxs}
                ModifyDesDS(ds.Tables(0), strFilter, fieldNames, values, True)
            Next
        End If
    End Sub

    Private Sub ModifyStyle()
        ModifyDGStyle(m_dsStyle)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    '上移一项
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        ' Button states are recomputed because the selected item's position has changed.
        Me.chkCol.MoveItems(FCCheckList.移动方向.上移)
        SetBtnStau()
    End Sub

    '下移一项
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Me.chkCol.MoveItems(FCCheckList.移动方向.下移)
        SetBtnStau()
    End Sub

    '显示
    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click
        ShowItem(True)
        SetBtnStau()
    End Sub

    '选中项变化时,在下部设置信息
    Private Sub chkCol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCol.SelectedIndexChanged
        ' Both the buttons and the edit fields follow the newly selected item.
        SetBtnStau()
        ShowItemInfo()
    End Sub

    Private Sub btnHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHide.Click
        ShowItem(False)
        SetBtnStau()
    End Sub

    '将显示信息更改到当前项上
    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        Modify()
    End Sub

    '将显示信息更改到报表样式文件上
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The handler writes to the shared DataSet and does not close the form.
        ModifyStyle()
    End Sub

    Private Sub Frm设置显示项_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '显示所有列
        SetListFromStyle(m_dsStyle)
    End Sub

    ''' <summary>
    ''' Toggles the selection of all items, not their check state, so Show or Hide then applies to
    ''' the whole list.
    ''' </summary>
    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        If chkSelAll.Checked Then
            Me.chkCol.SelectAll()
        Else
            Me.chkCol.UnSelectAll()
        End If
    End Sub

    Private Sub txtHeadText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHeadText.KeyDown
        ' Enter saves the edits the same way the Modify button does.
        If e.KeyCode = Keys.Enter Then
            Modify()
        End If
    End Sub
End Class
