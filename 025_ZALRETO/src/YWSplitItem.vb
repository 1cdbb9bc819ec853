' A user control that pairs a combo box of choices (cboYWXL) with a list view (lvFWXX) whose rows
' each carry a YWSplitDragData in their Tag. Rows arrive through AddItem/AddItems, either by
' direct calls or when a YWSplitDragData array from the candidate list is dropped on the control.
' The control grows by one row height for each of its first five rows and shrinks again on
' removal, so it fits a short list without scrolling. The select-all caption always shows the
' current row count. Drags out of the list and accepted drops are re-raised as events, with the
' control itself as the parent argument.
Imports CommonFun
<System.ComponentModel.ToolboxItem(True)> _
<System.ComponentModel.DesignTimeVisible(True)> _
Public Class YWSplitItem
    Public Delegate Sub ItemDragEventHandler(ByVal parent As System.Windows.Forms.Control, ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
    Public Delegate Sub ItemDragDropEventHandler(ByVal parent As System.Windows.Forms.Control, ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    ''' <summary>
    ''' Reflects chkSel, the control's own selection box, which is separate from the row checkboxes
    ''' in lvFWXX.
    ''' </summary>
    Public Property Checked() As Boolean
        Get
            Return chkSel.Checked
        End Get
        Set(ByVal value As Boolean)
            chkSel.Checked = value
        End Set
    End Property
#Region "Property"
    Public ReadOnly Property YWMC() As String
        Get
            Return cboYWXL.Text
        End Get
    End Property
    Public Property YWID() As String
        Get
            ' Meaningful only after SetComboBox has set the data source and ValueMember.
            Return cboYWXL.SelectedValue
        End Get
        Set(ByVal value As String)
            cboYWXL.SelectedValue = value
        End Set
    End Property
    '房屋存在
    Public Function IsHasFW() As Boolean
        Return (lvFWXX.Items.Count > 0)
    End Function
    '是否包含fwid
    Public Function IsContainFW(ByVal strFWID As String) As Boolean
        Dim row As DataRow = Nothing
        For Each lis As ListViewItem In lvFWXX.Items
            ' Every row Tag must be a YWSplitDragData whose own Tag is a DataRow with an FWID
            ' column; rows with no DataRow are skipped.
            Dim dragitem As YWSplitDragData = CType(lis.Tag, YWSplitDragData)
            row = dragitem.Tag
            If row Is Nothing = False Then
                If row("FWID").ToString = strFWID Then Return True
            End If
        Next
        Return False
    End Function
    '定位房屋
    Public Sub LocateAndSelectFW(ByVal strFWID As String)
        Dim row As DataRow = Nothing
        For Each lis As ListViewItem In lvFWXX.Items
            Dim dragitem As YWSplitDragData = CType(lis.Tag, YWSplitDragData)
            row = dragitem.Tag
            If row Is Nothing = False Then
                If row("FWID").ToString = strFWID Then
                    lis.Selected = True
                    lis.Checked = True
                    ' Chooses a scroll target past the match so the match is not left at the
                    ' bottom edge. For example, index 3 scrolls to 3; index 20 of 25 rows gives 30
                    ' > 24, so it scrolls to 24; index 20 of 100 rows scrolls to 30.
                    Dim index As Integer = 0
                    If lis.Index < 5 Then
                        index = lis.Index
                    Else
                        If lis.Index + 10 > lvFWXX.Items.Count - 1 Then
                            index = lvFWXX.Items.Count - 1
                        Else
                            index = lis.Index + 10
                        End If
                    End If
                    lvFWXX.EnsureVisible(index)
                    Exit Sub
                End If
            End If
        Next
    End Sub
#End Region
#Region "Event"
    Public Event ItemDrag As ItemDragEventHandler
    Public Event ItemDragDrop As ItemDragDropEventHandler
#End Region
#Region "COM"
    ''' <summary>
    ''' Binds the combo box, so YWMC and YWID read from this table's display and value columns.
    ''' </summary>
    Public Sub SetComboBox(ByVal dt As DataTable, ByVal strDisplayMember As String, ByVal strValueMember As String)
        With cboYWXL
            .DataSource = dt
            .DisplayMember = strDisplayMember
            .ValueMember = strValueMember
        End With
    End Sub
    ''' <summary>
    ''' The two arrays pair by position, so iWidths must be at least as long as strColumns.
    ''' </summary>
    Public Sub SetListViewColumns(ByVal strColumns() As String, ByVal iWidths() As Integer)
        Dim column As ColumnHeader = Nothing
        For i As Integer = 0 To strColumns.Length - 1
            column = New ColumnHeader
            With column
                .Text = strColumns(i)
                .Width = iWidths(i)
            End With
            lvFWXX.Columns.Add(column)
        Next
    End Sub
#End Region
#Region "setlistview Functions"
    Public Sub AddItem(ByVal pItemData As YWSplitDragData)
        Dim iCount As Integer
        ' Column texts come from Values, and image index 0 is used for every row.
        Dim listItem As New ListViewItem(pItemData.Values, 0)
        lvFWXX.Items.Add(listItem)
        ' Records the row's position in this list; GetListDatas refreshes it later because
        ' removals shift positions.
        pItemData.DesIndex = listItem.Index
        listItem.Tag = pItemData
        ' Only rows one to five grow the control. From the sixth row on, the height stays fixed
        ' and the list scrolls.
        iCount = Me.SetLabel()
        If iCount > 5 Then Exit Sub
        Dim bounds As Rectangle = listItem.Bounds
        Me.Height = Me.Height + bounds.Height
    End Sub
    Public Sub AddItems(ByVal pItemDatas() As YWSplitDragData)
        For Each pItemData As YWSplitDragData In pItemDatas
            Me.AddItem(pItemData)
        Next
    End Sub
    Public Sub DeleteItem(ByVal pItemData As YWSplitDragData)
        Dim listItemQuery As ListViewItem = Nothing
        For Each listItem As ListViewItem In lvFWXX.Items
            ' Matches on first-column text, so when texts repeat, only the first matching row is
            ' removed.
            If listItem.Text = pItemData.Values(0) Then
                listItemQuery = listItem
                Exit For
            End If
        Next
        If listItemQuery Is Nothing = False Then
            Dim bounds As Rectangle = listItemQuery.Bounds
            listItemQuery.Remove()
            Dim iCount As Integer = Me.SetLabel()
            ' Mirrors the growth rule in AddItem. At zero rows the control collapses to height 0.
            ' Going from 6 to 5 rows keeps the height, because the sixth row never added any.
            ' Going from 5 to 4 shrinks by the removed row's height.
            If iCount = 0 Then
                Me.Height = 0
            Else
                If iCount > 5 Then
                    Exit Sub
                ElseIf iCount < 5 Then
                    Me.Height = Me.Height - bounds.Height
                End If
            End If
        End If
    End Sub
    Public Sub DeleteItems(ByVal pItemDatas() As YWSplitDragData)
        Dim iCount As Integer = pItemDatas.Length
        For i As Integer = iCount - 1 To 0 Step -1
            Me.DeleteItem(pItemDatas(i))
        Next
    End Sub
    Public Function GetListDatas() As YWSplitDragData()
        ' Returns Nothing rather than an empty array when the list has no rows.
        If lvFWXX.Items.Count = 0 Then Return Nothing
        Dim arr As New ArrayList, dragitem As New YWSplitDragData
        For Each lis As ListViewItem In lvFWXX.Items
            dragitem = lis.Tag
            ' Updates DesIndex to the row's current position before handing the data back.
            dragitem.DesIndex = lis.Index
            arr.Add(dragitem)
        Next
        arr.TrimToSize()
        Dim arrItems(arr.Count - 1) As YWSplitDragData
        arr.CopyTo(arrItems)
        Return arrItems
    End Function
    Private Function SetLabel() As Integer
        Dim iCount As Integer = lvFWXX.Items.Count
        ' Keeps the select-all caption showing the current row count.
        chkSelectAll.Text = String.Format("房屋全选({0})", iCount)
        Return iCount
    End Function
#End Region
#Region "Events"
    Private Sub lvFWXX_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvFWXX.ItemDrag
        RaiseEvent ItemDrag(Me, sender, e)
    End Sub
    Private Sub YWSplitItem_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Accepts only a YWSplitDragData array. It adds rows only when the first element is
        ' flagged as sent from the candidate list, so rows dragged out of a business list are not
        ' re-added here. ItemDragDrop is raised only after the rows have been added.
        If e.Data.GetDataPresent(GetType(YWSplitDragData())) Then
            Dim pItemDatas() As YWSplitDragData = e.Data.GetData(GetType(YWSplitDragData()))
            If pItemDatas(0).DragSent = YWSplitDragData.拖拽发送方.备选房屋列表 Then
                Me.AddItems(pItemDatas)
                RaiseEvent ItemDragDrop(Me, sender, e)
            End If
        End If
    End Sub
    Private Sub YWSplitItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        ' Allows Move for anything dragged over the control; filtering is left to the drop
        ' handler.
        e.Effect = DragDropEffects.Move
    End Sub
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Selects or unselects the rows rather than checking them.
        If chkSelectAll.Checked Then
            lvFWXX.SelectAll()
        Else
            lvFWXX.UnSelectAll()
        End If
    End Sub
#End Region
End Class
