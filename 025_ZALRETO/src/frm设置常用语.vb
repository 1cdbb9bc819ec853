' Dialog that edits an ordered, checkable list of text values kept in table 0 of a caller-supplied
' DataSet. The caller sets FrmName, TxtName, SetFile and dsSet before showing it, because Load
' reads the rows matching BDM and WBKM into chkCYY. The buttons add, delete, rename and reorder
' items in the list only. The OK button replaces the matching rows with the list's current
' contents and writes the whole DataSet to SetFile. On every close, including after OK, the
' DataSet is passed to CommonFun.ClearObj.
Imports System.ComponentModel
Imports DalteTia
Public Class frm设置常用语
    ''' <summary>
    ''' These hold the filter values and output path given through the write-only properties;
    ''' Beloaded and WriteSet read them without checking them.
    ''' </summary>
    Private m_strFrmName As String
    Private m_strTxtName As String
    Private m_strSetFile As String
    ''' <summary>
    ''' This holds a reference to the caller's DataSet, so rows deleted and added in WriteSet change
    ''' the caller's table directly.
    ''' </summary>
    Private m_dsSet As DataSet

#Region "父类方法"
    Public WriteOnly Property FrmName() As String
        Set(ByVal Value As String)
            m_strFrmName = Value
        End Set
    End Property
    Public WriteOnly Property TxtName() As String
        Set(ByVal Value As String)
            m_strTxtName = Value
        End Set
    End Property
    Public WriteOnly Property SetFile() As String
        Set(ByVal Value As String)
            m_strSetFile = Value
        End Set
    End Property
    Public WriteOnly Property dsSet() As DataSet
        Set(ByVal Value As DataSet)
            m_dsSet = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Fills chkCYY with the matching rows in ascending XSSX order; an item is checked only when
    ''' SFXS is the text "1". Any error is shown and not rethrown, which can leave the list partly
    ''' filled.
    ''' </summary>
    Private Sub Beloaded()
        Try
            Dim drFind() As DataRow
            Dim strFilter As String = "BDM='" + m_strFrmName + "' and WBKM='" + m_strTxtName + "'"
            drFind = m_dsSet.Tables(0).Select(strFilter, "XSSX asc")
            ' When no rows match, the list stays empty and the user starts from nothing.
            If Not (drFind Is Nothing OrElse drFind.Length <= 0) Then
                Dim dr As DataRow
                Dim lvItem As FCCheckListItem
                For Each dr In drFind
                    lvItem = New FCCheckListItem()
                    With dr
                        lvItem.Text = .Item("WBZ").ToString
                        lvItem.Checked = .Item("SFXS").ToString = "1"
                    End With
                    chkCYY.AddItems(lvItem)
                Next
            End If
        Catch ex As Exception
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces rows instead of merging: all rows for this BDM/WBKM pair are deleted first, then
    ''' one row is added per list item. That way deletions, renames and reordering all persist. For
    ''' example, three items are stored with XSSX 0, 1 and 2 in list order.
    ''' </summary>
    Private Sub WriteSet()
        Try
            Dim lvItem As FCCheckListItem
            Dim strFilter As String = "BDM='" + m_strFrmName + "' and WBKM='" + m_strTxtName + "'"
            clsDataSource.DeleteFilterRow(m_dsSet.Tables(0), strFilter, True)
            With m_dsSet.Tables(0)
                Dim dr As DataRow
                Dim i As Integer
                For i = 0 To chkCYY.Items.Count - 1
                    dr = .NewRow()
                    lvItem = chkCYY.GetItem(i)
                    With dr
                        .Item("BDM") = m_strFrmName
                        .Item("WBKM") = m_strTxtName
                        .Item("WBZ") = lvItem.Text
                        .Item("XSSX") = i
                        If lvItem.Checked Then
                            .Item("SFXS") = "1"
                        Else
                            .Item("SFXS") = "0"
                        End If
                    End With
                    .Rows.Add(dr)
                Next
            End With
            ' Commits the deletions and additions so that only current rows remain in the table.
            ' WriteSchema keeps the column definitions in the file next to the data.
            m_dsSet.AcceptChanges()
            FileLib.CreateDirectory(m_strSetFile)
            m_dsSet.WriteXml(m_strSetFile, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            ' A failed save is only reported; btn确定_Click still closes the dialog afterwards.
            MessageShow.ShowExceptionMsg(ex, 0)
        End Try

    End Sub

    ''' <summary>
    ''' An empty answer, which InputBox also returns on Cancel, only shows a warning. A new item is
    ''' added checked, at the end of the list, and it is saved only when OK runs WriteSet.
    ''' </summary>
    Private Sub AddNew()
        Dim strValue As String

        strValue = InputBox("请输入新的常用语:", "请输入")
        If strValue = String.Empty Then
            MessageShow.ShowMsg("常用语不能为空!", MessageShow.MsgStyle.Warning)
            Return
        End If
        Dim lvItem As FCCheckListItem
        lvItem = New FCCheckListItem
        With lvItem
            .Text = strValue
            .Checked = True
        End With
        chkCYY.AddItems(lvItem)
    End Sub

    ''' <summary>
    ''' Replaces the selected item's text with txtXGZ and keeps its check state; with no selection
    ''' it does nothing.
    ''' </summary>
    Private Sub ModifyItem()

        Dim intSel As Integer
        intSel = chkCYY.SelectedIndex
        If intSel < 0 Then
            Return
        End If

        Dim item As FCCheckListItem
        item = chkCYY.GetItem(intSel)
        If item Is Nothing Then Return
        item.Text = txtXGZ.Text
        chkCYY.SetItem(intSel, item)
    End Sub

    ''' <summary>
    ''' Loads the selected item's text into txtXGZ, so that ModifyItem can write the edited text
    ''' back.
    ''' </summary>
    Private Sub ShowItemValue()
        Dim intSel As Integer
        intSel = chkCYY.SelectedIndex

        If intSel < 0 Then
            Return
        End If

        Dim item As FCCheckListItem
        item = chkCYY.GetItem(intSel)
        If item Is Nothing Then Exit Sub
        txtXGZ.Text = item.Text
    End Sub

    Private Sub btn上移_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn上移.Click
        chkCYY.MoveItems(FCCheckList.移动方向.上移)
    End Sub

    Private Sub btn下移_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn下移.Click
        chkCYY.MoveItems(FCCheckList.移动方向.下移)
    End Sub

    Private Sub 业务查询图形设置_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        CommonFun.ClearObj(m_dsSet)
    End Sub

    Private Sub btn确定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn确定.Click
        Call WriteSet()
        Me.Close()
    End Sub

    Private Sub 业务查询图形设置_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Beloaded()
    End Sub

    Private Sub btn增加_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn增加.Click
        AddNew()
    End Sub

    Private Sub btn删除_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn删除.Click
        chkCYY.RemoveCurSel()
    End Sub

    Private Sub btn修改_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn修改.Click
        ModifyItem()
    End Sub

    Private Sub chkCYY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCYY.SelectedIndexChanged
        ShowItemValue()
    End Sub

    Private Sub chkSelAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelAll.CheckedChanged
        If chkSelAll.Checked Then
            chkCYY.SelectAll()
        Else
            chkCYY.UnSelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Enter applies the edit, then asks chkCYY to select the next item down.
    ''' </summary>
    Private Sub txtXGZ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtXGZ.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call ModifyItem()
            chkCYY.SelectNextItem(FCCheckList.移动方向.下移)
        End If
    End Sub
End Class
