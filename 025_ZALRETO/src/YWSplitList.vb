''' <summary>
''' Stacks YWSplitItem controls as auto-sized rows of a one-column table layout and mirrors them in
''' the m_pItems array. A left-button drag inside an item records that item in m_pCurOnDragItem. It
''' then drags the checked rows, or the focused row when none are checked, as a YWSplitDragData
''' array flagged as coming from a business list. DeleteListItem depends on that recorded item: it
''' removes the dragged rows from it, deletes the item once its list is empty, and clears the
''' record. Deleting the checked items returns their combined drag data, which is empty when none
''' are checked. Drops on items are re-raised as ItemDragDrop.
''' </summary>
Public Class YWSplitList
    Public Delegate Sub ItemDragDropEventHandler(ByVal sender As Object, ByVal e As DragEventArgs)

    '控制项
    Private m_pItems() As YWSplitItem = Nothing
    '当前拖拽目标项
    Private m_pCurOnDragItem As YWSplitItem = Nothing

#Region "Properties"
    Public ReadOnly Property Items() As YWSplitItem()
        Get
            Return Me.m_pItems
        End Get
    End Property
    Public ReadOnly Property CheckItems() As YWSplitItem()
        Get
            Dim arr As New List(Of YWSplitItem)
            For Each item As YWSplitItem In Me.Items
                If item.Checked Then arr.Add(item)
            Next
            Return arr.ToArray
        End Get
    End Property
#End Region
#Region "Events"
    Public Event ItemDragDrop As ItemDragDropEventHandler
#End Region
    Public Sub AddItem(ByVal pItem As YWSplitItem)
        Dim iRow As Integer
        Me.tlpMain.RowCount += 1
        iRow = Me.tlpMain.RowCount - 1
        Me.tlpMain.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        pItem.Dock = DockStyle.Fill
        Me.tlpMain.Controls.Add(pItem)
        Me.tlpMain.SetRow(pItem, iRow)
        Me.tlpMain.SetColumn(pItem, 0)
        AddHandler pItem.ItemDragDrop, AddressOf Me.ListItemDragDrop
        AddHandler pItem.ItemDrag, AddressOf Me.ListItemDrag
        If Me.m_pItems Is Nothing OrElse Me.m_pItems.Length = 0 Then
            ReDim Me.m_pItems(0)
            Me.m_pItems(0) = pItem
        Else
            ReDim Preserve Me.m_pItems(Me.m_pItems.Length)
            Me.m_pItems(Me.m_pItems.Length - 1) = pItem
        End If
    End Sub
    Public Sub AddItems(ByVal pItems() As YWSplitItem)
        Me.tlpMain.SuspendLayout()
        For Each pItem As YWSplitItem In pItems
            Me.AddItem(pItem)
        Next
        Me.tlpMain.ResumeLayout(False)
        Me.tlpMain.PerformLayout()
    End Sub

    Public Function DeleteItem() As YWSplitDragData()
        Dim iCount As Integer = Me.tlpMain.Controls.Count
        Dim pItem As YWSplitItem = Nothing
        Dim pItemDatas() As YWSplitDragData = Nothing, arrList As New ArrayList
        For ilop As Integer = iCount - 1 To 0 Step -1
            If TypeOf Me.tlpMain.Controls(ilop) Is YWSplitItem Then
                pItem = Me.tlpMain.Controls(ilop)
                If pItem.Checked Then
                    pItemDatas = DeleteItem(pItem)
                    If pItemDatas Is Nothing = False Then arrList.AddRange(pItemDatas)
                End If
            End If
        Next
        arrList.TrimToSize()
        ReDim pItemDatas(arrList.Count - 1)
        arrList.CopyTo(pItemDatas)
        Return pItemDatas
    End Function
    Public Function DeleteItem(ByRef pItem As YWSplitItem) As YWSplitDragData()
        Dim pItemDatas() As YWSplitDragData = pItem.GetListDatas
        Me.tlpMain.Controls.Remove(pItem)
        pItem.Dispose()
        Dim arrList As New ArrayList
        If Not Me.m_pItems Is Nothing Then
            arrList.AddRange(Me.m_pItems)
            arrList.Remove(pItem)
            arrList.TrimToSize()
            ReDim Me.m_pItems(arrList.Count - 1)
            arrList.CopyTo(Me.m_pItems)
        End If
        Return pItemDatas
    End Function
    Public Sub DeleteListItem(ByVal pItems() As YWSplitDragData)
        If Me.m_pCurOnDragItem Is Nothing = False Then
            Me.m_pCurOnDragItem.DeleteItems(pItems)
            '没有项的时候，删除项
            If Me.m_pCurOnDragItem.lvFWXX.Items.Count = 0 Then Me.DeleteItem(Me.m_pCurOnDragItem)
        End If
        Me.m_pCurOnDragItem = Nothing
    End Sub

    Public Sub SelectAll()
        For Each item As YWSplitItem In Me.Items
            item.Checked = True
        Next
    End Sub
    Public Sub UnSelectAll()
        For Each item As YWSplitItem In Me.Items
            item.Checked = False
        Next
    End Sub

    Private Sub ListItemDrag(ByVal parent As Control, ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        If e.Button = MouseButtons.Left Then
            '确认目标项
            Me.m_pCurOnDragItem = parent
            '拖拽Item改变目标项
            Dim listView As FCListView = sender, iCount As Integer = listView.CheckedItems.Count
            Dim pCheckedItems() As ListViewItem
            If iCount = 0 Then
                pCheckedItems = New ListViewItem(0) {}
                pCheckedItems(0) = listView.FocusedItem
            Else
                pCheckedItems = New ListViewItem(iCount - 1) {}
                listView.CheckedItems.CopyTo(pCheckedItems, 0)
            End If
            iCount = pCheckedItems.Length
            Dim pDragDatas(iCount - 1) As YWSplitDragData
            For i As Integer = 0 To iCount - 1
                pDragDatas(i) = CType(pCheckedItems(i).Tag, YWSplitDragData)
                pDragDatas(i).DragSent = YWSplitDragData.拖拽发送方.业务房屋列表
            Next
            listView.DoDragDrop(pDragDatas, DragDropEffects.Move)
        End If
    End Sub
    Private Sub ListItemDragDrop(ByVal parent As Control, ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        RaiseEvent ItemDragDrop(sender, e)
    End Sub

End Class
