' A checked list box that keeps a parallel ArrayList of FCCheckListItem objects, so callers can
' get the item objects back with their check state. While changes go through this class, the entry
' at each index matches the item object at the same index. Adding, inserting, removing and
' replacing update both lists, and after an insert or remove the check of every entry is reapplied
' from the item objects. The ItemCheck handler wired in the constructor copies each check change
' back into the matching item. MoveItems and SelectNextItem shift the selected block or the
' selection by one place, 上移 toward index 0 and 下移 toward the end.
Imports DalteTia

Public Class FCCheckList
    Inherits System.Windows.Forms.CheckedListBox
    ''' <summary>
    ''' Item objects in display order; index i here and in Items describe the same entry.
    ''' </summary>
    Private m_aryItems As ArrayList = New ArrayList()
    Public Enum 移动方向
        上移 = 0
        下移 = 1
    End Enum
    ''' <summary>
    ''' Works on Items alone and leaves m_aryItems as it is. A reinserted entry starts unchecked, so
    ''' its check is read before removal and set again at the new index.
    ''' </summary>
    Private Function MoveItems2(ByVal flag As FCCheckList.移动方向) As Boolean
        Try
            Dim intCount As Integer = Me.SelectedIndices.Count
            If intCount < 1 Then
                Return False
            End If
            Dim iLowerLimit, iUpperLimit As Integer
            Select Case flag
                Case 移动方向.上移
                    iLowerLimit = Me.SelectedIndices(0) - 1
                    If iLowerLimit < 0 Then
                        Return False
                    End If
                    iUpperLimit = Me.SelectedIndices(intCount - 1)
                Case 移动方向.下移
                    iLowerLimit = Me.SelectedIndices(intCount - 1) + 1
                    If iLowerLimit > Me.Items.Count - 1 Then
                        Return False
                    End If
                    iUpperLimit = Me.SelectedIndices(0)
            End Select

            Dim bCheck As Boolean = Me.GetItemChecked(iLowerLimit)
            Dim objTemp As Object = Me.Items(iLowerLimit)
            Me.Items.RemoveAt(iLowerLimit)
            Me.Items.Insert(iUpperLimit, objTemp)
            Me.SetItemChecked(iUpperLimit, bCheck)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reapplies each item object's Checked to the entry at the same index, restoring the state
    ''' Items.Insert drops. Each SetItemChecked also raises ItemCheck, which writes the same value
    ''' back.
    ''' </summary>
    Private Sub SetItemCheck()
        Me.m_aryItems.TrimToSize()
        For i As Integer = 0 To Me.m_aryItems.Count - 1
            Me.SetItemChecked(i, CType(Me.m_aryItems.Item(i), FCCheckListItem).Checked)
        Next i
    End Sub
    Public Sub ClearItems()
        Me.m_aryItems.Clear()
        Me.Items.Clear()
    End Sub
    Public Sub AddItems(ByVal Item As FCCheckListItem)
        Me.m_aryItems.Add(Item)
        ' Adds the entry with the item's own check state, so no resync is needed here.
        Me.Items.Add(Item.Text, Item.Checked)
    End Sub
    Public Shadows Sub Insert(ByVal index As Integer, ByVal Item As FCCheckListItem)
        Me.m_aryItems.Insert(index, Item)
        Me.Items.Insert(index, Item.Text)
        Me.SetItemCheck()
    End Sub
    Public Shadows Sub RemoveAt(ByVal index As Integer)
        Me.m_aryItems.RemoveAt(index)
        Me.Items.RemoveAt(index)
        Me.SetItemCheck()
    End Sub
    Public Function GetItem(ByVal index As Integer) As FCCheckListItem
        Return CType(Me.m_aryItems.Item(index), FCCheckListItem)
    End Function
    Public Sub SetItem(ByVal index As Integer, ByVal Item As FCCheckListItem)
        ' A negative index is ignored; an index past the end throws from Items.
        If index < 0 Then Return

        Me.Items.Item(index) = Item.Text
        Me.SetItemChecked(index, Item.Checked)
        Me.m_aryItems.Item(index) = Item
    End Sub
    ''' <summary>
    ''' Moves the whole selected block one place by carrying the neighbouring entry across it. With
    ''' 3 to 5 selected, 上移 takes entry 2 out and reinserts it at 5, leaving the block at 2 to 4; 下移
    ''' takes entry 6 and reinserts it at 3. Going through RemoveAt and Insert keeps both lists and
    ''' the checks together. Returns False with no selection, at the list edge, or on any exception.
    ''' </summary>
    Public Function MoveItems(ByVal flag As FCCheckList.移动方向) As Boolean
        Try
            Dim intCount As Integer = Me.SelectedIndices.Count
            If intCount < 1 Then
                Return False
            End If

            Dim iLowerLimit, iUpperLimit As Integer
            Select Case flag
                Case 移动方向.上移
                    iLowerLimit = Me.SelectedIndices(0) - 1
                    If iLowerLimit < 0 Then
                        Return False
                    End If
                    iUpperLimit = Me.SelectedIndices(intCount - 1)
                Case 移动方向.下移
                    iLowerLimit = Me.SelectedIndices(intCount - 1) + 1
                    If iLowerLimit > Me.Items.Count - 1 Then
                        Return False
                    End If
                    iUpperLimit = Me.SelectedIndices(0)
            End Select

            Dim bCheck As Boolean = Me.GetItemChecked(iLowerLimit)
            Dim objTemp As FCCheckListItem = Me.GetItem(iLowerLimit)
            Me.RemoveAt(iLowerLimit)
            Me.Insert(iUpperLimit, objTemp)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves SelectedIndex one place and clamps at the ends, so 上移 at index 0 stays at 0 and still
    ''' returns True. False only when nothing is selected.
    ''' </summary>
    Public Function SelectNextItem(ByVal flag As FCCheckList.移动方向) As Boolean
        Dim iCurSel As Integer = Me.SelectedIndex
        If iCurSel < 0 Then Return False
        Dim iLen As Integer = Me.Items.Count
        Dim iSelIndex As Integer
        If flag = 移动方向.上移 Then
            iSelIndex = iCurSel - 1
            If iSelIndex < 0 Then iSelIndex = 0
        ElseIf flag = 移动方向.下移 Then
            iSelIndex = iCurSel + 1
            If iSelIndex >= iLen Then iSelIndex = iLen - 1
        End If
        Me.SelectedIndex = iSelIndex
        Return True
    End Function
    ''' <summary>
    ''' ItemCheck fires before the box changes, so the new state comes from e.NewValue, and
    ''' Indeterminate counts as unchecked. Indexes beyond m_aryItems, such as entries added straight
    ''' through Items, are skipped.
    ''' </summary>
    Private Sub MyItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs)
        Dim bCheck As Boolean = (e.NewValue = CheckState.Checked)
        Dim index As Integer = e.Index
        If index < Me.m_aryItems.Count Then
            CType(Me.m_aryItems(index), FCCheckListItem).Checked = bCheck
        End If
    End Sub
    Public Sub RemoveCurSel()
        Dim iCurSel As Integer = Me.SelectedIndex
        If iCurSel < 0 Then Return
        Me.RemoveAt(iCurSel)
    End Sub
    Public Sub New()
        MyBase.New()
        AddHandler Me.ItemCheck, AddressOf MyItemCheck
    End Sub
    ''' <summary>
    ''' Each SetItemChecked raises ItemCheck, so the item objects follow through MyItemCheck.
    ''' </summary>
    Private Sub SelectAllItem(ByVal bSel As Boolean)
        Dim iCount As Integer = Me.Items.Count
        For i As Integer = 0 To iCount - 1
            Me.SetItemChecked(i, bSel)
        Next
    End Sub
    Public Sub SelectAll()
        SelectAllItem(True)
    End Sub
    Public Sub UnSelectAll()
        SelectAllItem(False)
    End Sub
End Class
